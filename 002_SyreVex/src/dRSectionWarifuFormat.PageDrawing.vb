' Renders the form's layout page. Each live row of S_DATATABLE_FORMAT is painted, in lock, Z-order
' and tag order, onto one page bitmap through a Graphics G that works in millimetres, and the
' finished page is resized by S_RATE and handed to S_MAINPICTUREBOX. Rectangles are filled
' directly on G, while images, graphics and barcodes are passed with G to S_PICTURE_IMAGE,
' S_PICTURE_GRAPHIC and S_PICTURE_BARCODE. Text is drawn in pixels onto a clone of the page region
' under the row's control bounds, and that clone is pasted back onto G at the row's millimetre
' position. Each drawn row then gets a frame showing its type, lock and selection. The
' StringFormat and G's transform are shared by all rows, so every row resets them before the next.
Partial Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws every row of S_DATATABLE_FORMAT whose CtlDelete is False onto one page bitmap, then
    ''' shows it in S_MAINPICTUREBOX scaled by S_RATE. It writes defaults back into the rows:
    ''' BARTYPE DBNull becomes 0, SCALING below 1 becomes 100, and PICH DBNull becomes 0 in the
    ''' text path.
    ''' </summary>
    Private Sub S_PICTURE_STRING()

        ' --------------------------------------------------------
        '  Picture Make 文字列の描写
        ' --------------------------------------------------------

        Dim wPaperMarginLeft As Single
        Dim wPaperMarginTop As Single
        Dim wPaperSizeWidth As Single
        Dim wPaperSizeHeight As Single

        ' The margins are the millimetre offset that is added to each row's LEFT and TOP before
        ' anything is drawn at the object's position.
        wPaperMarginLeft = S_PAPERMARGIN_LEFT
        wPaperMarginTop = S_PAPERMARGIN_TOP
        wPaperSizeWidth = S_PAPERSIZE_WIDTH
        wPaperSizeHeight = S_PAPERSIZE_HEIGHT

        Dim KariP As System.Drawing.Bitmap = Nothing
        Dim G As S_PAGEGRAPHICS

        Dim BmpPageAll As Bitmap
        ' The page bitmap is the size of the picture box in pixels, so each row's control Bounds
        ' can be used as a pixel rectangle within it. It starts blank and collects every object in
        ' drawing order.
        BmpPageAll = New System.Drawing.Bitmap(S_MAINPICTUREBOX.Width, S_MAINPICTUREBOX.Height)
        G = Graphics.FromImage(BmpPageAll)

        Dim bmp2 As Bitmap
        Dim gr As Graphics

        Dim Pwidth As Integer
        ' Pwidth and PHeight set the size of the image that is finally shown, because the page is
        ' resampled to the box size times S_RATE at the end. For example, a 600x800 box with
        ' S_RATE 1.5 gives a 900x1200 image, and CInt rounds any fraction.
        Pwidth = CInt(S_MAINPICTUREBOX.Width * S_RATE)
        Dim PHeight As Integer
        PHeight = CInt(S_MAINPICTUREBOX.Height * S_RATE)

        Dim magnification As Single = 0

        ' zentai_X and zentai_y are the stretch factors applied to the text bitmap's Graphics.
        ' Every text row overwrites them from magnification, so 1 is only their starting value.
        Dim zentai_X As Single = 1
        Dim zentai_y As Single = 1

        Dim ObjWidth As Single = 0

        Dim PosZentaiX As Integer = 0

        Dim SsG As System.Drawing.StringFormat
        SsG = New System.Drawing.StringFormat

        Dim myBrush As Brush

        Dim i As Integer = 0
        Dim j As Integer
        Dim H As Integer

        Dim ObjLines As Single

        Dim Suii_PrintFontID As Single

        Dim Suii_PrintFontLine As Single

        Dim KariMoji As String = Nothing

        Dim Lw_P As Integer = 0

        ' StrPack holds two flag characters. The first comes from the first character of
        ' StringBegin and the second from the first character of StringEnd. Where a layout checks
        ' a flag, "1" keeps that affix directly against the value, and any other character lets
        ' padding spaces sit between them. Each text row resets it to "00".
        Dim StrPack As String = "00"
        Dim StrFirst As String = ""
        Dim StrLasts As String = ""

        Dim StrFirstWidth As Integer = 0
        Dim SSDigs As Integer = 0

        Dim myRectBrush As SolidBrush

        Dim rSingle As New System.Drawing.RectangleF
        Dim lSingle As New System.Drawing.SizeF

        Dim Lw_PCj As Integer = 0

        Dim Ddx_Zent As Single = 0

        Dim Kyori As Single = 0

        Dim pitchedLength As Single = 0

        Dim Hdc_PageSize_Zentai As New Rectangle
        Dim Lw_CalcStrDsp As String = Nothing

        Dim ImgType As Integer = 0

        Dim ContX As Single = 0
        Dim ContY As Single = 0

        '' 枠線表示時の色
        Dim CList_Color As Color

        ' Later rows paint over earlier ones. Locked rows are therefore drawn first, then rows
        ' with higher ImgZOrder before lower ones, with CtlTag breaking ties. Where objects
        ' overlap, the lowest ImgZOrder among unlocked rows ends up on top.
        Dim objcol() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False", "ImgLock Desc, ImgZOrder Desc, CtlTag Asc")

        ' Because G works in millimetres, the margins and each row's LEFT, TOP, WIDTH and HEIGHT
        ' are read as millimetres. The per-row text bitmap instead uses pixels taken from the
        ' control bounds, and the two spaces meet only in G.DrawImage.
        G.PageUnit = GraphicsUnit.Millimeter

        Dim w_oWidth As Integer = CInt(490 / PD_PIXELSMM_X) 'MainPictureboxoWidth/---mm
        Dim w_oheight As Integer = CInt(490 / PD_PIXELSMM_Y)  'MainPictureboxoheight/---mm

        Dim w_pixelX As Single = 1 / PD_PIXELSMM_X
        Dim w_pixelY As Single = 1 / PD_PIXELSMM_Y

        ' Each pass clones its own bitmap and Graphics and disposes both at the end. SsG, G and
        ' most locals persist from row to row, which is why many of them are reset inside the
        ' loop.
        For Each row As DataRow In objcol

            ''オブジェクトの座標の取得
            Hdc_PageSize_Zentai = CType(row(PD_IMAGEDATAwCtlObj), System.Windows.Forms.PictureBox).Bounds
            ''ビットマップの一部をクローン
            If Hdc_PageSize_Zentai.Height <= 0 OrElse Hdc_PageSize_Zentai.Width <= 0 Then
                ' A control with zero or negative size is skipped. The exception is a type 7 row
                ' with graphic type 0, which is skipped only when both sides are empty. So a flat
                ' row of that kind, for example bounds of 0x40, still goes on to be drawn.
                If CInt(row(PD_IMAGEDATA_TYPE)) = 7 AndAlso CInt(row(PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                    If Hdc_PageSize_Zentai.Height <= 0 AndAlso Hdc_PageSize_Zentai.Width <= 0 Then
                        Continue For
                    End If
                Else
                    Continue For
                End If
            End If
            ' Math.Max(1, ...) keeps the clone at least one pixel on each side for the flat type 7
            ' rows let through above, so 0x40 is cloned as 1x40. Bitmap.Clone throws if the
            ' rectangle reaches outside BmpPageAll, so control bounds must lie inside the picture
            ' box. The clone also carries whatever earlier rows have already painted in that
            ' region.
            bmp2 = BmpPageAll.Clone(New Rectangle(Hdc_PageSize_Zentai.X, Hdc_PageSize_Zentai.Y, Math.Max(1, Hdc_PageSize_Zentai.Width), Math.Max(1, Hdc_PageSize_Zentai.Height)), BmpPageAll.PixelFormat)
            gr = Graphics.FromImage(bmp2)
            gr.PageUnit = GraphicsUnit.Pixel
            ' SsG is shared by every row and every branch, so its trimming is forced back here.
            SsG.Trimming = StringTrimming.None

            ' ImgType picks the renderer: 6 is a filled rectangle, 11 and 12 are images, and 7 is
            ' a graphic. Every other type goes through the alignment, barcode and text tests
            ' below.
            ImgType = CInt(row(PD_IMAGEDATA_TYPE))
            Select Case ImgType
                Case 6
                    ' 四角
                    myRectBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
                    ' Rectangles are painted straight onto G in millimetres at margin plus LEFT
                    ' and TOP. No transform is set for them, and bmp2 is not used for this row.
                    G.FillRectangle(myRectBrush,
                                    S_PAPERMARGIN_LEFT + CSng(row(PD_IMAGEDATA_LEFT)), S_PAPERMARGIN_TOP + CSng(row(PD_IMAGEDATA_TOP)),
                                              CSng(row(PD_IMAGEDATA_WIDTH)), CSng(row(PD_IMAGEDATA_HEIGHT)))
                ' Types 11 and 12 are always treated as images, whatever their alignment.
                Case 11, 12
                    '' Object image
                    S_PICTURE_IMAGE(G, row)
                ' Type 7 rows go to S_PICTURE_GRAPHIC, including the flat ones that the bounds
                ' check let through.
                Case 7
                    S_PICTURE_GRAPHIC(G, row)
                Case Else
                    ' Alignment codes 4 to 6 mark an image object, but only for types outside 1 to
                    ' 3. A type 1, 2 or 3 row with alignment 4 to 6 falls through to the text
                    ' path, where those codes are laid out like left alignment.
                    If CByte(row(PD_IMAGEDATA_ALIGN)) >= 4 AndAlso CByte(row(PD_IMAGEDATA_ALIGN)) <= 6 AndAlso (ImgType < 1 OrElse ImgType > 3) Then
                        '' Object image
                        S_PICTURE_IMAGE(G, row)
                    Else
                        Dim IsBarcode As Boolean = False
                        ' The barcode test runs only for alignments outside 4 to 6, so an
                        ' alignment 4 to 6 row of type 1 to 3 is always drawn as text. Any
                        ' non-zero BARTYPE sends the row to S_PICTURE_BARCODE.
                        If CByte(row(PD_IMAGEDATA_ALIGN)) < 4 OrElse CByte(row(PD_IMAGEDATA_ALIGN)) > 6 Then
                            '' Object Barcode
                            If DBNull.Value Is row(PD_IMAGEDATA_BARTYPE) Then
                                row(PD_IMAGEDATA_BARTYPE) = 0
                            End If
                            IsBarcode = CByte(row(PD_IMAGEDATA_BARTYPE)) <> 0
                        End If

                        If IsBarcode Then
                            '' バーコード表記
                            S_PICTURE_BARCODE(G, row)
                        Else
                            '' オブジェクトRectangle内の文字列
                            If CInt(row(PD_IMAGEDATA_SCALING)) < 1 Then
                                row(PD_IMAGEDATA_SCALING) = 100L
                            End If
                            ' magnification turns the SCALING percent into a factor, so SCALING 80
                            ' gives 0.8. AUTOSET 1 may shrink it further below, and it is then
                            ' carried into zentai_X or zentai_y.
                            magnification = CInt(row(PD_IMAGEDATA_SCALING)) * 0.01!

                            ' Each text row creates its own brush from the row's font colour and
                            ' disposes it once its layout has drawn.
                            myBrush = New System.Drawing.SolidBrush(CType(row(PD_IMAGEDATAwFontColor), Color))

                            ' These four values are reused across rows, so they are reset here.
                            ' Without the reset, a row with no StringBegin or StringEnd would pick
                            ' up the previous row's affixes and flags.
                            Lw_P = 0
                            StrPack = "00"
                            StrFirst = Nothing
                            StrLasts = Nothing

                            ' StringBegin is split into a flag and an affix: its first character
                            ' goes into StrPack and the rest becomes StrFirst. Lw_P counts the
                            ' whole value's bytes minus one, so "1(" gives StrFirst "(", StrPack
                            ' "10" and Lw_P 1. Comparing with Nothing treats Nothing as an empty
                            ' string, so an empty value is skipped just like DBNull.
                            If Not DBNull.Value Is row(PD_IMAGEDATAwStringBegin) Then
                                If Nothing <> row(PD_IMAGEDATAwStringBegin).ToString Then
                                    Lw_P = CInt(P_SJis.GetByteCount(row(PD_IMAGEDATAwStringBegin).ToString)) - 1
                                    StrFirst = row(PD_IMAGEDATAwStringBegin).ToString.Substring(1)
                                    StrPack = row(PD_IMAGEDATAwStringBegin).ToString.Substring(0, 1) + StrPack.Substring(1, 1)
                                End If
                            End If
                            ' StringEnd is split the same way into the second StrPack flag and
                            ' StrLasts, and its bytes are added to Lw_P. After the example above,
                            ' "0)" gives StrLasts ")", StrPack "10" and Lw_P 2.
                            If Not DBNull.Value Is row(PD_IMAGEDATAwStringEnd) Then
                                If Nothing <> row(PD_IMAGEDATAwStringEnd).ToString Then
                                    Lw_P += CInt(P_SJis.GetByteCount(row(PD_IMAGEDATAwStringEnd).ToString)) - 1
                                    StrLasts = row(PD_IMAGEDATAwStringEnd).ToString.Substring(1)
                                    StrPack = StrPack.Substring(0, 1) + row(PD_IMAGEDATAwStringEnd).ToString.Substring(0, 1)
                                End If
                            End If

                            ' SSDigs is the field width in byte cells, including both affixes. A
                            ' Digit of 8 with one-byte affixes on both sides gives 10. It sizes
                            ' the zero string that is measured for type 0 rows.
                            SSDigs = CInt(row(PD_IMAGEDATAwDigit)) + Lw_P

                            'パスワードの入力表示
                            G.PageUnit = GraphicsUnit.Millimeter

                            ' ObjWidth is recomputed only when AUTOSET is non-zero, and only
                            ' AUTOSET 1 reads it below. With no pitch it is a measured width: type
                            ' 0 rows measure SSDigs zeros, and other types measure the text
                            ' itself. With a pitch it is the pitch times Digit for type 0, or
                            ' times the text's byte count otherwise, so pitch 2.5 and a 6-byte
                            ' text give 15.
                            If CByte(row(PD_IMAGEDATA_AUTOSET)) <> 0 Then
                                If DBNull.Value Is row(PD_IMAGEDATA_PICH) Then
                                    row(PD_IMAGEDATA_PICH) = 0
                                End If
                                Select Case ImgType
                                    Case 0
                                        If CSng(row(PD_IMAGEDATA_PICH)) = 0 Then
                                            ObjWidth = G.MeasureString(StrDup(SSDigs, "0"c), CType(row(PD_IMAGEDATAwFont), Font), 5000, SsG).Width
                                        Else
                                            ObjWidth = CSng(row(PD_IMAGEDATA_PICH)) * CInt(row(PD_IMAGEDATAwDigit))
                                        End If
                                    Case Else
                                        If CSng(row(PD_IMAGEDATA_PICH)) = 0 Then
                                            ObjWidth = G.MeasureString(row(PD_IMAGEDATA_TEXT).ToString, CType(row(PD_IMAGEDATAwFont), Font), 5000, SsG).Width
                                        Else
                                            ObjWidth = CSng(row(PD_IMAGEDATA_PICH)) * P_SJis.GetByteCount(row(PD_IMAGEDATA_TEXT).ToString)
                                        End If
                                End Select
                            End If

                            'ObjectTextサイズ
                            lSingle = New System.Drawing.SizeF(CSng(row(PD_IMAGEDATA_WIDTH)), CSng(row(PD_IMAGEDATA_HEIGHT)))

                            ' 1文字の横幅
                            If SSDigs = 0 Then Suii_PrintFontID = lSingle.Width Else Suii_PrintFontID = CInt(lSingle.Width / SSDigs)
                            '' 文字の高さ
                            Suii_PrintFontLine = CType(row(PD_IMAGEDATAwFont), Font).Height

                            ' Alignments 4 to 6 skip the automatic adjustments entirely. For the
                            ' other alignments, AUTOSET 1 can only shrink the text: when ObjWidth
                            ' times magnification exceeds AUTOWIDTH, magnification becomes
                            ' AUTOWIDTH / ObjWidth. For example, ObjWidth 40, magnification 1 and
                            ' AUTOWIDTH 30 give 0.75, while a width that already fits leaves the
                            ' scaling unchanged.
                            Select Case CByte(row(PD_IMAGEDATA_ALIGN))
                                Case 4, 5, 6
                                Case Else
                                    Select Case CByte(row(PD_IMAGEDATA_AUTOSET))
                                        Case 1
                                            If ObjWidth * magnification > CSng(row(PD_IMAGEDATA_AUTOWIDTH)) Then
                                                magnification = CSng(row(PD_IMAGEDATA_AUTOWIDTH)) / ObjWidth
                                            End If
                                        ' AUTOSET 2 sets the line advance used when wrapping:
                                        ' AUTOLINES when it is non-zero, otherwise the font's
                                        ' Height.
                                        Case 2
                                            '' Object Auto Lines
                                            If CSng(row(PD_IMAGEDATA_AUTOLINES)) = 0 Then
                                                ObjLines = Suii_PrintFontLine
                                            Else
                                                ObjLines = CSng(row(PD_IMAGEDATA_AUTOLINES))
                                            End If
                                    End Select
                            End Select

                            ' The stretch is applied along the writing direction: y for a
                            ' GdiVerticalFont, whose text runs downward, and x for any other font.
                            ' KAKUDO does not change this choice, because the scale is later
                            ' applied in the rotated text coordinates.
                            If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                    Case 90, 270
                                        zentai_X = 1
                                        zentai_y = magnification
                                    Case Else
                                        zentai_X = 1
                                        zentai_y = magnification
                                End Select
                            Else
                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                    Case 90, 270
                                        zentai_X = magnification
                                        zentai_y = 1
                                    Case Else
                                        zentai_X = magnification
                                        zentai_y = 1
                                End Select
                            End If

                            ' ContX and ContY are the row's top-left corner on the page in
                            ' millimetres. G is translated there below, so bmp2 drawn at 0,0 lands
                            ' on the object.
                            ContX = wPaperMarginLeft + CSng(row(PD_IMAGEDATA_LEFT))
                            ContY = wPaperMarginTop + CSng(row(PD_IMAGEDATA_TOP))
                            ' Anti-aliasing is set on gr, where the glyphs are actually rendered,
                            ' and on G as well.
                            G.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                            gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

                            ' gr is moved to the corner where the text must start after rotation:
                            ' top-right for 90, bottom-right for 180 and bottom-left for 270, in
                            ' bitmap pixels. Once the following rotation is applied, the text's x
                            ' axis points down, left or up respectively, which keeps the rotated
                            ' text inside bmp2.
                            Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                Case 90
                                    G.TranslateTransform(ContX, ContY)
                                    gr.TranslateTransform(Hdc_PageSize_Zentai.Width, 0)
                                Case 180
                                    G.TranslateTransform(ContX, ContY)
                                    gr.TranslateTransform(Hdc_PageSize_Zentai.Width, Hdc_PageSize_Zentai.Height)
                                Case 270
                                    G.TranslateTransform(ContX, ContY)
                                    gr.TranslateTransform(0, Hdc_PageSize_Zentai.Height)
                                Case Else
                                    G.TranslateTransform(ContX, ContY)
                                    gr.TranslateTransform(0, 0)
                            End Select

                            SsG.Trimming = StringTrimming.None
                            ' Vertical fonts use vertical right-to-left layout and are rotated 90
                            ' degrees less, so a vertical font at KAKUDO 90 gets no extra
                            ' rotation. Because the transforms compose with the later one applied
                            ' to points first, the ScaleTransform that follows stretches along the
                            ' text's own axes before the rotation and translation take effect.
                            If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                SsG.FormatFlags = StringFormatFlags.DirectionRightToLeft Or StringFormatFlags.DirectionVertical Or StringFormatFlags.NoClip
                                gr.RotateTransform(CInt(row(PD_IMAGEDATA_KAKUDO)) - 90)
                            Else
                                SsG.FormatFlags = StringFormatFlags.NoClip
                                gr.RotateTransform(CInt(row(PD_IMAGEDATA_KAKUDO)))
                            End If

                            ' Lw_CalcStrDsp is the value text returned by S_CULCUDSP from TEXT and
                            ' SIKI. The single-line and wrapping layouts below build on it by
                            ' adding affixes and padding.
                            Lw_CalcStrDsp = S_CULCUDSP(row(PD_IMAGEDATA_TEXT).ToString, row(PD_IMAGEDATA_SIKI).ToString)

                            ' AUTOSET 0 and 1 draw a single line. Within them, a zero pitch draws
                            ' proportional text using StringFormat alignment, and a non-zero pitch
                            ' places each character at a fixed step per byte.
                            Select Case CByte(row(PD_IMAGEDATA_AUTOSET))
                                Case 0, 1
                                    If DBNull.Value Is row(PD_IMAGEDATA_PICH) Then
                                        row(PD_IMAGEDATA_PICH) = 0
                                    End If
                                    If CSng(row(PD_IMAGEDATA_PICH)) = 0 Then
                                        Select Case CByte(row(PD_IMAGEDATA_ALIGN))
                                            ' Left alignment, which alignments 4 to 6 also use,
                                            ' always puts StrFirst directly against the value.
                                            ' When the end flag is not "1", spaces pad the value
                                            ' up to Digit bytes before StrLasts. For example,
                                            ' Digit 8, value "123" and affixes "(" and ")" give
                                            ' "(123     )" with five spaces. A value of Digit
                                            ' bytes or more gets no padding.
                                            Case 0, 4, 5, 6    '' 左寄せ
                                                Ddx_Zent = 0
                                                SsG.Alignment = StringAlignment.Near
                                                gr.ScaleTransform(zentai_X, zentai_y)
                                                ' When the affixes add no bytes (Lw_P 0), the value
                                                ' is drawn as it is with no padding, even when it is
                                                ' shorter than Digit.
                                                If Lw_P = 0 Then
                                                    KariMoji = Lw_CalcStrDsp
                                                Else
                                                    KariMoji = StrFirst + Lw_CalcStrDsp
                                                    If StrPack.Substring(1, 1) = "1" Then
                                                        KariMoji += StrLasts
                                                    Else
                                                        If CInt(row(PD_IMAGEDATAwDigit)) > P_SJis.GetByteCount(Lw_CalcStrDsp) Then
                                                            KariMoji += StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp), " "c) + StrLasts
                                                        Else
                                                            KariMoji += StrLasts
                                                        End If
                                                    End If
                                                End If

                                                ' The string is drawn at the scaled origin of bmp2,
                                                ' and the bitmap is then pasted onto G at the
                                                ' translated row corner.
                                                gr.DrawString(KariMoji, CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, 0, SsG)
                                                ' 描写されているビットマップを表示
                                                G.DrawImage(bmp2, 0, 0)
                                            ' Right alignment mirrors the left: StrLasts always
                                            ' follows the value, and unless the begin flag is "1"
                                            ' the padding spaces go between StrFirst and the
                                            ' value, so the value stays flush right.
                                            Case 1    '' 右寄せ
                                                SsG.Alignment = StringAlignment.Far
                                                gr.ScaleTransform(zentai_X, zentai_y)
                                                If Lw_P = 0 Then
                                                    KariMoji = Lw_CalcStrDsp
                                                Else
                                                    KariMoji = Lw_CalcStrDsp + StrLasts
                                                    If StrPack.Substring(0, 1) = "1" Then
                                                        KariMoji = StrFirst + KariMoji
                                                    Else
                                                        If CInt(row(PD_IMAGEDATAwDigit)) > P_SJis.GetByteCount(Lw_CalcStrDsp) Then
                                                            KariMoji = StrFirst + StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp), " "c) + KariMoji
                                                        Else
                                                            KariMoji = StrFirst + KariMoji
                                                        End If
                                                    End If
                                                End If

                                                ' With Far alignment the point marks the string's
                                                ' right end. The x is the box width divided by
                                                ' zentai_X because the scale multiplies it back. For
                                                ' example, a width of 200 px and zentai_X 0.8 give
                                                ' 250, which lands at pixel 200, the right edge.
                                                gr.DrawString(KariMoji, CType(row(PD_IMAGEDATAwFont), Font), myBrush, Hdc_PageSize_Zentai.Width / zentai_X, 0, SsG)
                                                ' 描写されているビットマップを表示
                                                G.DrawImage(bmp2, 0, 0)
                                                ' SsG is shared, so Far is put back to Near and the
                                                ' next measurement or draw starts from the default
                                                ' alignment.
                                                SsG.Alignment = StringAlignment.Near

                                            ' Centering pads only when Digit exceeds the value's
                                            ' byte count by more than one. Half of the surplus
                                            ' goes on each side, and CInt rounds a tie to the even
                                            ' integer. So Digit 9 with 4 bytes gives 2.5, which
                                            ' becomes 2, while Digit 11 gives 3.5, which becomes
                                            ' 4.
                                            Case 2    '' センタリング
                                                SsG.Alignment = StringAlignment.Center
                                                gr.ScaleTransform(zentai_X, zentai_y)

                                                If Lw_P = 0 Then
                                                    KariMoji = Lw_CalcStrDsp
                                                Else
                                                    If CInt(row(PD_IMAGEDATAwDigit)) > P_SJis.GetByteCount(Lw_CalcStrDsp) + 1 Then
                                                        ' StrPack decides where each affix goes. A "1" keeps
                                                        ' the affix against the value, inside the padding,
                                                        ' and a "0" puts it outside the padding at the edge
                                                        ' of the string. For example, "10" gives spaces,
                                                        ' StrFirst, the value, spaces, then StrLasts.
                                                        Select Case StrPack
                                                            Case "11"
                                                                KariMoji = StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) +
                                                        StrFirst + Lw_CalcStrDsp + StrLasts + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c)
                                                            Case "10"
                                                                KariMoji = StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) +
                                                                   StrFirst + Lw_CalcStrDsp + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) + StrLasts
                                                            Case "01"
                                                                KariMoji = StrFirst + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) +
                                                        Lw_CalcStrDsp + StrLasts + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c)
                                                            Case "00"
                                                                KariMoji = StrFirst + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) +
                                                             Lw_CalcStrDsp + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) + StrLasts
                                                        End Select
                                                    Else
                                                        ' Without enough surplus, the affixes simply sit on
                                                        ' either side of the value.
                                                        KariMoji = StrFirst + Lw_CalcStrDsp + StrLasts
                                                    End If
                                                End If

                                                ' With Center alignment this point becomes the
                                                ' middle of the string, placed at half the box width
                                                ' in pixels as rounded by CInt.
                                                gr.DrawString(KariMoji, CType(row(PD_IMAGEDATAwFont), Font), myBrush, CInt(Hdc_PageSize_Zentai.Width * 0.5!), 0, SsG)
                                                ' 描写されているビットマップを表示
                                                G.DrawImage(bmp2, 0, 0)

                                                ' The shared SsG is returned to Near after
                                                ' centering.
                                                SsG.Alignment = StringAlignment.Near

                                            ' Fill spreads the characters over the box. StPic2_W
                                            ' is the natural width of the whole string from
                                            ' PF_GETWIDTHMM_STRING, and the spare length is split
                                            ' into equal gaps between characters. The run length
                                            ' is HEIGHT for 90 and 270, and WIDTH for other
                                            ' angles.
                                            Case 3    ' 詰め込み
                                                Dim StPic2_W As Single
                                                Dim Suii_Kyori As Single

                                                SsG.Alignment = StringAlignment.Near

                                                gr.ScaleTransform(zentai_X, zentai_y)
                                                ' Fill always joins StrFirst, the value and StrLasts
                                                ' without padding, whatever the flags.
                                                KariMoji = StrFirst + S_CULCUDSP(row(PD_IMAGEDATA_TEXT).ToString, row(PD_IMAGEDATA_SIKI).ToString) + StrLasts

                                                StPic2_W = PF_GETWIDTHMM_STRING(CType(row(PD_IMAGEDATAwFont), Font), KariMoji, 0)

                                                Suii_Kyori = 0
                                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                    Case 90, 270
                                                        ' A single character has no gaps to share, and
                                                        ' dividing by Length - 1 would divide by zero, so it
                                                        ' is centred using half of the spare length instead.
                                                        If 1 = KariMoji.Length Then
                                                            Suii_Kyori = (((CSng(row(PD_IMAGEDATA_HEIGHT)) - 2) / magnification) - (StPic2_W * magnification)) / 2 / PD_PIXELSMM_X
                                                            gr.DrawString(KariMoji, CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, Suii_Kyori, SsG)
                                                        Else
                                                            ' The gap is the run less one, divided by
                                                            ' magnification, minus the scaled string width, then
                                                            ' split over Length - 1 gaps and divided by
                                                            ' PD_PIXELSMM_X. StPic2_W then becomes the average
                                                            ' scaled character width in the same units.
                                                            ' Character i is drawn at i times (gap + average),
                                                            ' since Substring(0, i).Length equals i, so four
                                                            ' characters sit at 0, 1, 2 and 3 such steps.
                                                            Suii_Kyori = (((CSng(row(PD_IMAGEDATA_HEIGHT)) - 1) / magnification) - (StPic2_W * magnification)) / (KariMoji.Length - 1) / PD_PIXELSMM_X
                                                            StPic2_W = StPic2_W * magnification / KariMoji.Length / PD_PIXELSMM_X
                                                            ' A vertical font steps each character along y, and
                                                            ' any other font steps along x, using the same
                                                            ' spacing.
                                                            If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                                '縦数字の場合（符号から縦に表示されるので修正）09/18
                                                                For i = 0 To KariMoji.Length - 1
                                                                    gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, (KariMoji.Substring(0, i).Length * Suii_Kyori) + StPic2_W * i, SsG)
                                                                Next
                                                            Else
                                                                '横数字の場合（符号から横に表示するので修正）09/18
                                                                For i = 0 To KariMoji.Length - 1
                                                                    gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, (KariMoji.Substring(0, i).Length * Suii_Kyori) + StPic2_W * i, 0, SsG)
                                                                Next
                                                            End If
                                                        End If
                                                    ' Other angles use WIDTH as the run. They follow the
                                                    ' same single-character and multi-character rules as
                                                    ' the 90 and 270 branch, and the one-pass loop draws
                                                    ' a lone character at the centring offset.
                                                    Case Else
                                                        If 1 = KariMoji.Length Then
                                                            Suii_Kyori = (((CSng(row(PD_IMAGEDATA_WIDTH)) - 2) / magnification) - (StPic2_W * magnification)) / 2 / PD_PIXELSMM_X
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, Suii_Kyori, 0, SsG)
                                                            Next
                                                        Else
                                                            Suii_Kyori = (((CSng(row(PD_IMAGEDATA_WIDTH)) - 1) / magnification) - (StPic2_W * magnification)) / (KariMoji.Length - 1) / PD_PIXELSMM_X
                                                            StPic2_W = StPic2_W * magnification / KariMoji.Length / PD_PIXELSMM_X

                                                            If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                                '縦数字の場合（符号から縦に表示されるので修正）09/18
                                                                For i = 0 To KariMoji.Length - 1
                                                                    gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, (KariMoji.Substring(0, i).Length * Suii_Kyori) + StPic2_W * i, SsG)
                                                                Next
                                                            Else
                                                                '横数字の場合（符号から横に表示するので修正）09/18
                                                                For i = 0 To KariMoji.Length - 1
                                                                    gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, (KariMoji.Substring(0, i).Length * Suii_Kyori) + StPic2_W * i, 0, SsG)
                                                                Next
                                                            End If
                                                        End If
                                                End Select
                                                ' 描写されているビットマップを表示
                                                G.DrawImage(bmp2, 0, 0)

                                        End Select

                                        KariP = Nothing
                                        gr.Clear(Color.White)
                                    Else

                                        ' With a pitch, each character is drawn on its own.
                                        ' Ddx_Zent is the pitch divided by magnification and by
                                        ' PD_PIXELSMM_X. gr's scale multiplies the magnification
                                        ' back, so on the page each byte advances pitch /
                                        ' PD_PIXELSMM_X pixels whatever the SCALING.
                                        Select Case CByte(row(PD_IMAGEDATA_ALIGN))
                                            Case 0    '' 左寄せ
                                                SsG.Alignment = StringAlignment.Near

                                                gr.ScaleTransform(zentai_X, zentai_y)
                                                Ddx_Zent = CSng(row(PD_IMAGEDATA_PICH)) / magnification / PD_PIXELSMM_X

                                                ' The affixes and padding are built exactly as in
                                                ' the proportional left layout.
                                                If Lw_P = 0 Then
                                                    KariMoji = Lw_CalcStrDsp
                                                Else
                                                    KariMoji = StrFirst + Lw_CalcStrDsp
                                                    If StrPack.Substring(1, 1) = "1" Then
                                                        KariMoji += StrLasts
                                                    Else
                                                        If CInt(row(PD_IMAGEDATAwDigit)) > P_SJis.GetByteCount(Lw_CalcStrDsp) Then
                                                            KariMoji += StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp), " "c) + StrLasts
                                                        Else
                                                            KariMoji += StrLasts
                                                        End If
                                                    End If
                                                End If

                                                ' Each character starts at Ddx_Zent times the byte
                                                ' count of all characters before it, so a character
                                                ' counted as two bytes takes two pitch steps. For
                                                ' example, with "A", a two-byte character and then
                                                ' "B", B starts three steps in.
                                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                    Case 90, 270
                                                        If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), SsG)
                                                            Next
                                                        Else
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), 0, SsG)
                                                            Next
                                                        End If
                                                    Case Else
                                                        If KariMoji.Contains("ＴＥＬ") Then
                                                            Console.WriteLine(KariMoji)
                                                        End If
                                                        If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                            '縦数字の場合（符号から縦に表示されるので修正）09/18
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), SsG)
                                                            Next
                                                        Else
                                                            '横数字の場合（符号から横に表示するので修正）09/18
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), 0, SsG)
                                                            Next
                                                        End If
                                                End Select

                                                ' 描写されているビットマップを表示
                                                G.DrawImage(bmp2, 0, 0)

                                            ' Pitched right alignment lays the characters out from
                                            ' the left like the left case, then shifts the
                                            ' finished bitmap toward the far end of the box when
                                            ' it is pasted.
                                            Case 1    '' 右寄せ
                                                SsG.Alignment = StringAlignment.Near
                                                gr.ScaleTransform(zentai_X, zentai_y)

                                                Ddx_Zent = CSng(row(PD_IMAGEDATA_PICH)) / magnification / PD_PIXELSMM_X

                                                ' The affixes and padding are built exactly as in
                                                ' the proportional right layout.
                                                If Lw_P = 0 Then
                                                    KariMoji = Lw_CalcStrDsp
                                                Else
                                                    KariMoji = Lw_CalcStrDsp + StrLasts
                                                    If StrPack.Substring(0, 1) = "1" Then
                                                        KariMoji = StrFirst + KariMoji
                                                    Else
                                                        If CInt(row(PD_IMAGEDATAwDigit)) > P_SJis.GetByteCount(Lw_CalcStrDsp) Then
                                                            KariMoji = StrFirst + StrDup(CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp), " "c) + KariMoji
                                                        Else
                                                            KariMoji = StrFirst + KariMoji
                                                        End If
                                                    End If
                                                End If

                                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                    Case 90, 270
                                                        If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), SsG)
                                                            Next
                                                        Else
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), 0, SsG)
                                                            Next
                                                        End If
                                                    Case Else
                                                        If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), SsG)
                                                            Next
                                                        Else
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), 0, SsG)
                                                            Next
                                                        End If

                                                End Select

                                                ' 描写されているビットマップを表示
                                                pitchedLength = CInt(CSng(row(PD_IMAGEDATA_PICH)) * P_SJis.GetByteCount(KariMoji) / PD_PIXELSMM_X)
                                                ' pitchedLength is the pitched length of the whole
                                                ' string, pitch times byte count, divided by
                                                ' PD_PIXELSMM_X. When it is longer than the box, the
                                                ' bitmap is drawn unshifted.
                                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                    ' At 90 the text runs down, so the shift is along
                                                    ' positive y. At 270 it runs up and at 180 it runs
                                                    ' left, so their shifts are negated. Other angles
                                                    ' shift along positive x. Each shift is the box
                                                    ' length that pitchedLength leaves unused,
                                                    ' multiplied by PD_PIXELSMM_X.
                                                    Case 90
                                                        If pitchedLength > Hdc_PageSize_Zentai.Height Then
                                                            Hdc_PageSize_Zentai.X = CInt(pitchedLength - Hdc_PageSize_Zentai.Height)
                                                            G.DrawImage(bmp2, 0, 0)
                                                        Else
                                                            G.DrawImage(bmp2, 0, (Hdc_PageSize_Zentai.Height - pitchedLength) * PD_PIXELSMM_X)
                                                        End If
                                                    Case 270
                                                        If pitchedLength > Hdc_PageSize_Zentai.Height Then
                                                            Hdc_PageSize_Zentai.X = CInt(pitchedLength - Hdc_PageSize_Zentai.Height)
                                                            G.DrawImage(bmp2, 0, 0)
                                                        Else
                                                            G.DrawImage(bmp2, 0, ((Hdc_PageSize_Zentai.Height - pitchedLength) * PD_PIXELSMM_X) * -1)
                                                        End If
                                                    Case 180
                                                        If pitchedLength > Hdc_PageSize_Zentai.Width Then
                                                            Hdc_PageSize_Zentai.X = CInt(pitchedLength - Hdc_PageSize_Zentai.Width)
                                                            G.DrawImage(bmp2, 0, 0)
                                                        Else
                                                            G.DrawImage(bmp2, ((Hdc_PageSize_Zentai.Width - pitchedLength) * PD_PIXELSMM_X) * -1, 0)
                                                        End If
                                                    Case Else
                                                        If pitchedLength > Hdc_PageSize_Zentai.Width Then
                                                            Hdc_PageSize_Zentai.X = CInt(pitchedLength - Hdc_PageSize_Zentai.Width)
                                                            G.DrawImage(bmp2, 0, 0)
                                                        Else
                                                            G.DrawImage(bmp2, ((Hdc_PageSize_Zentai.Width - pitchedLength) * PD_PIXELSMM_X), 0)
                                                        End If
                                                End Select

                                            ' Pitched centering builds the string as the
                                            ' proportional center layout does and places
                                            ' characters as the pitched left layout does. The
                                            ' bitmap is then moved by half of the unused length
                                            ' instead of all of it.
                                            Case 2    '' センタリング
                                                SsG.Alignment = StringAlignment.Near
                                                gr.ScaleTransform(zentai_X, zentai_y)

                                                Ddx_Zent = CSng(row(PD_IMAGEDATA_PICH)) / magnification / PD_PIXELSMM_X

                                                If Lw_P = 0 Then
                                                    KariMoji = Lw_CalcStrDsp
                                                Else
                                                    If CInt(row(PD_IMAGEDATAwDigit)) > P_SJis.GetByteCount(Lw_CalcStrDsp) + 1 Then
                                                        Select Case StrPack
                                                            Case "11"
                                                                KariMoji = StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) +
                                                        StrFirst + Lw_CalcStrDsp + StrLasts + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c)
                                                            Case "10"
                                                                KariMoji = StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) +
                                                                   StrFirst + Lw_CalcStrDsp + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) + StrLasts
                                                            Case "01"
                                                                KariMoji = StrFirst + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) +
                                                        Lw_CalcStrDsp + StrLasts + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c)
                                                            Case "00"
                                                                KariMoji = StrFirst + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) +
                                                             Lw_CalcStrDsp + StrDup(CInt((CInt(row(PD_IMAGEDATAwDigit)) - P_SJis.GetByteCount(Lw_CalcStrDsp)) * 0.5), " "c) + StrLasts
                                                        End Select
                                                    Else
                                                        KariMoji = StrFirst + Lw_CalcStrDsp + StrLasts
                                                    End If
                                                End If

                                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                    Case 90, 270
                                                        If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), SsG)
                                                            Next
                                                        Else
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), 0, SsG)
                                                            Next
                                                        End If
                                                    Case Else
                                                        If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), SsG)
                                                            Next
                                                        Else
                                                            For i = 0 To KariMoji.Length - 1
                                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, Ddx_Zent * P_SJis.GetByteCount(KariMoji.Substring(0, i)), 0, SsG)
                                                            Next
                                                        End If
                                                End Select

                                                ' The same direction rules as pitched right
                                                ' alignment apply, halved. For example, a box 100
                                                ' long with pitchedLength 60 is shifted by 20 times
                                                ' PD_PIXELSMM_X.
                                                pitchedLength = CInt(CSng(row(PD_IMAGEDATA_PICH)) * P_SJis.GetByteCount(KariMoji) / PD_PIXELSMM_X)
                                                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                                    Case 90
                                                        If pitchedLength > Hdc_PageSize_Zentai.Height Then
                                                            Hdc_PageSize_Zentai.X = CInt((pitchedLength - Hdc_PageSize_Zentai.Height) * 0.5)
                                                            G.DrawImage(bmp2, 0, 0)
                                                        Else
                                                            G.DrawImage(bmp2, 0, ((Hdc_PageSize_Zentai.Height - pitchedLength) * PD_PIXELSMM_X) * 0.5!)
                                                        End If
                                                    Case 270
                                                        If pitchedLength > Hdc_PageSize_Zentai.Height Then
                                                            Hdc_PageSize_Zentai.X = CInt((pitchedLength - Hdc_PageSize_Zentai.Height) * 0.5)
                                                            G.DrawImage(bmp2, 0, 0)
                                                        Else
                                                            G.DrawImage(bmp2, 0, (((Hdc_PageSize_Zentai.Height - pitchedLength) * PD_PIXELSMM_X) * 0.5!) * -1)
                                                        End If
                                                    Case 180
                                                        If pitchedLength > Hdc_PageSize_Zentai.Width Then
                                                            Hdc_PageSize_Zentai.X = CInt((pitchedLength - Hdc_PageSize_Zentai.Width) * 0.5)
                                                            G.DrawImage(bmp2, 0, 0)
                                                        Else
                                                            G.DrawImage(bmp2, (((Hdc_PageSize_Zentai.Width - pitchedLength) * PD_PIXELSMM_X) * 0.5!) * -1, 0)
                                                        End If
                                                    Case Else
                                                        If pitchedLength > Hdc_PageSize_Zentai.Width Then
                                                            Hdc_PageSize_Zentai.X = CInt((pitchedLength - Hdc_PageSize_Zentai.Width) * 0.5)
                                                            G.DrawImage(bmp2, 0, 0)
                                                        Else
                                                            G.DrawImage(bmp2, ((Hdc_PageSize_Zentai.Width - pitchedLength) * PD_PIXELSMM_X) * 0.5!, 0)
                                                        End If
                                                End Select

                                            ' This fill layout works from WIDTH alone, whatever
                                            ' KAKUDO is. The gap is WIDTH minus the measured
                                            ' string width, split over Length - 1 gaps.
                                            Case 3    ' 詰め込み
                                                Dim StPic2_W As Single
                                                Dim Suii_Kyori As Single

                                                SsG.Alignment = StringAlignment.Near
                                                gr.ScaleTransform(zentai_X, zentai_y)

                                                KariMoji = StrFirst + S_CULCUDSP(row(PD_IMAGEDATA_TEXT).ToString, row(PD_IMAGEDATA_SIKI).ToString) + StrLasts

                                                StPic2_W = PF_GETWIDTHMM_STRING(CType(row(PD_IMAGEDATAwFont), Font), KariMoji, 0)
                                                Suii_Kyori = 0
                                                ' A single character is centred using half of the
                                                ' spare width, which avoids dividing by Length - 1.
                                                ' An empty string takes the other branch, where the
                                                ' loops run zero times and nothing is drawn.
                                                If 1 = KariMoji.Length Then
                                                    Suii_Kyori = (CSng(row(PD_IMAGEDATA_WIDTH)) - StPic2_W) / 2

                                                    For i = 0 To KariMoji.Length - 1
                                                        gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, Suii_Kyori, 0, SsG)
                                                    Next
                                                Else
                                                    ' For example, WIDTH 50 and a 4-character string
                                                    ' measuring 20 give gaps of 10 and an average width
                                                    ' of 5. The characters then start at 0, 15, 30 and
                                                    ' 45.
                                                    Suii_Kyori = (CSng(row(PD_IMAGEDATA_WIDTH)) - StPic2_W) / (KariMoji.Length - 1)
                                                    StPic2_W = StPic2_W / KariMoji.Length
                                                    If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                        '縦数字の場合（符号から縦に表示されるので修正）09/18
                                                        For i = 0 To KariMoji.Length - 1
                                                            gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0,
                                                                         (KariMoji.Substring(0, i).Length * Suii_Kyori) + StPic2_W * i, SsG)
                                                        Next
                                                    Else
                                                        '横数字の場合（符号から横に表示するので修正）09/18
                                                        For i = 0 To KariMoji.Length - 1
                                                            gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush,
                                                                         (KariMoji.Substring(0, i).Length * Suii_Kyori) + StPic2_W * i, 0, SsG)
                                                        Next
                                                    End If
                                                End If
                                                ' 描写されているビットマップを表示
                                                G.DrawImage(bmp2, 0, 0)

                                        End Select
                                        KariP = Nothing
                                        gr.Clear(Color.White)
                                    End If

                                ' AUTOSET 2 wraps the text into lines. It always joins StrFirst,
                                ' the value and StrLasts, with no padding and no flag checks.
                                Case 2

                                    'strFirst/strLast
                                    KariMoji = StrFirst + Lw_CalcStrDsp + StrLasts

                                    ' Without a pitch, lines are fitted by measurement. Kyori is
                                    ' AUTOWIDTH converted by magnification and PD_PIXELSMM_X into
                                    ' the scaled pixel space that gr draws in. Characters are
                                    ' added to the current line while its measured width stays
                                    ' within Kyori, and the first character that would overflow
                                    ' causes the line so far to be drawn.
                                    If CSng(row(PD_IMAGEDATA_PICH)) = 0 Then
                                        SsG.Alignment = StringAlignment.Near
                                        gr.ScaleTransform(zentai_X, zentai_y)
                                        Dim Suii_H3 As String = Nothing

                                        Kyori = CSng(row(PD_IMAGEDATA_AUTOWIDTH)) / magnification / PD_PIXELSMM_X

                                        Dim Suii_Hha As Single = 0

                                        For i = 0 To KariMoji.Length - 1
                                            Suii_Hha = gr.MeasureString(Suii_H3 & KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), 5000, SsG).Width
                                            Suii_Hha = gr.MeasureString(Suii_H3 & KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), 5000, SsG).Width
                                            If Suii_Hha > Kyori Then
                                                ' Each wrap draws the finished line at the current
                                                ' origin and then moves gr by ObjLines, along x for
                                                ' a vertical font and along y otherwise. The moves
                                                ' build up in gr's transform, so the n-th line sits
                                                ' n times ObjLines from the first. The next line
                                                ' starts with the row's ImgAutoBegin text.
                                                gr.DrawString(Suii_H3, CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, 0, SsG)
                                                If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                    gr.TranslateTransform(ObjLines, 0)
                                                Else
                                                    gr.TranslateTransform(0, ObjLines)
                                                End If
                                                Suii_H3 = row("ImgAutoBegin").ToString
                                            End If
                                            Suii_H3 &= KariMoji.Substring(i, 1)

                                        Next
                                        ' ちょうど良い最後の行
                                        gr.DrawString(Suii_H3, CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, 0, SsG)

                                    Else
                                        ' With a pitch, the limit is AUTOWIDTH itself, and a
                                        ' line's length is its byte count times the pitch. For
                                        ' example, pitch 2 and AUTOWIDTH 10 fit five one-byte
                                        ' characters, since a sixth would make 12, so the sixth
                                        ' starts a new line.
                                        H = 0

                                        Kyori = CSng(row(PD_IMAGEDATA_AUTOWIDTH))

                                        Ddx_Zent = CSng(row(PD_IMAGEDATA_PICH)) / magnification / PD_PIXELSMM_X

                                        SsG.Alignment = StringAlignment.Near
                                        gr.ScaleTransform(zentai_X, zentai_y)

                                        Dim Lw_St As Integer = 0
                                        Dim Suii_H3 As String = Nothing
                                        Dim Suii_Hha As Single = 0
                                        Dim Suii_RBian As Single = 0

                                        ' Lw_St counts the characters already on the current line.
                                        ' Each character is drawn at Ddx_Zent times the byte count
                                        ' of those characters, and the count restarts at zero
                                        ' after every wrap.
                                        For i = 0 To KariMoji.Length - 1
                                            Suii_Hha = P_SJis.GetByteCount(Suii_H3 & KariMoji.Substring(i, 1)) * CSng(row(PD_IMAGEDATA_PICH))
                                            If Suii_Hha > Kyori Then
                                                Lw_St = 0
                                                Suii_Hha = 0
                                                If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                    gr.TranslateTransform(ObjLines, 0)
                                                Else
                                                    gr.TranslateTransform(0, ObjLines)
                                                End If
                                                Suii_H3 = row("ImgAutoBegin").ToString
                                            End If
                                            Suii_H3 &= KariMoji.Substring(i, 1)

                                            If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then
                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, 0, P_SJis.GetByteCount(KariMoji.Substring(i - Lw_St, Lw_St)) * Ddx_Zent, SsG)
                                            Else
                                                gr.DrawString(KariMoji.Substring(i, 1), CType(row(PD_IMAGEDATAwFont), Font), myBrush, P_SJis.GetByteCount(KariMoji.Substring(i - Lw_St, Lw_St)) * Ddx_Zent, 0, SsG)
                                            End If
                                            Lw_St += 1

                                        Next
                                    End If
                                    '' 描写されているビットマップを表示
                                    G.DrawImage(bmp2, 0, 0)
                                    KariP = Nothing
                                    gr.Clear(Color.White)
                            End Select
                            ' The brush is disposed after whichever layout drew the row.
                            myBrush.Dispose()

                        End If

                        G.ScaleTransform(1, 1)
                        G.RotateTransform(0)
                        ' ResetTransform removes the translation to the row corner, so the next
                        ' row's translation starts from the page origin instead of adding to this
                        ' one.
                        G.ResetTransform()
                    End If
            End Select

            ' ❸最後にデータを使用せず、四角のための線を描く
            Select Case ImgType
                ' The frame colour identifies the object type. Type 7 gets Color.Transparent, so
                ' graphic objects show no visible frame, and types not listed here are framed in
                ' black.
                Case 0
                    CList_Color = PD_PRINTIMAGE_COLOR_LABEL
                Case 1
                    CList_Color = PD_PRINTIMAGE_COLOR_KIHON
                Case 2
                    CList_Color = PD_PRINTIMAGE_COLOR_LINES
                Case 3
                    CList_Color = PD_PRINTIMAGE_COLOR_DA
                Case 4
                    CList_Color = PD_PRINTIMAGE_COLOR_MEMO
                Case 5, 8
                    CList_Color = PD_PRINTIMAGE_COLOR_CONST
                Case 21 To 29
                    CList_Color = PD_PRINTIMAGE_COLOR_OUTSIDE
                Case 7
                    CList_Color = Color.Transparent
                Case Else
                    CList_Color = Color.Black
            End Select

            ' Pen widths are in G's millimetres: 0.5 normally and 1.5 for a locked row.
            Dim LineBold As Single = 0.5F
            If CBool(row(PD_IMAGEDATA_LOCK)) = True Then LineBold = 1.5F

            Dim myPen As Pen = New Pen(CList_Color, LineBold)
            myPen.DashCap = System.Drawing.Drawing2D.DashCap.Round
            ' A selected row gets a solid frame and the others get a dotted one. DashPattern
            ' entries are multiples of the pen width, so 0.5 and 1.0 give 0.25 mm dashes with 0.5
            ' mm gaps on a 0.5 mm pen, and three times that on a locked row.
            If CBool(row(PD_IMAGEDATAwCtlSelect)) Then
                myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            Else
                myPen.DashPattern = New Single() {0.5F, 1.0F}

                myPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
            End If

            ' The frame is drawn after the content and uses the same millimetre rectangle as a
            ' type 6 fill, so it sits on top of whatever the row painted.
            G.DrawRectangle(myPen, S_PAPERMARGIN_LEFT + CSng(row(PD_IMAGEDATA_LEFT)), S_PAPERMARGIN_TOP + CSng(row(PD_IMAGEDATA_TOP)),
                                       CSng(row(PD_IMAGEDATA_WIDTH)), CSng(row(PD_IMAGEDATA_HEIGHT)))
            myPen.Dispose()

            ' FormatFlags are cleared because SsG is reused. Vertical flags left over from this
            ' row would otherwise change the next row's MeasureString and DrawString results.
            SsG.FormatFlags = CType(0, StringFormatFlags)

            G.ScaleTransform(1, 1)

            G.RotateTransform(0)
            ' The transform is reset again here, so the next row starts with an identity transform
            ' whichever branch this row took.
            G.ResetTransform()

            ' gr and bmp2 belong to this row only and are disposed here. Their content has already
            ' been copied onto the page by G.DrawImage.
            gr.Dispose()
            bmp2.Dispose()
        Next

        Try
            ' New Bitmap(image, width, height) makes a separate resized copy, which lets
            ' BmpPageAll be disposed right afterwards. A failure here is reported in a message box
            ' with the form name rather than being thrown.
            S_MAINPICTUREBOX.Image = New Bitmap(BmpPageAll, Pwidth, PHeight)
        Catch ex As Exception
            MsgBox(Me.Name & "/S_Picture_String Last" & vbCrLf & ex.Message)
        End Try
        G.Dispose()
        BmpPageAll.Dispose()
    End Sub
End Class
