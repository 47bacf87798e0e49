' Renders one page of a label test print or preview from the format definition rows, drawing every
' element twice: once onto the page Graphics from the print event and once onto an offscreen
' bitmap the size of the paper. On the last page that bitmap is copied into PD_BMPDOT. Data comes
' from the optional DigitData and DigitDataLines tables; in test mode their F### columns are
' mapped to ordinals in PD_FNO, and the first row of each supplies sample values. The outer loop
' visits each label face on the sheet and shifts the paper margins by S_SpsH and S_SpsV, while the
' inner loop sends each non-deleted format row to image, solid fill, ruled graphic, barcode or
' text drawing. CS_TESTPAGE counts the faces still to print across calls and decides HasMorePages,
' so the handler is called again until it reaches zero.
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' プレビュー/印刷関連
    ''' </summary>
    Private Sub SdocPrintpage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

        ' The handler is attached to a PrintDocument, so casting the sender gives access to its
        ' default page settings. Resolution, hard margins, paper size and orientation are all read
        ' from those settings below.
        Dim docdoc As PrintDocument = DirectCast(sender, PrintDocument)

        Dim objfnt As New System.Drawing.Font("ＭＳ ゴシック", 14.0F)

        Dim objpenPen As New System.Drawing.Pen(System.Drawing.Brushes.Black, 0.25F)
        Dim objStringFormat As New StringFormat
        Dim objfontBrush As SolidBrush  'フォントのブラシ設定（色）
        Dim objrectfBmp As RectangleF = New RectangleF
        Dim objRectfZero As RectangleF = New RectangleF 'プレビュー用なのでプリンタの汎用性は考慮なし
        Dim graBmpStr As Graphics
        Dim intDpiX As Single = docdoc.DefaultPageSettings.PrinterResolution.X
        Dim intDpiY As Single

        ' A printer may report only a horizontal resolution. In that case the Y resolution is
        ' copied from X, so the bitmap and the barcode control never receive a zero vertical DPI
        ' from this value.
        If docdoc.DefaultPageSettings.PrinterResolution.Y = 0 Then
            intDpiY = intDpiX
        Else
            intDpiY = docdoc.DefaultPageSettings.PrinterResolution.Y
        End If
        Dim intImageTop As Integer = 0  'エリア上マージン
        Dim intImageLeft As Integer = 0 'エリア内側マージン
        ' Shared scratch ratio. Image rows use it as the fit scale, and text rows use it as the
        ' width ratio from ImgHenpei or from auto-fit. Every row that reads it assigns it first,
        ' so nothing carries over between rows.
        Dim sngFontRate As Single = 0.0F  'フォントの伸長率
        Dim sngFontRateY As Single = 1.0F   'フォントのY方向の伸長率
        Dim sngFontRateX As Single = 1.0F   'フォントのX方向の伸長率
        ' HardMarginX and HardMarginY are given in hundredths of an inch, and multiplying by 0.254
        ' turns them into millimetres to match the Millimeter page unit set later. For example, a
        ' hard margin of 50 becomes 12.7 mm.
        Dim sngPrintHardMarginTop As Single = docdoc.DefaultPageSettings.HardMarginY * 0.254F
        Dim sngPrintHardMarginLeft As Single = docdoc.DefaultPageSettings.HardMarginX * 0.254F
        ' The paper margins start from the class settings and are changed each time the face loop
        ' moves on, so at any moment they hold the offset of the face being drawn.
        Dim sngPaperMarginTop As Single = S_PAPERMARGIN_TOP
        Dim sngPaperMarginLeft As Single = S_PAPERMARGIN_LEFT
        Dim intVpsRate As Integer = 1
        Dim intRecCount As Integer = 0
        Dim intSheetMax As Integer = 0
        Dim intVoidLines As Integer = 0
        Dim sngLinesPixel As Single = 0.0
        Dim intlinesFlag As Integer = 0
        Dim sngLinesMM As Single = 0.0
        ' Holds the header text first. After that it holds the value of each text row in turn, so
        ' the header must be drawn before the row loop overwrites it.
        Dim strD_No As String = Nothing
        Dim strPrintWork As String = Nothing
        Dim sngAutoWidth As Single = 0.0
        Dim sngAutoWidthWork As Single = 0.0
        Dim sngCharWidth As Single = 0.0
        Dim sngCharHeight As Single = 0.0
        ' Despite being read once per ruled row, this holds the full pen width in millimetres
        ' taken from the line-width column. It is halved only where a stroke has to be inset.
        Dim sngZebraHalfWidth As Single = 0.0
        Dim intDig As Integer = 0
        Dim strFormat As String = "00"
        Dim strForBef As String = ""
        Dim strForAft As String = ""
        Dim intFormat As Integer = 0
        Dim intDigit As Integer = 0
        ' Text frame size in whole millimetres. It is swapped to height by width at 90 and 270
        ' degrees so that it matches the rotated local axes.
        Dim doctImgSize As Size
        Dim doctImg As Image
        Dim doctBarcode As AdvanceSoftware.VBBarCode4.BarCodeControl
        Dim objGra As Graphics = e.Graphics
        Dim strLimitPixelWork As String = Nothing
        Dim intAutoLines As Integer = 0
        Dim sngImgHPOS As Single = 0.0
        Dim sngImgVPOS As Single = 0.0
        Dim sngImgHeight As Single = 0.0
        Dim sngImgWidth As Single = 0.0
        Dim sngImgHeightWork As Single = 0.0
        Dim sngImgWidthWork As Single = 0.0
        ' Rotation angle of an image row. Text and barcode rows read the same column again
        ' directly from the row instead of using this variable.
        Dim intImgKaKuDo As Integer = 0
        ' Per-axis factor that turns the paper size, given in hundredths of an inch, into
        ' offscreen bitmap pixels. It combines the screen DPI of the print Graphics with the
        ' PD_PIXELSMM and PD_SIZE_DPI constants, and the bitmap size is the paper size times this
        ' factor.
        Dim sngPDPixelXDPIX As Single = 0.254F / PD_PIXELSMM_X * objGra.DpiX / PD_SIZE_DPIX
        Dim sngPDPixelYDPIY As Single = 0.254F / PD_PIXELSMM_Y * objGra.DpiY / PD_SIZE_DPIY
        Dim intRectangleWidthX As Integer = 0
        Dim intRectangleHeightY As Integer = 0
        ' Holds the measured text width used by auto-fit. It is compared against AUTOWIDTH in
        ' millimetres, because the measurement is taken on the print Graphics after its unit
        ' becomes Millimeter.
        Dim sngVoidPaperLinesPixel As Single = 0.0

        ' In landscape the paper width and height are swapped, so the bitmap matches the rotated
        ' page that the print Graphics draws on.
        If docdoc.DefaultPageSettings.Landscape Then
            intRectangleWidthX = CInt(docdoc.DefaultPageSettings.PaperSize.Height * sngPDPixelXDPIX)
            intRectangleHeightY = CInt(docdoc.DefaultPageSettings.PaperSize.Width * sngPDPixelYDPIY)
        Else
            intRectangleWidthX = CInt(docdoc.DefaultPageSettings.PaperSize.Width * sngPDPixelXDPIX)
            intRectangleHeightY = CInt(docdoc.DefaultPageSettings.PaperSize.Height * sngPDPixelYDPIY)
        End If

        ' This offscreen bitmap mirrors the page. Every draw call on the print Graphics below is
        ' paired with the same call on graGra, so both surfaces receive the same content except
        ' for the frame outlines drawn on the page only.
        Dim doctBMP As New Bitmap(intRectangleWidthX, intRectangleHeightY)
        ' Giving the bitmap the printer DPI makes its millimetre page unit map to the same
        ' physical sizes as the printer surface.
        doctBMP.SetResolution(intDpiX, intDpiY)
        Dim graGra As Graphics = Graphics.FromImage(doctBMP)
        ' Assigning Nothing to an Integer gives 0. The variable is reused as the character index
        ' in every per-character drawing loop.
        Dim intX As Integer = Nothing
        Dim sngrowleftend As Single = Nothing
        ' A new Bitmap starts out transparent, so it is filled with white first. Any area no
        ' element paints then reads as white in the dot-check copy.
        graGra.FillRectangle(Brushes.White, 0, 0, graGra.VisibleClipBounds.Width, graGra.VisibleClipBounds.Height)

        ' Parent data table and child lines table, each with a flag. A flag is set only when its
        ' table exists and has at least one row, and the later sample-value branches test these
        ' flags rather than the tables.
        Dim dttDataTable As New DataTable
        Dim blnDbSet As Boolean = False
        Dim dttDataLinesTable As New DataTable
        Dim blnDbLinesSet As Boolean = False

        ' If DigitData exists but is empty, the page is abandoned after a message. The bitmap and
        ' its Graphics are released, nothing is drawn on the page, PD_BMPDOT is not updated and
        ' HasMorePages keeps its default.
        If PF_TABLEEXISTS("DigitData", 0, Nothing, False) = True Then
            PD_SQLWORK = "Select * From DigitData"
            ' Fill opens and closes the connection itself when it is closed. The shared PD_SQLWORK
            ' field is overwritten by each query in this method.
            Dim daAdapt As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            daAdapt.Fill(dttDataTable)
            ' One row is enough, because test output only ever reads the first row.
            If dttDataTable.Rows.Count > 0 Then
                blnDbSet = True
            Else
                dttDataTable.Dispose()
                daAdapt.Dispose()
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function",
                             "Item" & PF_XMLSTRING_INDEX("Test"), "MsgBox" & PF_XMLSTRING_INDEX("ErrMax"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                graGra.Dispose()
                doctBMP.Dispose()
                Exit Sub
            End If
        End If

        ' The lines table is optional. If it is missing or empty, blnDbLinesSet stays False and
        ' child fields fall back to their stored text, with no message shown.
        If PF_TABLEEXISTS("DigitDataLines", 0, Nothing, False) = True Then
            PD_SQLWORK = "Select * From DigitDataLines"
            Dim daAdapt As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            daAdapt.Fill(dttDataLinesTable)
            If dttDataLinesTable.Rows.Count > 0 Then
                blnDbLinesSet = True
            End If
        End If

        ' From here on both surfaces take coordinates in millimetres. That is the unit of every
        ' position, size, margin and pen width read from the format rows.
        objGra.PageUnit = GraphicsUnit.Millimeter
        graGra.PageUnit = GraphicsUnit.Millimeter
        ' Header brush and font. Both variables are reassigned later by text rows, which is
        ' another reason the header has to be drawn before the row loop.
        objfontBrush = New SolidBrush(Color.Black)
        objfnt = New Font("MS ゴシック", 10.0F)

        ' The header is a caption looked up from the message XML followed by the current date and
        ' time. It is drawn once per page, before any face.
        strD_No = PF_GETXMLSELECTNODESINNERTEXT( _
                                PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "TestPrint", Nothing, Nothing, _
                                Nothing, Nothing, Nothing, Nothing, Nothing) & Now.ToString("yyyy/MM/dd HH:mm:ss")

        ' In a test print run the paper margins are reduced by the printer hard margins and the
        ' header goes to the origin. Otherwise the header itself is shifted by the hard margins
        ' and the paper margins stay as configured. The face loop restores the same reduced values
        ' when it wraps back to the first column or row.
        If PD_TESTPRINT_RUN = True Then
            '印刷位置補正（テスト印刷定型の位置ずれ補正）
            sngPaperMarginLeft = sngPaperMarginLeft - sngPrintHardMarginLeft
            ' Both margins must be reduced together, because every element except image files and
            ' section-1 text adds them to its position.
            sngPaperMarginTop = sngPaperMarginTop - sngPrintHardMarginTop
            objGra.DrawString(strD_No, objfnt, objfontBrush, 0, 0)
        Else
            objGra.DrawString(strD_No, objfnt, objfontBrush, sngPrintHardMarginLeft, sngPrintHardMarginTop) 'ハードマージンでシフト分を削る）
        End If

        Dim intFno As Integer = Nothing
        Dim intLno As Integer = Nothing

        ' Only format rows not flagged as deleted are drawn. If none remain, the page ends after
        ' releasing the bitmap, so the header is its only content and PD_BMPDOT is unchanged.
        Dim rowsSET() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False")
        If rowsSET.Length = 0 Then
            graGra.Dispose()
            doctBMP.Dispose()
            Exit Sub
        End If

        '取得データよりフィールドオーディナリの読み取り（データベースはヌルチェックなし）
        If S_TEST = True Then
            ' Test output uses the first data row for every label and page. When DigitData is
            ' absent, no row is read and the test branches use their fallbacks.
            If blnDbSet Then PD_DATAROW_PRINT = dttDataTable.Rows(0)
            ' PD_FNO is sized from the mask row count. ReDim with that count as the upper bound
            ' gives indices 0 to count and clears every entry to zero. A column named F plus three
            ' digits, such as F012, stores its ordinal at PD_FNO(12). A number above the bound
            ' raises an exception, which the Catch reports and which ends the scan at that column.
            Dim intID_CNT As Integer = PD_DATATABLE_MASKALL.Rows.Count  '取得データのNo位置（フィールドオーディナリ最大）
            ReDim PD_FNO(intID_CNT)
            Dim strS_No As String = ""
            Dim strStNm As String = ""
            Try
                ' When DigitData was not loaded the table has no columns, so this loop does
                ' nothing and PD_FNO keeps the zeros from the ReDim.
                For Each nodeNODE As DataColumn In dttDataTable.Columns '明細項目位置特定
                    strStNm = nodeNODE.ColumnName
                    If strStNm = "D_No" Then
                        PD_DATAFIELD_DNO = nodeNODE.Ordinal
                    ElseIf strStNm = "W_No" Then
                        PD_DATAFIELD_WNO = nodeNODE.Ordinal
                    ElseIf strStNm.Length = 4 AndAlso strStNm.Substring(0, 1) = "F" Then  '項目名が「F***」の場合
                        strS_No = strStNm.Substring(1)  '項目NOを文字列切り出し
                        If IsNumeric(strS_No) Then  '数値であれば取得データの位置を格納
                            ' The key is the number parsed from the name, not the column's
                            ' position, so columns may appear in any order in the table.
                            PD_FNO(Integer.Parse(strS_No)) = nodeNODE.Ordinal
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Err.Description holds the message of the exception just caught. The dialog also
                ' shows the map size and the column being read, so the offending column name can
                ' be found.
                MsgBox("FSFormat(Parent:ID_CNT=" & intID_CNT & ":stNm=" & strStNm & ")/" & Err.Description)
            End Try

            ' Child columns write into the same PD_FNO array, so a child F### column overwrites
            ' the ordinal stored by a parent column with the same number. The child scan runs only
            ' when PD_DATATABLE_MASKDBL has rows.
            If dttDataLinesTable Is Nothing = False Then
                If PD_DATATABLE_MASKDBL.Rows.Count > 0 Then
                    Try
                        For Each nodeNODE As DataColumn In dttDataLinesTable.Columns    '明細項目位置特定
                            strStNm = nodeNODE.ColumnName
                            ' L_No gets its own ordinal field, in the same way that D_No and W_No
                            ' do for the parent table.
                            If strStNm = "L_No" Then
                                PD_DATAFIELD_LNO = nodeNODE.Ordinal
                            ElseIf strStNm.Length = 4 AndAlso strStNm.Substring(0, 1) = "F" Then  '項目名が「F***」の場合
                                strS_No = strStNm.Substring(1)  '項目NOを文字列切り出し
                                If IsNumeric(strS_No) Then  '数値であれば取得データの位置を格納
                                    ' Same parsing rule as the parent scan. A number above the
                                    ' ReDim bound is caught by the child Catch and stops this
                                    ' scan.
                                    PD_FNO(Integer.Parse(strS_No)) = nodeNODE.Ordinal
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        MsgBox("FSFormat(Child:ID_CNT=" & intID_CNT & ":stNm=" & strStNm & ")/" & Err.Description)
                    End Try
                End If
            End If
        End If

        '取得データの数量分の印刷設定
        For intRecCount = 1 To S_ImpV * S_ImpH
            ' The outer loop counts label faces, one pass for each of the S_ImpV times S_ImpH
            ' faces, and this loop draws every remaining format row for the current face. The
            ' margins move between faces, so the same row lands on each face at that face's
            ' offset.
            For Each row As DataRow In rowsSET
                ' Unless S_LISTSETTING is set, rows with section 1 are drawn only on the first
                ' face. With six faces, for example, such a row appears once while the other rows
                ' appear six times.
                If S_LISTSETTING = False Then
                    If CInt(row(PD_IMAGEDATA_SECTION)) = 1 Then
                        If intRecCount <> 1 Then
                            Continue For
                        End If
                    End If
                End If

                ' The LEFT column feeds VPOS and the TOP column feeds HPOS. Throughout this
                ' method, VPOS is the horizontal offset in millimetres and HPOS the vertical one.
                sngImgVPOS = CSng(row(PD_IMAGEDATA_LEFT))   'VPosはLeft=X
                sngImgHPOS = CSng(row(PD_IMAGEDATA_TOP))    'HPosはTop=Y
                sngImgWidth = CSng(row(PD_IMAGEDATA_WIDTH))
                sngImgHeight = CSng(row(PD_IMAGEDATA_HEIGHT))
                ' The angle is expected to be 0, 90, 180 or 270. Any other value uses the
                ' unrotated origin but is still passed to RotateTransform as it is.
                intImgKaKuDo = CInt(row(PD_IMAGEDATA_KAKUDO))

                ' The element type chooses the drawing path: image-file types, 6 for a solid fill,
                ' 7 for ruled graphics, and everything else for barcode or text. In that last
                ' group, alignment and ImgBarType choose the final path.
                Select Case CInt(row(PD_IMAGEDATA_TYPE))
                    Case VP.CtlID.Image, VP.CtlID.Freename  'ビットマップファイル
                        ' When CS_PRINTGO is set, Freename elements are skipped entirely, while
                        ' plain Image elements are still drawn.
                        If CS_PRINTGO AndAlso VP.CtlID.Freename = CInt(row(PD_IMAGEDATA_TYPE)) Then
                            '印刷指示（CS_PRINTGO＝True）の場合は、テスト印刷データのイメージ印刷はなし（ギャラリーイメージを示すだけ）
                            Continue For
                        End If
                        ' A missing file draws the bundled placeholder resource at the element's
                        ' size instead of failing.
                        If PF_FILEEXISTS(row(PD_IMAGEDATA_BITMAPFILE).ToString) = False Then
                            '画像が無ければNothing表示
                            doctImg = My.Resources.ImageFileNothing
                        Else
                            ' Image.FromFile keeps the file open until the image is disposed. That
                            ' happens as soon as this element has been drawn on both surfaces.
                            doctImg = System.Drawing.Image.FromFile(row(PD_IMAGEDATA_BITMAPFILE).ToString)
                        End If
                        ' The frame size is read again from the row into working copies. The
                        ' placement and stretch below use these copies, while the fit ratio reads
                        ' the original width and height.
                        sngImgWidthWork = CSng(row(PD_IMAGEDATA_WIDTH))
                        sngImgHeightWork = CSng(row(PD_IMAGEDATA_HEIGHT))
                        '印刷向きに対応した縦横の再設定
                        Select Case intImgKaKuDo
                            ' Each rotation needs its own origin so that the rotated image still
                            ' fills the frame. GDI+ turns positive angles clockwise on the y-down
                            ' page, so at 90 degrees the origin moves to the frame's top-right
                            ' corner, at 180 to the bottom-right and at 270 to the bottom-left.
                            ' For example, a frame at 10,20 that is 30 wide, rotated 90, puts the
                            ' origin at 40,20. Image offsets subtract the hard margins instead of
                            ' adding the face margins.
                            Case 90
                                objGra.TranslateTransform(sngImgVPOS + sngImgWidthWork - sngPrintHardMarginLeft, sngImgHPOS - sngPrintHardMarginTop)
                                graGra.TranslateTransform(sngImgVPOS + sngImgWidthWork - sngPrintHardMarginLeft, sngImgHPOS - sngPrintHardMarginTop)
                            Case 180
                                objGra.TranslateTransform(sngImgVPOS + sngImgWidthWork - sngPrintHardMarginLeft, sngImgHPOS + sngImgHeightWork - sngPrintHardMarginTop)
                                graGra.TranslateTransform(sngImgVPOS + sngImgWidthWork - sngPrintHardMarginLeft, sngImgHPOS + sngImgHeightWork - sngPrintHardMarginTop)
                            Case 270
                                objGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS + sngImgHeightWork - sngPrintHardMarginTop)
                                graGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS + sngImgHeightWork - sngPrintHardMarginTop)
                            Case Else
                                objGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS - sngPrintHardMarginTop)
                                graGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS - sngPrintHardMarginTop)
                        End Select
                        ' The rotation is applied after the translation, so it turns about the
                        ' corner chosen above.
                        objGra.RotateTransform(intImgKaKuDo)
                        graGra.RotateTransform(intImgKaKuDo)

                        '指定位置（印刷方向）への印刷
                        Select Case CInt(row(PD_IMAGEDATA_ALIGN))
                            ' Stretch modes fill the frame exactly. At 90 and 270 degrees the
                            ' local axes are swapped, so the frame height is passed as the drawn
                            ' width and the frame width as the drawn height.
                            Case 4, 6    '引き伸ばし
                                Select Case intImgKaKuDo
                                    Case 90, 270
                                        objGra.DrawImage(doctImg, 0, 0, sngImgHeightWork, sngImgWidthWork)
                                        graGra.DrawImage(doctImg, 0, 0, sngImgHeightWork, sngImgWidthWork)
                                    Case Else
                                        objGra.DrawImage(doctImg, 0, 0, sngImgWidthWork, sngImgHeightWork)
                                        graGra.DrawImage(doctImg, 0, 0, sngImgWidthWork, sngImgHeightWork)
                                End Select
                            Case 5 '等倍印刷
                                '縦横のフレームサイズに対する画像の縮小率を設定
                                Select Case intImgKaKuDo
                                    ' The fit keeps the aspect ratio. The axis that gives the
                                    ' smaller ratio limits the scale, and sngFontRate is reused
                                    ' as that scale factor.
                                    Case 90, 270
                                        ' The per-axis ratios compare the frame with the image's
                                        ' pixel size converted by the PD_PIXELSMM factors. The
                                        ' axis with the smaller ratio wins, so a wide image in a
                                        ' square frame is limited by its width and a tall one by
                                        ' its height.
                                        If sngImgHeightWork / doctImg.Width * PD_PIXELSMM_X <= sngImgWidthWork / doctImg.Height * PD_PIXELSMM_Y Then
                                            sngFontRate = sngImgHeight / doctImg.Width * PD_PIXELSMM_X
                                        Else
                                            sngFontRate = sngImgWidth / doctImg.Height * PD_PIXELSMM_Y
                                        End If
                                    Case Else
                                        If sngImgHeightWork / doctImg.Height * PD_PIXELSMM_X <= sngImgWidthWork / doctImg.Width * PD_PIXELSMM_Y Then
                                            sngFontRate = sngImgHeight / doctImg.Height * PD_PIXELSMM_Y
                                        Else
                                            sngFontRate = sngImgWidth / doctImg.Width * PD_PIXELSMM_X
                                        End If
                                End Select
                                '当該縮小率にて縮小・拡大後の幅と高さを取得
                                Dim sngDrawWidth As Single = doctImg.Width * sngFontRate * PD_PIXELSMM_X
                                ' The drawn size is the image's pixel size times the PD_PIXELSMM
                                ' factors and the fit ratio. It is used only to centre the image,
                                ' and the DrawImage calls below repeat the same products for the
                                ' drawn size.
                                Dim sngDrawHeight As Single = doctImg.Height * sngFontRate * PD_PIXELSMM_Y
                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                    Case 90, 270
                                        ' The leftover space is split evenly. For example, a 40 mm
                                        ' frame with a 30 mm drawn image is shifted 5 mm. At 90
                                        ' and 270 degrees the frame height pairs with the drawn width
                                        ' in the first argument because the local axes are swapped.
                                        objGra.TranslateTransform((sngImgHeight - sngDrawWidth) * 0.5F, (sngImgWidth - sngDrawHeight) * 0.5F)
                                        graGra.TranslateTransform((sngImgHeight - sngDrawWidth) * 0.5F, (sngImgWidth - sngDrawHeight) * 0.5F)
                                    Case Else
                                        objGra.TranslateTransform((sngImgWidth - sngDrawWidth) * 0.5F, (sngImgHeight - sngDrawHeight) * 0.5F)
                                        graGra.TranslateTransform((sngImgWidth - sngDrawWidth) * 0.5F, (sngImgHeight - sngDrawHeight) * 0.5F)
                                End Select
                                ' Drawing at 0,0 relies on the centring translation that was added
                                ' after the rotation, so the image is centred inside the rotated
                                ' frame.
                                objGra.DrawImage(doctImg, 0, 0, doctImg.Width * PD_PIXELSMM_X * sngFontRate, doctImg.Height * PD_PIXELSMM_Y * sngFontRate)
                                graGra.DrawImage(doctImg, 0, 0, doctImg.Width * PD_PIXELSMM_X * sngFontRate, doctImg.Height * PD_PIXELSMM_Y * sngFontRate)
                        End Select
                        '当該読み込みビットマップを開放
                        doctImg.Dispose()
                        ' ResetTransform clears translation and rotation together. Both surfaces
                        ' return to the page origin before the next element.
                        objGra.RotateTransform(0.0F)
                        objGra.ResetTransform()
                        graGra.RotateTransform(0.0F)
                        graGra.ResetTransform()

                    ' A solid fill is always black, whatever colour the row holds. Unlike image
                    ' files, it is offset by the current face margins.
                    Case 6    'べた塗り
                        Dim solSolid As SolidBrush = New SolidBrush(Color.Black)
                        ' The rectangle covers exactly the frame, because no pen is involved and
                        ' there is no stroke width to inset.
                        objGra.FillRectangle(solSolid, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS, sngImgWidth, sngImgHeight)
                        graGra.FillRectangle(solSolid, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS, sngImgWidth, sngImgHeight)
                        solSolid.Dispose()
                    Case 7    '罫線

                        ' Both surfaces are set to millimetres again before drawing, so the pen
                        ' widths and positions below are taken in millimetres.
                        objGra.PageUnit = GraphicsUnit.Millimeter
                        graGra.PageUnit = GraphicsUnit.Millimeter

                        sngZebraHalfWidth = CSng(row(PD_IMAGEDATA_GRAPHICLINE))
                        ' The stroke colour comes from ImgGraphicColor as a packed ARGB integer.
                        ' The fill brush comes from the font colour column, which is read as a
                        ' stored Color.
                        Dim penGraphic As New Pen(Color.FromArgb(CInt(row("ImgGraphicColor"))), sngZebraHalfWidth)
                        Dim solDrawing As New SolidBrush(CType(row(PD_IMAGEDATAwFontColor), Color))

                        Select Case CInt(row(PD_IMAGEDATA_GRAPHICTYPE))
                            Case 0 '直線
                                ' A pen strokes centred on its path, so horizontal lines are moved
                                ' down by half the pen width to keep the stroke inside the top of
                                ' the frame. A 1 mm line with its top at 10, for example, is drawn
                                ' at 10.5 and covers 10 to 11. Vertical lines are moved right in
                                ' the same way.
                                Select Case CInt(row(PD_IMAGEDATA_GRAPHICSLOPE))
                                    Case 2 '横線
                                        objGra.DrawLine(penGraphic, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginLeft + sngImgVPOS + sngImgWidth, sngPaperMarginTop + sngImgHPOS + (sngZebraHalfWidth * 0.5F))
                                        graGra.DrawLine(penGraphic, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginLeft + sngImgVPOS + sngImgWidth, sngPaperMarginTop + sngImgHPOS + (sngZebraHalfWidth * 0.5F))
                                    Case 3 '縦線
                                        objGra.DrawLine(penGraphic, sngPaperMarginLeft + sngImgVPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginTop + sngImgHPOS, sngPaperMarginLeft + sngImgVPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginTop + sngImgHPOS + sngImgHeight)
                                        graGra.DrawLine(penGraphic, sngPaperMarginLeft + sngImgVPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginTop + sngImgHPOS, sngPaperMarginLeft + sngImgVPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginTop + sngImgHPOS + sngImgHeight)
                                    ' Slope 1 runs from the frame's bottom-left to its top-right.
                                    ' Every other slope value draws from top-left to bottom-right.
                                    Case 1     '右上がり
                                        objGra.DrawLine(penGraphic, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS + sngImgHeight, sngPaperMarginLeft + sngImgVPOS + sngImgWidth, sngPaperMarginTop + sngImgHPOS)
                                        graGra.DrawLine(penGraphic, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS + sngImgHeight, sngPaperMarginLeft + sngImgVPOS + sngImgWidth, sngPaperMarginTop + sngImgHPOS)
                                    Case Else   '右下がり
                                        objGra.DrawLine(penGraphic, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS, sngPaperMarginLeft + sngImgVPOS + sngImgWidth, sngPaperMarginTop + sngImgHPOS + sngImgHeight)
                                        graGra.DrawLine(penGraphic, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS, sngPaperMarginLeft + sngImgVPOS + sngImgWidth, sngPaperMarginTop + sngImgHPOS + sngImgHeight)
                                End Select
                            ' The outline is inset by half the pen width and shrunk by a full
                            ' width, so the outer edge of the stroke matches the frame. A 20 mm
                            ' frame with a 2 mm pen is drawn from offset 1 with width 18 and
                            ' covers 0 to 20.
                            Case 1 '四角
                                objGra.DrawRectangle(penGraphic, sngPaperMarginLeft + sngImgVPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginTop + sngImgHPOS + (sngZebraHalfWidth * 0.5F), sngImgWidth - sngZebraHalfWidth, sngImgHeight - sngZebraHalfWidth)
                                graGra.DrawRectangle(penGraphic, sngPaperMarginLeft + sngImgVPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginTop + sngImgHPOS + (sngZebraHalfWidth * 0.5F), sngImgWidth - sngZebraHalfWidth, sngImgHeight - sngZebraHalfWidth)
                                ' The fill is inset by a full pen width on every side, so it
                                ' starts where the inner edge of the stroke ends. In the 20 mm, 2
                                ' mm example the fill runs from 2 to 18.
                                If 1 = CInt(row("ImgGraphicFill")) Then  '塗りつぶし
                                    objGra.FillRectangle(solDrawing, sngPaperMarginLeft + sngImgVPOS + sngZebraHalfWidth, sngPaperMarginTop + sngImgHPOS + sngZebraHalfWidth, sngImgWidth - sngZebraHalfWidth * 2, sngImgHeight - sngZebraHalfWidth * 2)
                                    graGra.FillRectangle(solDrawing, sngPaperMarginLeft + sngImgVPOS + sngZebraHalfWidth, sngPaperMarginTop + sngImgHPOS + sngZebraHalfWidth, sngImgWidth - sngZebraHalfWidth * 2, sngImgHeight - sngZebraHalfWidth * 2)
                                End If
                            ' Ellipses use the same insets as rectangles, so the outlined ellipse
                            ' and its optional fill stay inside the frame.
                            Case 2 '円
                                objGra.DrawEllipse(penGraphic, sngPaperMarginLeft + sngImgVPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginTop + sngImgHPOS + (sngZebraHalfWidth * 0.5F), sngImgWidth - sngZebraHalfWidth, sngImgHeight - sngZebraHalfWidth)
                                graGra.DrawEllipse(penGraphic, sngPaperMarginLeft + sngImgVPOS + (sngZebraHalfWidth * 0.5F), sngPaperMarginTop + sngImgHPOS + (sngZebraHalfWidth * 0.5F), sngImgWidth - sngZebraHalfWidth, sngImgHeight - sngZebraHalfWidth)
                                If 1 = CInt(row("ImgGraphicFill")) Then  '塗りつぶし
                                    objGra.FillEllipse(solDrawing, sngPaperMarginLeft + sngImgVPOS + sngZebraHalfWidth, sngPaperMarginTop + sngImgHPOS + sngZebraHalfWidth, sngImgWidth - sngZebraHalfWidth * 2, sngImgHeight - sngZebraHalfWidth * 2)
                                    graGra.FillEllipse(solDrawing, sngPaperMarginLeft + sngImgVPOS + sngZebraHalfWidth, sngPaperMarginTop + sngImgHPOS + sngZebraHalfWidth, sngImgWidth - sngZebraHalfWidth * 2, sngImgHeight - sngZebraHalfWidth * 2)
                                End If
                        End Select
                        ' The pen and brush are created for every ruled row and released here,
                        ' including rows whose shape does not fill.
                        penGraphic.Dispose()
                        solDrawing.Dispose()

                    ' Barcode and text rows with alignment 4, 5 or 6 are drawn as the placeholder
                    ' image. Other alignments produce a real barcode when ImgBarType is non-zero
                    ' and text otherwise.
                    Case Else   'バーコード・文字
                        Select Case CInt(row(PD_IMAGEDATA_ALIGN))
                            Case 4, 5, 6
                                doctImg = My.Resources.ImageFileNothing
                                ' The placeholder size comes from the bitmap width and height
                                ' columns rather than the frame columns. The fit mode still
                                ' measures against the frame width and height.
                                sngImgWidthWork = CSng(row(PD_IMAGEDATA_BITMAPWIDTH))
                                sngImgHeightWork = CSng(row(PD_IMAGEDATA_BITMAPHEIGHT))
                                ' These offsets add the current face margins, unlike the
                                ' image-file branch. They use the same rotation corners: top-right
                                ' at 90, bottom-right at 180 and bottom-left at 270.
                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                    Case 90
                                        objGra.TranslateTransform(sngImgVPOS + sngImgWidthWork + sngPaperMarginLeft, sngImgHPOS + sngPaperMarginTop)
                                        graGra.TranslateTransform(sngImgVPOS + sngImgWidthWork + sngPaperMarginLeft, sngImgHPOS + sngPaperMarginTop)
                                    Case 180
                                        objGra.TranslateTransform(sngImgVPOS + sngImgWidthWork + sngPaperMarginLeft, sngImgHPOS + sngImgHeightWork + sngPaperMarginTop)
                                        graGra.TranslateTransform(sngImgVPOS + sngImgWidthWork + sngPaperMarginLeft, sngImgHPOS + sngImgHeightWork + sngPaperMarginTop)
                                    Case 270
                                        objGra.TranslateTransform(sngImgVPOS + sngPaperMarginLeft, sngImgHPOS + sngImgHeightWork + sngPaperMarginTop)
                                        graGra.TranslateTransform(sngImgVPOS + sngPaperMarginLeft, sngImgHPOS + sngImgHeightWork + sngPaperMarginTop)
                                    Case Else
                                        objGra.TranslateTransform(sngImgVPOS + sngPaperMarginLeft, sngImgHPOS + sngPaperMarginTop)
                                        graGra.TranslateTransform(sngImgVPOS + sngPaperMarginLeft, sngImgHPOS + sngPaperMarginTop)
                                End Select
                                ' The angle is read from the row again and turns the placeholder
                                ' about the chosen corner.
                                objGra.RotateTransform(CInt(row(PD_IMAGEDATA_KAKUDO)))
                                graGra.RotateTransform(CInt(row(PD_IMAGEDATA_KAKUDO)))
                                '指定位置（印刷方向）への印刷
                                Select Case CInt(row(PD_IMAGEDATA_ALIGN))
                                    Case 4, 6    '引き伸ばし
                                        Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                            '印刷用スクリーン座標を移動してから印刷
                                            Case 90, 270
                                                ' As with image files, the stretched size swaps
                                                ' width and height at 90 and 270 degrees so that the
                                                ' result fills the unrotated frame.
                                                objGra.DrawImage(doctImg, 0, 0, sngImgHeightWork, sngImgWidthWork)
                                                graGra.DrawImage(doctImg, 0, 0, sngImgHeightWork, sngImgWidthWork)
                                            Case Else
                                                objGra.DrawImage(doctImg, 0, 0, sngImgWidthWork, sngImgHeightWork)
                                                graGra.DrawImage(doctImg, 0, 0, sngImgWidthWork, sngImgHeightWork)
                                        End Select
                                    Case 5 '等倍印刷
                                        ' The placeholder fit keeps the smaller of the two
                                        ' per-axis ratios as a single scale. The result is then
                                        ' centred by half of the leftover space, as for image
                                        ' files.
                                        Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                            Case 90, 270
                                                If sngImgHeight / (doctImg.Width * PD_PIXELSMM_X) <= sngImgWidth / (doctImg.Height * PD_PIXELSMM_Y) Then
                                                    sngFontRate = sngImgHeight / doctImg.Width * PD_PIXELSMM_X
                                                Else
                                                    sngFontRate = sngImgWidth / doctImg.Height * PD_PIXELSMM_Y
                                                End If
                                            Case Else
                                                If sngImgHeight / (doctImg.Height * PD_PIXELSMM_X) <= sngImgWidth / (doctImg.Width * PD_PIXELSMM_Y) Then
                                                    sngFontRate = sngImgHeight / doctImg.Height * PD_PIXELSMM_Y
                                                Else
                                                    sngFontRate = sngImgWidth / doctImg.Width * PD_PIXELSMM_X
                                                End If
                                        End Select
                                        ' This drawn size is used only for the centring offsets
                                        ' that follow. The DrawImage calls repeat the same
                                        ' products.
                                        Dim sngBarDrawWidth As Single = doctImg.Width * sngFontRate * PD_PIXELSMM_X
                                        Dim sngBarDrawHeight As Single = doctImg.Height * sngFontRate * PD_PIXELSMM_Y
                                        Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                            Case 90, 270
                                                objGra.TranslateTransform(((sngImgHeight - sngBarDrawWidth) * 0.5F), ((sngImgWidth - sngBarDrawHeight) * 0.5F))
                                                graGra.TranslateTransform(((sngImgHeight - sngBarDrawWidth) * 0.5F), ((sngImgWidth - sngBarDrawHeight) * 0.5F))
                                            Case Else
                                                objGra.TranslateTransform(((sngImgWidth - sngBarDrawWidth) * 0.5F), ((sngImgHeight - sngBarDrawHeight) * 0.5F))
                                                graGra.TranslateTransform(((sngImgWidth - sngBarDrawWidth) * 0.5F), ((sngImgHeight - sngBarDrawHeight) * 0.5F))
                                        End Select
                                        '印刷用スクリーン座標を移動してから印刷
                                        objGra.DrawImage(doctImg, 0, 0, doctImg.Width * PD_PIXELSMM_X * sngFontRate, doctImg.Height * PD_PIXELSMM_Y * sngFontRate)
                                        ' Both surfaces receive the centred placeholder before the
                                        ' transforms are cleared.
                                        graGra.DrawImage(doctImg, 0, 0, doctImg.Width * PD_PIXELSMM_X * sngFontRate, doctImg.Height * PD_PIXELSMM_Y * sngFontRate)
                                End Select
                                ' The placeholder is released and the transforms reset after each
                                ' such element, so the next row starts from the page origin.
                                doctImg.Dispose()
                                objGra.RotateTransform(0.0F)
                                objGra.ResetTransform()
                                graGra.RotateTransform(0.0F)
                                graGra.ResetTransform()
                            Case Else
                                ' A non-zero ImgBarType creates a new barcode control for this
                                ' element. The control is set to millimetres and the printer DPI,
                                ' and the size settings below are converted from millimetres to
                                ' dots using that DPI.
                                If CInt(row("ImgBarType")) <> 0 Then
                                    doctBarcode = New AdvanceSoftware.VBBarCode4.BarCodeControl
                                    With doctBarcode
                                        ._Unit = AdvanceSoftware.VBBarCode4.Unit.Millimeter
                                        .DpiX = intDpiX
                                        .DpiY = intDpiY
                                        ' The quiet setting is fixed at 1 for every barcode, and
                                        ' no row column changes it.
                                        .Quiet = 1
                                        .Value = ""
                                        ' The sample value is built by appending the last digit of
                                        ' each counter from 1 to 100. This gives a 100-character
                                        ' string of 1234567890 repeated ten times, which each
                                        ' symbology then cuts to its own length.
                                        For intCnt As Integer = 1 To 100
                                            If intCnt Mod 10 = 0 Then
                                                .Value = .Value & "0"
                                            Else
                                                .Value = .Value & CStr(intCnt Mod 10)
                                            End If
                                        Next
                                        ' Type 0 uses the stored text as the barcode value. Types
                                        ' 1 and 3 read a parent field, and type 2 reads a child
                                        ' field, but only in test mode with data loaded. Otherwise
                                        ' the value is the sample string cut to the symbology
                                        ' length.
                                        Select Case CInt(row(PD_IMAGEDATA_TYPE))
                                            Case 0                       'テキストモード
                                                .Value = row(PD_IMAGEDATA_TEXT).ToString()
                                            Case 1, 3     'フィールドコード
                                                If S_TEST AndAlso blnDbSet Then   'テストの場合それに応じた印刷文字列の組立
                                                    Select Case CInt(row(PD_IMAGEDATA_DATANO)) 'データNo直接指定の場合
                                                        ' Field numbers 0 and 501 get a fixed eight-digit
                                                        ' sample. Other numbers read the column formed from
                                                        ' F and the three-digit number, so field 12 reads
                                                        ' F012 from the first data row.
                                                        Case 0, 501 '日付
                                                            .Value = "99999999"
                                                        Case Else
                                                            .Value = dttDataTable.Rows(0)("F" & CInt(row(PD_IMAGEDATA_DATANO)).ToString("000")).ToString()
                                                    End Select
                                                Else
                                                    ' The cut length depends on the barcode type: 8 for
                                                    ' type 1, 13 for type 2, 20 for type 12, and the
                                                    ' row's digit count for all other types. Substring
                                                    ' needs at least that many characters, so the digit
                                                    ' column must not exceed the sample's 100.
                                                    Select Case CInt(row("ImgBarType"))
                                                        Case 1       'ＪＡＮ８
                                                            .Value = .Value.Substring(0, 8)
                                                        Case 2      'ＪＡＮ１３
                                                            .Value = .Value.Substring(0, 13)
                                                        Case 12                 '物流シンボル標準用
                                                            .Value = .Value.Substring(0, 20)
                                                        Case Else
                                                            .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                                    End Select
                                                End If
                                            Case 2          '子画面
                                                ' Child fields in test mode depend on blnDbLinesSet,
                                                ' not the parent flag, and they read the first row
                                                ' of the lines table.
                                                If S_TEST AndAlso blnDbLinesSet Then   'テストの場合それに応じた印刷文字列の組立
                                                    Select Case CInt(row(PD_IMAGEDATA_DATANO)) 'データNo直接指定の場合
                                                        Case 0, 501 '日付
                                                            .Value = "99999999"
                                                        Case Else
                                                            ' The child column name follows the same F plus
                                                            ' three-digit pattern as the parent's. A missing
                                                            ' column raises an exception from the DataRow
                                                            ' indexer.
                                                            .Value = dttDataLinesTable.Rows(0)("F" & CInt(row(PD_IMAGEDATA_DATANO)).ToString("000")).ToString()
                                                    End Select
                                                Else
                                                    Select Case CInt(row("ImgBarType"))
                                                        Case 1       'ＪＡＮ８
                                                            .Value = .Value.Substring(0, 8)
                                                        Case 2      'ＪＡＮ１３
                                                            .Value = .Value.Substring(0, 13)
                                                        Case 12                 '物流シンボル標準用
                                                            .Value = .Value.Substring(0, 20)
                                                        Case Else
                                                            .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                                    End Select
                                                End If
                                            ' Any other element type uses the sample string cut to
                                            ' the symbology length, in test mode as well.
                                            Case Else
                                                Select Case CInt(row("ImgBarType"))
                                                    Case 1   'ＪＡＮ８
                                                        .Value = .Value.Substring(0, 8)
                                                    Case 2  'ＪＡＮ１３
                                                        .Value = .Value.Substring(0, 13)
                                                    Case 12                 '物流シンボル標準用
                                                        .Value = .Value.Substring(0, 20)
                                                    Case Else
                                                        .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                                End Select
                                        End Select
                                        ' The symbology switch cuts the value again for types 1 to
                                        ' 9, so a field value read above is also limited to that
                                        ' type's length. A field value must therefore be at least
                                        ' that long. Types 10 to 16 keep the value unchanged, and
                                        ' an unlisted type leaves the control's default symbology.
                                        Select Case CInt(row("ImgBarType"))
                                            Case 1 'ＪＡＮ８
                                                ' EAN8 and EAN13 are always cut to 8 and 13
                                                ' characters, whatever the digit column holds.
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.EAN8
                                                .Value = .Value.Substring(0, 8)
                                            Case 2 'ＪＡＮ１３
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.EAN13
                                                .Value = .Value.Substring(0, 13)
                                            Case 3 'ＩＴＦ
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.ITF
                                                .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                            Case 4 'コード３９
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.Code39
                                                .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                            Case 5
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.Code93
                                                .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                            Case 6
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.Code128
                                                .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                            Case 7
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.DataMatrix
                                                .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                            Case 8
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.PDF417
                                                .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                            Case 9
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.QRCode
                                                .Value = .Value.Substring(0, CInt(row(PD_IMAGEDATAwDigit)))
                                            Case 10
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.EAN_Composite
                                            Case 11
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.MicroPDF417
                                            Case 12                 '物流シンボル標準用
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.ITF14
                                            Case 13
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.RSS14
                                            Case 14
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.MicroQRCode
                                            Case 15
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.NW7
                                            Case 16
                                                ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.JapanPost
                                        End Select
                                        ' Each option below is set only for the codes it lists,
                                        ' and any other stored code leaves the control's default
                                        ' in place. The codes are not uniform: flat height uses 1
                                        ' for False and 2 for True, while check characters and
                                        ' messages use 1 for True.
                                        Select Case CInt(row("ImgBarRotate"))    '回転度
                                            Case 0
                                                ' Rotation codes 0 to 3 are passed to the control
                                                ' unchanged. This rotation is separate from the
                                                ' element angle used for images and text.
                                                .Rotate = 0
                                            Case 1
                                                .Rotate = 1
                                            Case 2
                                                .Rotate = 2
                                            Case 3
                                                .Rotate = 3
                                        End Select
                                        Select Case CInt(row("ImgBarCheckSet"))  'チェック
                                            Case 1
                                                .CheckCharMode = True
                                            Case 2
                                                .CheckCharMode = False
                                        End Select
                                        Select Case CInt(row("ImgBarMessageSet"))    'メッセージ表示
                                            Case 1
                                                .ShowMessage = True
                                            Case 2
                                                .ShowMessage = False
                                        End Select
                                        Select Case CInt(row("ImgBarFlatHeight"))    'フラット
                                            Case 1
                                                .FlatHeight = False
                                            Case 2
                                                .FlatHeight = True
                                        End Select
                                        ' For the Code128 start set, 9 selects the default set and
                                        ' 1 to 3 select sets A to C.
                                        Select Case CInt(row("ImgBarCode128Start"))  'ＣＯＤＥ１２８接頭部
                                            Case 9
                                                .Codeset = AdvanceSoftware.VBBarCode4.Codeset.Default
                                            Case 1
                                                .Codeset = AdvanceSoftware.VBBarCode4.Codeset.A
                                            Case 2
                                                .Codeset = AdvanceSoftware.VBBarCode4.Codeset.B
                                            Case 3
                                                .Codeset = AdvanceSoftware.VBBarCode4.Codeset.C
                                        End Select
                                        Select Case CInt(row("ImgBarItfShowBearer")) 'ＩＴＦの場合 ＢＥＡＲＥＲ
                                            Case 1
                                                .ShowBearer = True
                                            Case 2
                                                .ShowBearer = False
                                        End Select
                                        ' For the NW7 check pattern, 5 means none, codes 1 to 4
                                        ' map to Type1 to Type4, and 6 and 7 map to Type5 and
                                        ' Type6.
                                        Select Case CInt(row("ImgBarNw7Checksum"))   'ＮＷ－７
                                            Case 5
                                                .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.No
                                            Case 1
                                                .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Type1
                                            Case 2
                                                .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Type2
                                            Case 3
                                                .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Type3
                                            Case 4
                                                .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Type4
                                            Case 6
                                                .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Type5
                                            Case 7
                                                .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Type6
                                        End Select
                                        Select Case CInt(row("ImgBarQRModel"))   'QRモデル
                                            Case 1
                                                .QRModel = AdvanceSoftware.VBBarCode4.QRModel.Model1
                                            Case 2
                                                .QRModel = AdvanceSoftware.VBBarCode4.QRModel.Model2
                                        End Select
                                        ' QR error correction levels 1 to 4 map to L, M, Q and H
                                        ' in that order.
                                        Select Case CInt(row("ImgBarQRLevel"))   'QRエラー訂正レベル
                                            Case 1
                                                .QRLevel = AdvanceSoftware.VBBarCode4.QRLevel.L
                                            Case 2
                                                .QRLevel = AdvanceSoftware.VBBarCode4.QRLevel.M
                                            Case 3
                                                .QRLevel = AdvanceSoftware.VBBarCode4.QRLevel.Q
                                            Case 4
                                                .QRLevel = AdvanceSoftware.VBBarCode4.QRLevel.H
                                        End Select
                                        ' QR version 99 selects automatic sizing, and 1 to 40
                                        ' select that version directly.
                                        Select Case CInt(row("ImgBarQRVersion")) 'QRバージョン
                                            Case 99
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Auto
                                            Case 1
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version1
                                            Case 2
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version2
                                            Case 3
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version3
                                            Case 4
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version4
                                            Case 5
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version5
                                            Case 6
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version6
                                            Case 7
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version7
                                            Case 8
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version8
                                            Case 9
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version9
                                            Case 10
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version10
                                            Case 11
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version11
                                            Case 12
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version12
                                            Case 13
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version13
                                            Case 14
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version14
                                            Case 15
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version15
                                            Case 16
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version16
                                            Case 17
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version17
                                            Case 18
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version18
                                            Case 19
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version19
                                            Case 20
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version20
                                            Case 21
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version21
                                            Case 22
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version22
                                            Case 23
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version23
                                            Case 24
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version24
                                            Case 25
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version25
                                            Case 26
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version26
                                            Case 27
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version27
                                            Case 28
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version28
                                            Case 29
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version29
                                            Case 30
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version30
                                            Case 31
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version31
                                            Case 32
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version32
                                            Case 33
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version33
                                            Case 34
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version34
                                            Case 35
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version35
                                            Case 36
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version36
                                            Case 37
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version37
                                            Case 38
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version38
                                            Case 39
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version39
                                            Case 40
                                                .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.Version40
                                        End Select
                                        ' Mask code 9 means no fixed mask, and 1 to 8 select Type1
                                        ' to Type8.
                                        Select Case CInt(row("ImgBarQRMask")) 'QRマスクパターン
                                            Case 9
                                                .QRMask = AdvanceSoftware.VBBarCode4.QRMask.No
                                            Case 1
                                                .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Type1
                                            Case 2
                                                .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Type2
                                            Case 3
                                                .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Type3
                                            Case 4
                                                .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Type4
                                            Case 5
                                                .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Type5
                                            Case 6
                                                .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Type6
                                            Case 7
                                                .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Type7
                                            Case 8
                                                .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Type8
                                        End Select
                                        ' A zero value keeps the control's default. Millimetre
                                        ' widths become dots by multiplying by DPI over 25.4, so
                                        ' 0.5 mm at 600 dpi gives about 11.8 dots. Char gap, bar
                                        ' height and bar width use the same conversion, while
                                        ' black ratio, bar ratio, char size and point are passed
                                        ' unconverted.
                                        If CSng(row("ImgBarElementWidth")) <> 0.0 Then     '単位をdpiに
                                            doctBarcode.Element = CSng(row("ImgBarElementWidth")) * doctBarcode.DpiX / 25.4F       'mm⇒dpi
                                        End If
                                        If CSng(row("ImgBarBlackRatio")) <> 0.0 Then       'ｂｒ
                                            ' The black ratio is rounded to an integer by CInt,
                                            ' which rounds halves to even, so 2.5 becomes 2.
                                            doctBarcode.BlackRatio = CInt(CSng(row("ImgBarBlackRatio")))   'ｂｒ
                                        End If
                                        If CSng(row("ImgBarBarRatio")) <> 0.0 Then      'ｂａｒレシオ
                                            doctBarcode.BarRatio = CSng(row("ImgBarBarRatio"))   'ｂａｒレシオ
                                        End If
                                        If CSng(row("ImgBarCharGap")) <> 0.0 Then       'ＣｈａｒＧａｐ
                                            doctBarcode.CharGap = CSng(row("ImgBarCharGap")) * doctBarcode.DpiX / 25.4F   'ＣｈａｒＧａｐ
                                        End If
                                        If CSng(row("ImgBarCharHeight")) <> 0.0 Then    'ｃｈａｒｈｅｉｇｈｔ
                                            doctBarcode.CharSize = CSng(row("ImgBarCharHeight")) 'ｃｈａｒｈｅｉｇｈｔ
                                        End If
                                        ' The start/stop column holds two characters. PadRight(2)
                                        ' guarantees a second one, so a one-letter value such as A
                                        ' sets the start to A and the stop to a space.
                                        If "" <> row("ImgBarStartStop").ToString Then   'ｓｔａｒｔｓｔｏｐ
                                            doctBarcode.StartChar = row("ImgBarStartStop").ToString.PadRight(2).Chars(0)  'ｓｔａｒｔｓｔｏｐ
                                            doctBarcode.StopChar = row("ImgBarStartStop").ToString.PadRight(2).Chars(1)    'ｓｔａｒｔｓｔｏｐ
                                        End If
                                        ' The point value is applied only when non-zero, so zero
                                        ' keeps the control's default.
                                        If CInt(row("ImgBarYubinPoint")) <> 0 Then     'ｓｈｏｗＰｏｉｎｔ
                                            doctBarcode.Point = CInt(row("ImgBarYubinPoint"))   'ｓｈｏｗＰｏｉｎｔ
                                        End If
                                        ' Bar height uses the vertical DPI, while the width-type
                                        ' settings use the horizontal one.
                                        If CSng(row("ImgBarHeight")) <> 0.0 Then 'ｈｅｉｇｈｔ
                                            doctBarcode.BarHeight = CSng(row("ImgBarHeight")) * doctBarcode.DpiY / 25.4F 'ｈｅｉｇｈｔ
                                        End If
                                        If CSng(row("ImgBarWidth")) <> 0.0 Then 'ｗｉｄｔｈ
                                            doctBarcode.BarWidth = CSng(row("ImgBarWidth")) * doctBarcode.DpiX / 25.4F 'ｗｉｄｔｈ
                                        End If
                                    End With
                                    '本来は.Getimage  だとブラックの文字が描画されない。
                                    Using imgBarPage As Image = doctBarcode.GetBarCodeImage(System.Drawing.Imaging.ImageFormat.Emf, True)
                                        ' The barcode is rendered as an EMF image and stretched
                                        ' into the frame at the current face margins, so its final
                                        ' size is set by the frame, not by the control's own width
                                        ' and height.
                                        objGra.DrawImage(imgBarPage, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS, sngImgWidth, sngImgHeight)
                                    End Using
                                    ' A second image is requested for the bitmap surface, so each
                                    ' surface draws and releases its own copy.
                                    Using imgBarDot As Image = doctBarcode.GetBarCodeImage(System.Drawing.Imaging.ImageFormat.Emf, True)
                                        graGra.DrawImage(imgBarDot, sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS, sngImgWidth, sngImgHeight)
                                    End Using
                                    ' The control is created for each barcode element and disposed
                                    ' once both surfaces have been drawn.
                                    doctBarcode.Dispose()
                                Else
                                    '文字
                                    If 1 > CInt(row("ImgHenpei")) Then row("ImgHenpei") = 100
                                    ' A width percentage below 1 is replaced by 100 and written
                                    ' back into the format row, so the shared format table keeps
                                    ' the corrected value. The ratio is the percentage over 100,
                                    ' so 80 gives 0.8.
                                    sngFontRate = CInt(row("ImgHenpei")) * 0.01F
                                    ' The brush and font come directly from the row as stored
                                    ' Color and Font objects. A new brush is created for every
                                    ' text row.
                                    objfontBrush = New SolidBrush(CType(row(PD_IMAGEDATAwFontColor), Color))
                                    objfnt = CType(row(PD_IMAGEDATAwFont), Font)
                                    ' Outside test mode the stored text is used and later passed
                                    ' through SculcuDsp with the row's expression. In test mode,
                                    ' field rows take sample values instead.
                                    If Not S_TEST Then
                                        strD_No = row(PD_IMAGEDATA_TEXT).ToString()
                                    Else
                                        Select Case CInt(row(PD_IMAGEDATA_TYPE))
                                            Case 1, 3     'フィールドコード
                                                If blnDbSet Then
                                                    ' Parent field numbers 0, 501, 511 and 512 show a
                                                    ' fixed eight-digit sample, and 513 to 515 keep the
                                                    ' stored text. Other numbers read the F column of
                                                    ' the first data row and pass it through
                                                    ' PF_PRINTCALCU when an expression is stored.
                                                    Select Case CInt(row(PD_IMAGEDATA_DATANO))
                                                        Case 0, 501, 511, 512
                                                            strD_No = "99999999"
                                                        Case 513, 514, 515
                                                            strD_No = row(PD_IMAGEDATA_TEXT).ToString()
                                                        Case Else
                                                            strD_No = dttDataTable.Rows(0)("F" & CInt(row(PD_IMAGEDATA_DATANO)).ToString("000")).ToString()
                                                            If row(PD_IMAGEDATA_SIKI).ToString() <> "" Then strD_No = PF_PRINTCALCU(strD_No, CStr(row(PD_IMAGEDATA_SIKI)), row("ImgType").ToString(), 1, 0, 0, 0)
                                                    End Select
                                                Else
                                                    strD_No = row(PD_IMAGEDATA_TEXT).ToString()
                                                End If
                                            Case 2          '子画面
                                                ' Child fields without loaded lines data fall back
                                                ' to the stored text. Only 0 and 501 get the fixed
                                                ' sample in this branch.
                                                If blnDbLinesSet Then
                                                    Select Case CInt(row(PD_IMAGEDATA_DATANO))
                                                        Case 0, 501
                                                            strD_No = "99999999"
                                                        Case Else
                                                            strD_No = dttDataLinesTable.Rows(0)("F" & CInt(row(PD_IMAGEDATA_DATANO)).ToString("000")).ToString()
                                                    End Select
                                                Else
                                                    strD_No = row(PD_IMAGEDATA_TEXT).ToString()
                                                End If
                                            Case Else
                                                strD_No = row(PD_IMAGEDATA_TEXT).ToString()
                                        End Select
                                    End If
                                    '前後の付加文字
                                    intDig = 0
                                    ' The affix state is reset for every text row, because these
                                    ' variables are method-level and would otherwise carry over
                                    ' from the previous row or face.
                                    strFormat = "00"
                                    strForBef = ""
                                    strForAft = ""
                                    ' The first character of the prefix and suffix columns is a
                                    ' flag and the rest is the affix text. The flags make up the
                                    ' two-character strFormat, prefix flag first, with 00 as the
                                    ' default. With one-byte characters, a begin value of 1# gives
                                    ' prefix #, strFormat 10 and an intDig of 1.
                                    If P_SJis.GetByteCount(row(PD_IMAGEDATAwStringBegin).ToString()) <> 0 Then
                                        ' intDig counts the affix bytes without the flag
                                        ' characters. Beginning with 1# and ending with 0kg, for
                                        ' example, gives 1 plus 2, which is 3.
                                        intDig = P_SJis.GetByteCount(row(PD_IMAGEDATAwStringBegin).ToString()) - 1
                                        strForBef = row(PD_IMAGEDATAwStringBegin).ToString().Substring(1)
                                        ' The prefix flag replaces the first character of
                                        ' strFormat and leaves the second one as it was.
                                        strFormat = row(PD_IMAGEDATAwStringBegin).ToString().Substring(0, 1) & strFormat.Substring(1, 1)
                                    End If
                                    If P_SJis.GetByteCount(row(PD_IMAGEDATAwStringEnd).ToString()) <> 0 Then
                                        intDig = intDig + P_SJis.GetByteCount(row(PD_IMAGEDATAwStringEnd).ToString()) - 1
                                        strForAft = row(PD_IMAGEDATAwStringEnd).ToString().Substring(1)
                                        ' The suffix flag replaces the second character, so prefix
                                        ' 1# and suffix 0kg give a strFormat of 10.
                                        strFormat = strFormat.Substring(0, 1) & row(PD_IMAGEDATAwStringEnd).ToString().Substring(0, 1)
                                    End If
                                    intFormat = 0
                                    ' ImgFormat adds to the character count whatever its byte
                                    ' length exceeds the digit column by. Digits of 6 and a format
                                    ' of 9 bytes, for example, give 3.
                                    If P_SJis.GetByteCount(row("ImgFormat").ToString()) <> 0 Then
                                        If "数値枠入" = row("ImgFormat").ToString().PadRight(4).Substring(0, 4) Then
                                            ' A format beginning with 数値枠入 is measured by the byte
                                            ' count of PF_NUMERICFRAMING's result for the part
                                            ' from the fifth character onward. A zero result adds
                                            ' nothing and skips the subtraction.
                                            intFormat = P_SJis.GetByteCount(PF_NUMERICFRAMING(row("ImgFormat").ToString().PadRight(5).Substring(4)))
                                            If intFormat <> 0 Then intFormat = intFormat - CInt(row(PD_IMAGEDATAwDigit))
                                        Else
                                            intFormat = P_SJis.GetByteCount(row("ImgFormat").ToString())
                                            intFormat = intFormat - CInt(row(PD_IMAGEDATAwDigit))
                                        End If
                                    End If
                                    ' Without an expression, the character count is the digits
                                    ' plus the affix bytes plus the format extra, for example 6
                                    ' plus 3 plus 0, giving 9.
                                    If "" = row(PD_IMAGEDATA_SIKI).ToString() Then
                                        intDigit = CInt(row(PD_IMAGEDATAwDigit)) + intDig + intFormat
                                    Else
                                        ' With an expression, characters five to seven of it are
                                        ' parsed as the count. Padding to seven makes a short
                                        ' expression yield spaces, so TryParse fails and the count
                                        ' becomes zero instead of an exception being raised.
                                        Integer.TryParse(row(PD_IMAGEDATA_SIKI).ToString().PadRight(7).Substring(4, 3), intDigit)
                                    End If
                                    ' The frame size is rounded to whole millimetres by CInt,
                                    ' which rounds halves to even, so 12.5 becomes 12 and 13.5
                                    ' becomes 14.
                                    doctImgSize = New Size(CInt(sngImgWidth), CInt(sngImgHeight))
                                    sngCharWidth = doctImgSize.Width
                                    ' Integer division gives the per-character width. A zero count
                                    ' keeps the full frame width and avoids dividing by zero.
                                    If intDigit <> 0 Then sngCharWidth = doctImgSize.Width \ intDigit
                                    sngCharHeight = doctImgSize.Height
                                    '自動調整
                                    If CInt(row(PD_IMAGEDATA_AUTOSET)) <> 0 Then
                                        ' AUTOSET 1 shrinks the width ratio to fit AUTOWIDTH. When
                                        ' the measured text is wider than the limit, the ratio
                                        ' becomes limit over measured, so 50 mm of text in a 40 mm
                                        ' limit gives 0.8 and replaces the stored percentage.
                                        ' AUTOSET 2 only sets the line advance used for wrapping.
                                        sngAutoWidth = CSng(row(PD_IMAGEDATA_AUTOWIDTH))
                                        If sngAutoWidth = 0 Then
                                            ' A zero AUTOWIDTH avoids the division and uses the
                                            ' frame width times the ratio.
                                            sngAutoWidthWork = CInt(doctImgSize.Width * sngFontRate)
                                        Else
                                            sngAutoWidthWork = CInt(doctImgSize.Width * sngFontRate / sngAutoWidth)
                                        End If
                                        Select Case CInt(row(PD_IMAGEDATA_AUTOSET))
                                            Case 1
                                                If Not S_TEST Then
                                                    ' Outside test mode the measurement uses intDigit
                                                    ' zeros, which approximates the widest value the
                                                    ' field can hold. objStringFormat still carries the
                                                    ' flags set by the previous text row at this point.
                                                    sngVoidPaperLinesPixel = objGra.MeasureString(StrDup(intDigit, "0"), objfnt, 5000, objStringFormat).Width
                                                    ' A text narrower than the limit leaves the ratio
                                                    ' unchanged, so auto-fit only ever shrinks text.
                                                    If sngAutoWidth < sngVoidPaperLinesPixel Then sngFontRate = sngAutoWidth / sngVoidPaperLinesPixel
                                                Else
                                                    sngVoidPaperLinesPixel = objGra.MeasureString(strForBef & strD_No & strForAft, objfnt, 5000, objStringFormat).Width
                                                    If sngAutoWidth < sngVoidPaperLinesPixel Then sngFontRate = sngAutoWidth / sngVoidPaperLinesPixel
                                                End If
                                            Case 2
                                                ' The line advance is the height of two zeros in the
                                                ' row font when AUTOLINES is zero. Otherwise it is
                                                ' AUTOLINES times PD_PIXELSMM_Y.
                                                If 0.0F = CSng(row(PD_IMAGEDATA_AUTOLINES)) Then
                                                    sngLinesMM = objGra.MeasureString("00", objfnt).Height
                                                Else
                                                    sngLinesMM = CSng(row(PD_IMAGEDATA_AUTOLINES)) * PD_PIXELSMM_Y
                                                End If
                                        End Select
                                    End If
                                    ' Anti-aliasing is set here on the print Graphics only. The
                                    ' strip Graphics gets its own setting when it is created.
                                    objGra.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                                    '印刷開始位置
                                    If Not S_LISTSETTING AndAlso 1 = CInt(row(PD_IMAGEDATA_SECTION)) Then
                                        ' Section 1 rows outside list setting are placed from the
                                        ' page origin without face margins, less the hard margins
                                        ' in a test print run. All other text rows add the current
                                        ' face margins. For text, 90 degrees keeps the top-left
                                        ' corner, 180 uses the bottom-right and 270 the
                                        ' bottom-left.
                                        If PD_TESTPRINT_RUN Then
                                            Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                Case 90
                                                    objGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS - sngPrintHardMarginTop)
                                                    graGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS - sngPrintHardMarginTop)
                                                Case 180
                                                    objGra.TranslateTransform(sngImgVPOS + sngImgWidth - sngPrintHardMarginLeft, sngImgHPOS + doctImgSize.Height - sngPrintHardMarginTop)
                                                    graGra.TranslateTransform(sngImgVPOS + sngImgWidth - sngPrintHardMarginLeft, sngImgHPOS + doctImgSize.Height - sngPrintHardMarginTop)
                                                Case 270
                                                    objGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS + doctImgSize.Height - sngPrintHardMarginTop)
                                                    graGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS + doctImgSize.Height - sngPrintHardMarginTop)
                                                Case Else
                                                    objGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS - sngPrintHardMarginTop)
                                                    graGra.TranslateTransform(sngImgVPOS - sngPrintHardMarginLeft, sngImgHPOS - sngPrintHardMarginTop)
                                            End Select
                                        Else
                                            ' Outside a test print run, section 1 text uses its
                                            ' position as it is, with neither face margins nor
                                            ' hard margins.
                                            Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                Case 90
                                                    objGra.TranslateTransform(sngImgVPOS, sngImgHPOS)
                                                    graGra.TranslateTransform(sngImgVPOS, sngImgHPOS)
                                                Case 180
                                                    objGra.TranslateTransform(sngImgVPOS + sngImgWidth, sngImgHPOS + doctImgSize.Height)
                                                    graGra.TranslateTransform(sngImgVPOS + sngImgWidth, sngImgHPOS + doctImgSize.Height)
                                                Case 270
                                                    objGra.TranslateTransform(sngImgVPOS, sngImgHPOS + doctImgSize.Height)
                                                    graGra.TranslateTransform(sngImgVPOS, sngImgHPOS + doctImgSize.Height)
                                                Case Else
                                                    objGra.TranslateTransform(sngImgVPOS, sngImgHPOS)
                                                    graGra.TranslateTransform(sngImgVPOS, sngImgHPOS)
                                            End Select
                                        End If
                                    Else
                                        ' Every text row that is not a section 1 row takes the
                                        ' current face margins, so it moves with each face.
                                        Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                            Case 90
                                                objGra.TranslateTransform(sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS)
                                                graGra.TranslateTransform(sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS)
                                            Case 180
                                                objGra.TranslateTransform(sngPaperMarginLeft + sngImgVPOS + sngImgWidth, sngPaperMarginTop + sngImgHPOS + doctImgSize.Height)
                                                graGra.TranslateTransform(sngPaperMarginLeft + sngImgVPOS + sngImgWidth, sngPaperMarginTop + sngImgHPOS + doctImgSize.Height)
                                            Case 270
                                                objGra.TranslateTransform(sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS + doctImgSize.Height)
                                                graGra.TranslateTransform(sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS + doctImgSize.Height)
                                            Case Else
                                                objGra.TranslateTransform(sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS)
                                                graGra.TranslateTransform(sngPaperMarginLeft + sngImgVPOS, sngPaperMarginTop + sngImgHPOS)
                                        End Select
                                    End If
                                    ' At 90 and 270 degrees the frame size is swapped into the
                                    ' rotated local axes, so the strip is long along the direction
                                    ' of the text. The width ratio then moves to the second scale
                                    ' argument.
                                    Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                        Case 90, 270
                                            doctImgSize = New Size(doctImgSize.Height, doctImgSize.Width)
                                            sngFontRateY = 1.0F
                                            sngFontRateX = sngFontRate
                                        Case Else
                                            sngFontRateY = sngFontRate
                                            sngFontRateX = 1.0F
                                    End Select
                                    ' Destination rectangle in local millimetres. Every text path
                                    ' ends by stretching the strip bitmap into this rectangle on
                                    ' both surfaces.
                                    objRectfZero = New RectangleF(0, 0, doctImgSize.Width, doctImgSize.Height)
                                    ' The strip Graphics and the class-level S_BMP left from the
                                    ' previous text row are released before new ones are made.
                                    ' S_BMP outlives this call and is released at the next text
                                    ' row.
                                    If graBmpStr IsNot Nothing Then graBmpStr.Dispose()
                                    If S_BMP IsNot Nothing Then S_BMP.Dispose()
                                    ' The strip size in pixels is the frame size in millimetres
                                    ' divided by PD_PIXELSMM and scaled by the printer DPI over
                                    ' PD_SIZE_DPI. The pitch step later uses the same conversion,
                                    ' and the resolution is then set to match the printer.
                                    S_BMP = New Bitmap(CInt(doctImgSize.Width / PD_PIXELSMM_X * (intDpiX / PD_SIZE_DPIX)), CInt(doctImgSize.Height / PD_PIXELSMM_Y * intDpiY / PD_SIZE_DPIY))
                                    S_BMP.SetResolution(intDpiX, intDpiY)
                                    ' intImageTop holds the pitch converted to strip pixels with
                                    ' the X factors.
                                    intImageTop = CInt(CSng(row(PD_IMAGEDATA_PICH)) / PD_PIXELSMM_X * (intDpiX / PD_SIZE_DPIX))
                                    graBmpStr = Graphics.FromImage(S_BMP)
                                    ' The strip is drawn in pixels, so the alignment code can use
                                    ' S_BMP.Width directly as a coordinate.
                                    graBmpStr.PageUnit = GraphicsUnit.Pixel
                                    graBmpStr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                                    ' The rotation is added after the placement translation, so
                                    ' the strip turns about the anchor corner.
                                    objGra.RotateTransform(CInt(row(PD_IMAGEDATA_KAKUDO)))
                                    graGra.RotateTransform(CInt(row(PD_IMAGEDATA_KAKUDO)))
                                    ' Field and child element types, plus type 21, get a thin
                                    ' outline of the frame in the font colour. It is drawn on the
                                    ' print surface only and is skipped when CS_DOTCOUNT is set,
                                    ' so the offscreen bitmap never contains these outlines.
                                    Select Case CInt(row(PD_IMAGEDATA_TYPE))
                                        Case 1 To 3, 21
                                            objpenPen = New Pen(CType(row(PD_IMAGEDATAwFontColor), Color), 0.1F)
                                            If Not CS_DOTCOUNT Then objGra.DrawRectangle(objpenPen, 0, 0, doctImgSize.Width, doctImgSize.Height)
                                    End Select
                                    ' An empty text skips the rest of this row. The transforms are
                                    ' reset here because Continue For bypasses the reset at the
                                    ' end of the row loop.
                                    If "" = strD_No Then
                                        objGra.ResetTransform()
                                        graGra.ResetTransform()
                                        Continue For
                                    End If
                                    ' Alignment is reset to Near for every row. The right and
                                    ' centre branches then set their own alignment before drawing.
                                    objStringFormat.Alignment = StringAlignment.Near
                                    ' For vertical GDI fonts the string format draws top to bottom
                                    ' and the strip is rotated by -90 degrees. The ratio moves to
                                    ' the other scale axis, so the compression always runs along
                                    ' the text.
                                    If objfnt.GdiVerticalFont Then
                                        objStringFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft Or StringFormatFlags.DirectionVertical
                                        graBmpStr.RotateTransform(-90.0F)
                                        sngFontRateY = 1.0F
                                        sngFontRateX = sngFontRate
                                    Else
                                        objStringFormat.FormatFlags = 0
                                        sngFontRateY = sngFontRate
                                        sngFontRateX = 1.0F
                                    End If
                                    ' AUTOSET 0 and 1 draw a single line, and 2 wraps the text
                                    ' across lines. In single-line mode, a zero pitch uses the
                                    ' font's own glyph widths, and a non-zero pitch places each
                                    ' byte at a fixed step.
                                    Select Case CInt(row(PD_IMAGEDATA_AUTOSET))
                                        Case 0, 1
                                            If 0.0F = CSng(row(PD_IMAGEDATA_PICH)) Then
                                                'ピッチ指定なし
                                                graBmpStr.ScaleTransform(sngFontRateY, sngFontRateX)
                                                ' The first scale argument scales the strip's x
                                                ' axis. For a horizontal font at 80 %, glyphs are
                                                ' narrowed to 0.8 of their width while keeping their
                                                ' height.
                                                Select Case CInt(row(PD_IMAGEDATA_ALIGN))
                                                    Case 0  '左寄せ
                                                        objStringFormat.Alignment = StringAlignment.Near
                                                        ' In test mode the sample or stored text is shown
                                                        ' unchanged. Otherwise it is passed through
                                                        ' SculcuDsp with the row's expression.
                                                        If S_TEST Then
                                                            strPrintWork = strD_No
                                                        Else
                                                            strPrintWork = SculcuDsp(strD_No, row(PD_IMAGEDATA_SIKI).ToString())
                                                        End If
                                                        ' The prefix is always attached first. A suffix flag
                                                        ' of 1 appends the suffix directly. Otherwise spaces
                                                        ' pad the string, prefix included, up to the byte
                                                        ' count of the digit column before the suffix is
                                                        ' added. With 8 digits, prefix # and text 123, for
                                                        ' example, four spaces are added.
                                                        If intDig <> 0 Then
                                                            strPrintWork = strForBef & strPrintWork
                                                            If strFormat.Substring(1, 1) = "1" Then
                                                                strPrintWork &= strForAft
                                                            Else
                                                                If CInt(row(PD_IMAGEDATAwDigit)) > P_SJis.GetByteCount(strPrintWork) Then
                                                                    strPrintWork = strPrintWork & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " "c) & strForAft
                                                                Else
                                                                    strPrintWork &= strForAft
                                                                End If
                                                            End If
                                                        End If
                                                        ' The text is drawn at the strip origin, and the
                                                        ' whole strip is then stretched into the frame on
                                                        ' both surfaces.
                                                        graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, 0, 0, objStringFormat)
                                                        objGra.DrawImage(S_BMP, objRectfZero)
                                                        graGra.DrawImage(S_BMP, objRectfZero)
                                                    Case 1  '右寄せ
                                                        objStringFormat.Alignment = StringAlignment.Far
                                                        If S_TEST Then
                                                            strPrintWork = strD_No
                                                        Else
                                                            strPrintWork = SculcuDsp(strD_No, row(PD_IMAGEDATA_SIKI).ToString())
                                                        End If
                                                        ' In this right-aligned path, padding counts only
                                                        ' the text and not the affixes. Format 11 attaches
                                                        ' both affixes directly, 10 pads before the suffix,
                                                        ' and any other combination pads between prefix and
                                                        ' text.
                                                        If intDig <> 0 Then
                                                            If strForBef <> "" AndAlso strForAft <> "" Then
                                                                Select Case strFormat
                                                                    Case "11"
                                                                        strPrintWork = strForBef & strPrintWork & strForAft
                                                                    Case "10"
                                                                        strPrintWork = strForBef & strPrintWork & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " "c) & strForAft
                                                                    Case Else
                                                                        strPrintWork = strForBef & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " "c) & strPrintWork & strForAft
                                                                End Select
                                                            ElseIf strForAft = "" Then
                                                                ' With only a prefix, its flag decides: 1 attaches
                                                                ' it directly, and any other value inserts padding
                                                                ' between prefix and text to push the text right.
                                                                If "1" = strFormat.Substring(0, 1) Then
                                                                    strPrintWork = strForBef & strPrintWork
                                                                Else
                                                                    strPrintWork = strForBef & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " "c) & strPrintWork
                                                                End If
                                                            Else
                                                                If "1" = strFormat.Substring(1, 1) Then
                                                                    strPrintWork &= strForAft
                                                                Else
                                                                    strPrintWork = strPrintWork & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " "c) & strForAft
                                                                End If
                                                            End If
                                                        End If
                                                        ' Far alignment, anchored at S_BMP.Width divided by
                                                        ' the ratio, makes the text end at the strip's right
                                                        ' edge after scaling. A 200-pixel strip at 0.8 draws
                                                        ' at 250 before scaling, which lands at 200.
                                                        Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                            Case 90, 270
                                                                If objfnt.GdiVerticalFont Then
                                                                    ' For vertical fonts the strip has been rotated, so
                                                                    ' the end position goes on the y coordinate instead
                                                                    ' of x.
                                                                    graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, 0, S_BMP.Width / sngFontRate, objStringFormat)
                                                                Else
                                                                    graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, S_BMP.Width / sngFontRate, 0, objStringFormat)
                                                                End If
                                                            Case Else
                                                                If objfnt.GdiVerticalFont Then
                                                                    graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, 0, S_BMP.Width / sngFontRate, objStringFormat)
                                                                Else
                                                                    graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, S_BMP.Width / sngFontRate, 0, objStringFormat)
                                                                End If
                                                        End Select
                                                        ' Both surfaces receive the same strip. Only the
                                                        ' print surface received the frame outline.
                                                        objGra.DrawImage(S_BMP, objRectfZero)
                                                        graGra.DrawImage(S_BMP, objRectfZero)
                                                    Case 2  '中央寄せ
                                                        objStringFormat.Alignment = StringAlignment.Center
                                                        If S_TEST Then
                                                            strPrintWork = strD_No
                                                        Else
                                                            strPrintWork = SculcuDsp(strD_No, row(PD_IMAGEDATA_SIKI).ToString())
                                                        End If
                                                        If intDig <> 0 Then
                                                            ' Centre padding is used only when more than two
                                                            ' bytes are free. Otherwise the affixes are attached
                                                            ' directly.
                                                            If 2 < CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork) Then
                                                                If strForBef <> "" AndAlso strForAft <> "" Then
                                                                    Select Case strFormat
                                                                        Case "11"
                                                                            strPrintWork = strForBef & strPrintWork & strForAft
                                                                        Case "10"
                                                                            strPrintWork = strForBef & strPrintWork & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " "c) & strForAft
                                                                        Case "01"
                                                                            strPrintWork = strForBef & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " "c) & strPrintWork & strForAft
                                                                        Case "00"
                                                                            ' Format 00 splits the free bytes evenly, so 10
                                                                            ' digits with 4 bytes of text give three spaces on
                                                                            ' each side. An odd remainder drops one space.
                                                                            intAutoLines = (CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork)) \ 2
                                                                            strPrintWork = strForBef & StrDup(intAutoLines, " "c) & strPrintWork & StrDup(intAutoLines, " "c) & strForAft
                                                                    End Select
                                                                ElseIf strForAft = "" Then
                                                                    If "1" = strFormat.Substring(0, 1) Then
                                                                        strPrintWork = strForBef & strPrintWork
                                                                    Else
                                                                        strPrintWork = strForBef & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " "c) & strPrintWork
                                                                    End If
                                                                Else
                                                                    If "1" = strFormat.Substring(1, 1) Then
                                                                        strPrintWork &= strForAft
                                                                    Else
                                                                        strPrintWork = strPrintWork & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " "c) & strForAft
                                                                    End If
                                                                End If
                                                            Else
                                                                ' With two or fewer free bytes, the affixes are
                                                                ' attached without padding, and the centred
                                                                ' alignment places the result.
                                                                strPrintWork = strForBef & strPrintWork & strForAft
                                                            End If
                                                        End If
                                                        ' Centre alignment is anchored at half the strip
                                                        ' width over the ratio, which after scaling is the
                                                        ' middle of the strip.
                                                        Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                            Case 90, 270
                                                                If objfnt.GdiVerticalFont Then
                                                                    graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, 0, S_BMP.Width * 0.5F / sngFontRate, objStringFormat)
                                                                Else
                                                                    graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, S_BMP.Width * 0.5F / sngFontRate, 0, objStringFormat)
                                                                End If
                                                            Case Else
                                                                If objfnt.GdiVerticalFont Then
                                                                    graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, 0, S_BMP.Width * 0.5F / sngFontRate, objStringFormat)
                                                                Else
                                                                    graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, S_BMP.Width * 0.5F / sngFontRate, 0, objStringFormat)
                                                                End If
                                                        End Select
                                                        objGra.DrawImage(S_BMP, objRectfZero)
                                                        graGra.DrawImage(S_BMP, objRectfZero)
                                                    Case 3  '均等割付
                                                        ' Justified text always includes both affixes and
                                                        ' ignores the affix flags and SculcuDsp, because
                                                        ' strD_No is used directly.
                                                        strPrintWork = strForBef & strD_No & strForAft
                                                        ' The measured width is unscaled, because
                                                        ' MeasureString ignores the strip's scale transform.
                                                        sngrowleftend = graBmpStr.MeasureString(strPrintWork, objfnt).Width
                                                        ' A single character is centred in the leftover
                                                        ' space, because there are no gaps to spread it
                                                        ' across.
                                                        If 1 = strPrintWork.Length Then
                                                            Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                                Case 90, 270
                                                                    sngLinesPixel = (S_BMP.Height - sngrowleftend) * 0.5F
                                                                    If objfnt.GdiVerticalFont Then
                                                                        graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, 0, sngLinesPixel, objStringFormat)
                                                                    Else
                                                                        graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, sngLinesPixel, 0, objStringFormat)
                                                                    End If
                                                                Case Else
                                                                    sngLinesPixel = (S_BMP.Width - sngrowleftend) * 0.5F
                                                                    If objfnt.GdiVerticalFont Then
                                                                        graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, 0, sngLinesPixel, objStringFormat)
                                                                    Else
                                                                        graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, sngLinesPixel, 0, objStringFormat)
                                                                    End If
                                                            End Select
                                                            objGra.DrawImage(S_BMP, objRectfZero)
                                                            graGra.DrawImage(S_BMP, objRectfZero)
                                                        Else
                                                            Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                                Case 90, 270
                                                                    ' The gap between characters is the strip width
                                                                    ' minus the scaled text width, shared over the n
                                                                    ' minus 1 gaps and then unscaled. Each character
                                                                    ' then advances by one gap plus the average glyph
                                                                    ' width.
                                                                    sngLinesPixel = (S_BMP.Width - sngrowleftend * sngFontRate) / (strPrintWork.Length - 1) / sngFontRate
                                                                    ' The ratio cancels out here, so this is the
                                                                    ' measured width over the character count. For a
                                                                    ' 300-pixel strip at ratio 1 with five characters
                                                                    ' measuring 200, the gap is 25 and the average 40,
                                                                    ' which puts character 4 at 260.
                                                                    sngrowleftend = sngrowleftend * sngFontRate / strPrintWork.Length / sngFontRate
                                                                    If objfnt.GdiVerticalFont Then
                                                                        ' Substring(0, intX).Length equals intX, so the
                                                                        ' offset grows by one gap and one average glyph
                                                                        ' width for each character.
                                                                        For intX = 0 To strPrintWork.Length - 1
                                                                            graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, strPrintWork.Substring(0, intX).Length * sngLinesPixel + sngrowleftend * intX, objStringFormat)
                                                                        Next
                                                                    Else
                                                                        For intX = 0 To strPrintWork.Length - 1
                                                                            graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, strPrintWork.Substring(0, intX).Length * sngLinesPixel + sngrowleftend * intX, 0, objStringFormat)
                                                                        Next
                                                                    End If
                                                                Case Else
                                                                    sngLinesPixel = (S_BMP.Width - sngrowleftend * sngFontRate) / (strPrintWork.Length - 1) / sngFontRate
                                                                    sngrowleftend = sngrowleftend * sngFontRate / strPrintWork.Length / sngFontRate
                                                                    If objfnt.GdiVerticalFont Then
                                                                        For intX = 0 To strPrintWork.Length - 1
                                                                            graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, strPrintWork.Substring(0, intX).Length * sngLinesPixel + sngrowleftend * intX, objStringFormat)
                                                                        Next
                                                                    Else
                                                                        For intX = 0 To strPrintWork.Length - 1
                                                                            graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, strPrintWork.Substring(0, intX).Length * sngLinesPixel + sngrowleftend * intX, 0, objStringFormat)
                                                                        Next
                                                                    End If
                                                            End Select
                                                            ' The strip is stretched into the frame only for
                                                            ' multi-character text. The single-character case
                                                            ' draws its own copy above.
                                                            objGra.DrawImage(S_BMP, objRectfZero)
                                                            graGra.DrawImage(S_BMP, objRectfZero)
                                                        End If
                                                End Select
                                            Else
                                                'ピッチ指定あり
                                                graBmpStr.ScaleTransform(sngFontRateY, sngFontRateX)
                                                ' In fixed-pitch mode, each byte of text advances by
                                                ' PICH converted to bitmap pixels with the same
                                                ' factors as the bitmap size. The result is divided
                                                ' by sngFontRate so the scale transform restores
                                                ' the configured pitch. For example, if 24 pixels
                                                ' are wanted at a ratio of 0.8, the pre-scale step
                                                ' is 30.
                                                sngLinesPixel = CSng(row(PD_IMAGEDATA_PICH)) / PD_PIXELSMM_X * (intDpiX / PD_SIZE_DPIX) / sngFontRate
                                                ' In fixed-pitch mode every alignment draws one
                                                ' character at a time at a byte-based step, so the
                                                ' spacing does not depend on the font's glyph
                                                ' widths.
                                                Select Case CInt(row(PD_IMAGEDATA_ALIGN))
                                                    Case 0  '左寄せ
                                                        If S_TEST Then
                                                            strPrintWork = strD_No
                                                        Else
                                                            strPrintWork = SculcuDsp(strD_No, row(PD_IMAGEDATA_SIKI).ToString())
                                                        End If
                                                        ' In pitch mode, left padding depends on the suffix
                                                        ' flag and counts only the text. Both affixes are
                                                        ' always attached.
                                                        If intDig <> 0 Then
                                                            If strFormat.Substring(1, 1) = "1" Then
                                                                strPrintWork = strForBef & strPrintWork & strForAft
                                                            Else
                                                                ' The pad fills the text up to the digit column's
                                                                ' byte count before the suffix, so the suffix stays
                                                                ' in a fixed column.
                                                                If CInt(row(PD_IMAGEDATAwDigit)) > P_SJis.GetByteCount(strPrintWork) Then
                                                                    strPrintWork = strForBef & strPrintWork & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " ") & strForAft
                                                                Else
                                                                    strPrintWork = strForBef & strPrintWork & strForAft
                                                                End If
                                                            End If
                                                        End If
                                                        ' Each character is drawn at the byte count of the
                                                        ' characters before it times the step. A character
                                                        ' following three one-byte characters, for example,
                                                        ' sits at three steps.
                                                        Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                            Case 90, 270
                                                                If objfnt.GdiVerticalFont Then
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        ' The vertical-font variant puts the same offset on
                                                                        ' y, because the strip has been rotated by -90
                                                                        ' degrees.
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, objStringFormat)
                                                                    Next
                                                                Else
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, 0, objStringFormat)
                                                                    Next
                                                                End If
                                                            Case Else
                                                                If objfnt.GdiVerticalFont Then
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, objStringFormat)
                                                                    Next
                                                                Else
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, 0, objStringFormat)
                                                                    Next
                                                                End If
                                                        End Select
                                                        ' Both surfaces receive the pitched strip stretched
                                                        ' into the frame.
                                                        objGra.DrawImage(S_BMP, objRectfZero)
                                                        graGra.DrawImage(S_BMP, objRectfZero)
                                                    Case 1  '右寄せ
                                                        If S_TEST Then
                                                            strPrintWork = strD_No
                                                        Else
                                                            strPrintWork = SculcuDsp(strD_No, row(PD_IMAGEDATA_SIKI).ToString())
                                                        End If
                                                        If intDig <> 0 Then
                                                            ' Right padding depends on the prefix flag, and the
                                                            ' spaces go between prefix and text.
                                                            If strFormat.Substring(0, 1) = "1" Then
                                                                strPrintWork = strForBef & strPrintWork & strForAft
                                                            Else
                                                                If CInt(row(PD_IMAGEDATAwDigit)) > P_SJis.GetByteCount(strPrintWork) Then
                                                                    strPrintWork = strForBef & StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork), " ") & strPrintWork & strForAft
                                                                Else
                                                                    strPrintWork = strForBef & strPrintWork & strForAft
                                                                End If
                                                            End If
                                                        End If
                                                        Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                            Case 90, 270
                                                                If objfnt.GdiVerticalFont Then
                                                                    ' Right alignment moves the strip origin by the
                                                                    ' strip width over the ratio minus the total steps,
                                                                    ' so the last step ends at the right edge. A
                                                                    ' 240-pixel strip at ratio 1 with ten bytes at 20
                                                                    ' moves by 40.
                                                                    graBmpStr.TranslateTransform(0, S_BMP.Width / sngFontRate - P_SJis.GetByteCount(strPrintWork) * sngLinesPixel)
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, objStringFormat)
                                                                    Next
                                                                Else
                                                                    graBmpStr.TranslateTransform(S_BMP.Width / sngFontRate - P_SJis.GetByteCount(strPrintWork) * sngLinesPixel, 0)
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, 0, objStringFormat)
                                                                    Next
                                                                End If
                                                            Case Else
                                                                If objfnt.GdiVerticalFont Then
                                                                    graBmpStr.TranslateTransform(0, S_BMP.Width / sngFontRate - P_SJis.GetByteCount(strPrintWork) * sngLinesPixel)
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, objStringFormat)
                                                                    Next
                                                                Else
                                                                    graBmpStr.TranslateTransform(S_BMP.Width / sngFontRate - P_SJis.GetByteCount(strPrintWork) * sngLinesPixel, 0)
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, 0, objStringFormat)
                                                                    Next
                                                                End If
                                                        End Select
                                                        ' This translation stays on graBmpStr, and the strip
                                                        ' Graphics is disposed before the next text row, so
                                                        ' it does not affect later rows.
                                                        objGra.DrawImage(S_BMP, objRectfZero)
                                                        graGra.DrawImage(S_BMP, objRectfZero)
                                                    Case 2  '中央寄せ
                                                        If S_TEST Then
                                                            strPrintWork = strD_No
                                                        Else
                                                            strPrintWork = SculcuDsp(strD_No, row(PD_IMAGEDATA_SIKI).ToString())
                                                        End If
                                                        If intDig <> 0 Then
                                                            ' In pitch mode, centring pads with half the free
                                                            ' bytes. Formats 10 and 01 put that half on one side
                                                            ' only, and 00 puts it on both sides.
                                                            If 2 < CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork) Then
                                                                Select Case strFormat
                                                                    Case "11"
                                                                        strPrintWork = strForBef & strPrintWork & strForAft
                                                                    Case "10"
                                                                        strPrintWork = strForBef & strPrintWork & StrDup((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork)) \ 2, " ") & strForAft
                                                                    Case "01"
                                                                        strPrintWork = strForBef & StrDup((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork)) \ 2, " ") & strPrintWork & strForAft
                                                                    Case "00"
                                                                        ' With 10 digits and 4 bytes of text, format 00 adds
                                                                        ' three spaces on each side.
                                                                        strPrintWork = strForBef & StrDup((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork)) \ 2, " ") & strPrintWork & StrDup((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(strPrintWork)) \ 2, " ") & strForAft
                                                                End Select
                                                            Else
                                                                strPrintWork = strForBef & strPrintWork & strForAft
                                                            End If
                                                        End If
                                                        Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                            Case 90, 270
                                                                If objfnt.GdiVerticalFont Then
                                                                    ' After padding, the origin moves by half of the
                                                                    ' leftover width, so the steps are centred in the
                                                                    ' strip.
                                                                    graBmpStr.TranslateTransform(0, (S_BMP.Width / sngFontRate - P_SJis.GetByteCount(strPrintWork) * sngLinesPixel) * 0.5F)
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, objStringFormat)
                                                                    Next
                                                                Else
                                                                    graBmpStr.TranslateTransform((S_BMP.Width / sngFontRate - P_SJis.GetByteCount(strPrintWork) * sngLinesPixel) * 0.5F, 0)
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, 0, objStringFormat)
                                                                    Next
                                                                End If
                                                            Case Else
                                                                If objfnt.GdiVerticalFont Then
                                                                    graBmpStr.TranslateTransform(0, (S_BMP.Width / sngFontRate - P_SJis.GetByteCount(strPrintWork) * sngLinesPixel) * 0.5F)
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, objStringFormat)
                                                                    Next
                                                                Else
                                                                    graBmpStr.TranslateTransform((S_BMP.Width / sngFontRate - P_SJis.GetByteCount(strPrintWork) * sngLinesPixel) * 0.5F, 0)
                                                                    For intX = 0 To strPrintWork.Length - 1
                                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, P_SJis.GetByteCount(strPrintWork.Substring(0, intX)) * sngLinesPixel, 0, objStringFormat)
                                                                    Next
                                                                End If
                                                        End Select
                                                        objGra.DrawImage(S_BMP, objRectfZero)
                                                        graGra.DrawImage(S_BMP, objRectfZero)
                                                    Case 3  '均等割付
                                                        strPrintWork = strForBef & strD_No & strForAft
                                                        ' Here the measurement is multiplied by the ratio
                                                        ' straight away, unlike the proportional branch.
                                                        sngrowleftend = graBmpStr.MeasureString(strPrintWork, objfnt).Width * sngFontRate
                                                        ' The single-character case centres the character
                                                        ' using half the remaining strip size.
                                                        If 1 = strPrintWork.Length Then
                                                            Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                                Case 90, 270
                                                                    sngLinesPixel = (S_BMP.Height - sngrowleftend) * 0.5F
                                                                    If objfnt.GdiVerticalFont Then
                                                                        graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, sngLinesPixel, 0, objStringFormat)
                                                                    Else
                                                                        graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, 0, sngLinesPixel, objStringFormat)
                                                                    End If
                                                                Case Else
                                                                    sngLinesPixel = (S_BMP.Width - sngrowleftend) * 0.5F
                                                                    If objfnt.GdiVerticalFont Then
                                                                        graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, 0, sngLinesPixel, objStringFormat)
                                                                    Else
                                                                        graBmpStr.DrawString(strPrintWork, objfnt, objfontBrush, sngLinesPixel, 0, objStringFormat)
                                                                    End If
                                                            End Select
                                                        Else
                                                            ' The per-character width is the scaled measurement
                                                            ' over the character count, times the ratio once
                                                            ' more.
                                                            sngrowleftend = sngrowleftend / strPrintWork.Length * sngFontRate
                                                            Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                                Case 90, 270
                                                                    ' The gap divides the leftover space over the n
                                                                    ' minus 1 gaps, and each character advances by one
                                                                    ' gap plus one character width.
                                                                    sngLinesPixel = (S_BMP.Height - sngrowleftend) / (strPrintWork.Length - 1)
                                                                    If objfnt.GdiVerticalFont Then
                                                                        For intX = 0 To strPrintWork.Length - 1
                                                                            graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, strPrintWork.Substring(0, intX).Length * sngLinesPixel + sngrowleftend * intX, 0, objStringFormat)
                                                                        Next
                                                                    Else
                                                                        For intX = 0 To strPrintWork.Length - 1
                                                                            graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, strPrintWork.Substring(0, intX).Length * sngLinesPixel + sngrowleftend * intX, 0, objStringFormat)
                                                                        Next
                                                                    End If
                                                                Case Else
                                                                    sngLinesPixel = (S_BMP.Width - sngrowleftend) / (strPrintWork.Length - 1)
                                                                    If objfnt.GdiVerticalFont Then
                                                                        For intX = 0 To strPrintWork.Length - 1
                                                                            graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, strPrintWork.Substring(0, intX).Length * sngLinesPixel + sngrowleftend * intX, objStringFormat)
                                                                        Next
                                                                    Else
                                                                        For intX = 0 To strPrintWork.Length - 1
                                                                            graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, strPrintWork.Substring(0, intX).Length * sngLinesPixel + sngrowleftend * intX, 0, objStringFormat)
                                                                        Next
                                                                    End If
                                                            End Select
                                                        End If
                                                        ' The justified strip is stretched into the frame
                                                        ' for both the single-character and the
                                                        ' multi-character case.
                                                        objGra.DrawImage(S_BMP, objRectfZero)
                                                        graGra.DrawImage(S_BMP, objRectfZero)
                                                End Select
                                            End If
                                        ' Wrapping mode switches the strip to millimetres, so the
                                        ' pitch, AUTOWIDTH and line advance are all in
                                        ' millimetres, and then applies the ratio scale.
                                        Case 2
                                            '自動改行
                                            graBmpStr.PageUnit = GraphicsUnit.Millimeter
                                            graBmpStr.ScaleTransform(sngFontRateY, sngFontRateX)
                                            ' Outside test mode the expression is applied before
                                            ' the affixes, and the affixes surround the whole text
                                            ' once.
                                            If Not S_TEST Then strD_No = SculcuDsp(strD_No, row(PD_IMAGEDATA_SIKI).ToString())
                                            strPrintWork = strForBef & strD_No & strForAft
                                            ' The pitch column gives the per-byte step in
                                            ' millimetres, and AUTOWIDTH gives the line length
                                            ' limit.
                                            sngLinesPixel = CSng(row(PD_IMAGEDATA_PICH))
                                            ' ImgAutoBegin is the continuation text placed at the
                                            ' start of every wrapped line. Its byte count sets the
                                            ' indent in pitch mode.
                                            Dim sngAutoWidthMax As Single = CSng(row(PD_IMAGEDATA_AUTOWIDTH))
                                            Dim intAutoBeginByte As Integer = P_SJis.GetByteCount(row("ImgAutoBegin").ToString())
                                            Dim strAutoLine As String = Nothing
                                            Dim sngAutoLength As Single = 0.0F
                                            ' With zero pitch, PF_GETAUTOWIDTH_STRING returns the
                                            ' next line piece, which is drawn with CR and LF
                                            ' removed. The origin then moves one line down, or one
                                            ' column left for vertical fonts, and the rest of the
                                            ' text gets the continuation text in front.
                                            If sngLinesPixel = 0.0F Then
                                                While strPrintWork <> ""
                                                    strAutoLine = PF_GETAUTOWIDTH_STRING(objfnt, strPrintWork, sngAutoWidthMax, sngFontRate, graBmpStr)
                                                    ' CR and LF are removed only from the drawn copy.
                                                    ' The remainder is still cut by the length of the
                                                    ' returned piece.
                                                    graBmpStr.DrawString(strAutoLine.Replace(vbCr, "").Replace(vbLf, ""), objfnt, objfontBrush, 0, 0, objStringFormat)
                                                    If objfnt.GdiVerticalFont Then
                                                        ' sngLinesMM was set in the auto-adjust block, which
                                                        ' ran for the same AUTOSET value of 2.
                                                        graBmpStr.TranslateTransform(-1.0F * sngLinesMM, 0)
                                                    Else
                                                        graBmpStr.TranslateTransform(0, sngLinesMM)
                                                    End If
                                                    ' The loop ends when a returned piece covers the
                                                    ' whole remainder, so each returned piece has to be
                                                    ' non-empty for the loop to finish.
                                                    If strPrintWork.Length > strAutoLine.Length Then
                                                        strPrintWork = row("ImgAutoBegin").ToString() & strPrintWork.Substring(strAutoLine.Length)
                                                    Else
                                                        strPrintWork = ""
                                                    End If
                                                End While
                                            Else
                                                ' With a fixed pitch, bytes are accumulated times
                                                ' the pitch. Once the running length reaches
                                                ' AUTOWIDTH, the origin moves down one line, the
                                                ' continuation text is drawn at the start of that
                                                ' line, and the current character follows it.
                                                sngAutoLength = 0.0F
                                                intLno = 0
                                                For intX = 0 To strPrintWork.Length - 1
                                                    sngAutoLength += P_SJis.GetByteCount(strPrintWork.Substring(intX, 1)) * sngLinesPixel
                                                    ' With a 2 mm pitch and a 10 mm width, the fifth
                                                    ' one-byte character brings the length to 10 and
                                                    ' starts a new line.
                                                    If sngAutoLength >= sngAutoWidthMax Then
                                                        If objfnt.GdiVerticalFont Then
                                                            graBmpStr.TranslateTransform(-1.0F * sngLinesMM, 0)
                                                        Else
                                                            graBmpStr.TranslateTransform(0, sngLinesMM)
                                                        End If
                                                        ' The continuation text is drawn at the start of the
                                                        ' new line, before the character that caused the
                                                        ' wrap.
                                                        graBmpStr.DrawString(row("ImgAutoBegin").ToString(), objfnt, objfontBrush, 0, 0, objStringFormat)
                                                        ' The running length restarts at the continuation
                                                        ' bytes plus the current character, so the next wrap
                                                        ' accounts for the indent.
                                                        sngAutoLength = intAutoBeginByte * sngLinesPixel + P_SJis.GetByteCount(strPrintWork.Substring(intX, 1)) * sngLinesPixel
                                                        intLno = intAutoBeginByte
                                                    End If
                                                    If objfnt.GdiVerticalFont Then
                                                        ' Positions are divided by the ratio because the
                                                        ' scale transform multiplies them back.
                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, 0, intLno * sngLinesPixel / sngFontRate, objStringFormat)
                                                    Else
                                                        graBmpStr.DrawString(strPrintWork.Substring(intX, 1), objfnt, objfontBrush, intLno * sngLinesPixel / sngFontRate, 0, objStringFormat)
                                                    End If
                                                    ' intLno counts bytes drawn on the current line,
                                                    ' including the continuation indent.
                                                    intLno = intLno + P_SJis.GetByteCount(strPrintWork.Substring(intX, 1))
                                                Next
                                            End If
                                            ' The strip is stretched into the frame once all its
                                            ' lines are drawn.
                                            objGra.DrawImage(S_BMP, objRectfZero)
                                            graGra.DrawImage(S_BMP, objRectfZero)
                                    End Select
                                End If
                        End Select
                End Select
                ' Each row ends with a reset, so the next row's placement starts from the page
                ' origin.
                objGra.ResetTransform()
                graGra.ResetTransform()
            Next
            ' CS_TESTPAGE counts the faces still to print across pages and drops by one per face.
            ' For 30 faces on a 12-face sheet, the counter leaves pages at 18, 6 and 0.
            CS_TESTPAGE -= 1
            ' Once no faces remain, the face loop stops early, even part-way through a sheet, and
            ' the margins are not advanced.
            If CS_TESTPAGE < 1 Then
                Exit For
            End If
            ' An S_ImpC of 0 fills faces row by row. The left margin steps by S_SpsH until a row
            ' of S_ImpH faces is done, then returns to the start while the top steps by S_SpsV.
            ' With an S_ImpH of 3, faces 1 and 2 step right and face 3 wraps.
            If S_ImpC = 0 Then   'タックラベルの場合
                If intRecCount Mod S_ImpH <> 0 Then     '横連続印刷の場合
                    sngPaperMarginLeft = sngPaperMarginLeft + S_SpsH    '1面分横へ移動
                Else
                    ' The reset start matches the first face: the configured margin, less the hard
                    ' margin in a test print run.
                    sngPaperMarginLeft = S_PAPERMARGIN_LEFT - If(PD_TESTPRINT_RUN, sngPrintHardMarginLeft, 0.0F)
                    sngPaperMarginTop = sngPaperMarginTop + S_SpsV  '縦連続印刷の場合（タックラベル）
                End If
            Else
                ' Any other S_ImpC fills column by column. The top steps by S_SpsV until S_ImpV
                ' faces are done, then returns to the top while the left margin steps by S_SpsH.
                If intRecCount Mod S_ImpV <> 0 Then     '縦連続印刷の場合（タックシール）
                    sngPaperMarginTop = sngPaperMarginTop + S_SpsV  '1面分下へ移動
                Else
                    ' The top is reset to the same value the first face used, including the
                    ' test-run hard-margin reduction.
                    sngPaperMarginTop = S_PAPERMARGIN_TOP - If(PD_TESTPRINT_RUN, sngPrintHardMarginTop, 0.0F)
                    sngPaperMarginLeft = sngPaperMarginLeft + S_SpsH    '横連続印刷の場合（タックラベル）
                End If
            End If
        Next

        ' Only the strip Graphics is released here. S_BMP is kept and replaced at the next text
        ' row.
        If graBmpStr IsNot Nothing Then graBmpStr.Dispose()
        ' While faces remain, the page is marked as continuing and the bitmap is discarded. Only
        ' the last page's bitmap is copied into PD_BMPDOT, so the dot check sees the final sheet.
        If CS_TESTPAGE > 0 Then
            e.HasMorePages = True
            graGra.Dispose()
            doctBMP.Dispose()
        Else
            ' A clone is stored because the original bitmap is disposed immediately afterwards.
            PD_BMPDOT = CType(doctBMP.Clone, Bitmap)    'ドットチェック関連
            graGra.Dispose()
            graGra = Nothing
            doctBMP.Dispose()
            doctBMP = Nothing
            ' Setting HasMorePages to False ends the print job after this page.
            e.HasMorePages = False
        End If
    End Sub

End Class
