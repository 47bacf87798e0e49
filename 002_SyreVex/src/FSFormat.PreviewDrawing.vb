' Renders a preview of a print format into the form's main picture box by walking every
' non-deleted row of S_DATATABLE_FORMAT and painting each item onto one millimetre-unit canvas.
' Each item gets a pixel rectangle, a scratch bitmap and its own Graphics. Lines are filled
' directly. Images, graphics and barcodes go to the SpictureImage, SpictureGraphic and
' SpictureBarcode helpers. Text is laid out in the scratch bitmap with rotation, vertical columns,
' alignment, pitch, scaling or wrapping, then stamped onto the canvas at the item's origin. A
' frame is drawn around every item. The canvas transform and the shared StringFormat are reset
' after each item, and the finished canvas replaces the picture box image.
Option Explicit On

Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

#Region "関数"
#Region "プロパティー印刷/PreviewForm"

    ''' <summary>
    ''' Draws every item onto a fresh canvas and swaps it into S_MAINPICTUREBOX, so it can be called
    ''' again after any edit. S_MAINPICTUREBOX needs a positive width and height, because a Bitmap
    ''' of size zero cannot be created. Side effect: rows whose scaling column is null or below 1
    ''' are rewritten to 100 in the table itself.
    ''' </summary>
    Private Sub SpictureString()
        '----------------------------------------
        'プロパティー印刷の書式をプレビュー表示
        '----------------------------------------
        Dim iPaperMarginLeft As Single      '用紙内側マージン
        Dim iPaperMarginTop As Single       '用紙内側マージン
        Dim iPrintAreaHMM As Single         '印刷可能高さmm
        Dim iPrintAreaLMM As Single         '印刷可能幅mm
        ' Every stored left/top is relative to these inner margins. They are added to each row's
        ' position before the bounds check and before the pixel rectangle is built.
        iPaperMarginTop = S_PAPERMARGIN_TOP : iPaperMarginLeft = S_PAPERMARGIN_LEFT '用紙内側mm
        ' PageSettings.PrintableArea is measured in hundredths of an inch, so the 0.254 factors
        ' below turn it into millimetres. For example, 800 gives 203.2 mm.
        Dim wArea As RectangleF = S_PRINTDOC.PrinterSettings.DefaultPageSettings.PrintableArea
        ' In landscape the printable width and height swap roles. In portrait the offsets Left/Top
        ' are added back before the margin is taken off. For example, width 800 and left 25 give
        ' 825 × 0.254 = 209.55 mm, and with a margin of 5 that leaves 204.55 mm.
        If S_PRINTDOC.PrinterSettings.DefaultPageSettings.Landscape = True Then
            iPrintAreaHMM = wArea.Width * 0.254F  'pt→mm
            iPrintAreaLMM = wArea.Height * 0.254F 'pt→mm
        Else
            iPrintAreaLMM = ((wArea.Width + wArea.Left) * 0.254F) - S_PAPERMARGIN_LEFT 'pt→mm
            iPrintAreaHMM = ((wArea.Height + wArea.Top) * 0.254F) - S_PAPERMARGIN_TOP 'pt→mm
        End If
        '描画先とするImageオブジェクトを作成する
        Dim oImage As New Bitmap(S_MAINPICTUREBOX.Width, S_MAINPICTUREBOX.Height)
        'ImageオブジェクトのGraphicsオブジェクトを作成する
        Dim oGraphics As S_PAGEGRAPHICS = Graphics.FromImage(oImage)
        Dim iTmpWidth As Integer = CInt(S_MAINPICTUREBOX.Width * S_RATE)    '表示倍率を考慮する
        Dim iTmpHeight As Integer = CInt(S_MAINPICTUREBOX.Height * S_RATE)  '表示倍率を考慮する

        Dim fPicScaleOK As Boolean '縦書き
        Dim fPicScaleX As Single = 1
        Dim fPicScaleY As Single = 1
        Dim fScale As Single
        Dim fStringWidth As Single = 0     '自動設定-項目幅
        Dim oStringFormat As New StringFormat() 'StringFormatオブジェクトを作成
        Dim bmpStringBuf As String = ""
        Dim s As String
        Dim strChar As String
        Dim dr As DataRow
        ' Only rows not flagged CtlDelete are drawn. Later rows paint over earlier ones. With the
        ' descending ImgLock sort, locked rows come first and unlocked rows end up on top. Within
        ' each group, a higher ImgZOrder is drawn first, so the lowest ImgZOrder is drawn last and
        ' stays on top. CtlTag breaks ties.
        Dim drs() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False", "ImgLock Desc, ImgZOrder Desc, CtlTag Asc")
        Dim fL, fT, fH, fW As Single
        Dim iTmpCtlID As Integer
        Dim posX, posY As Single
        Dim iTmpAutoColumnH As Single
        Dim fPitch As Single
        Dim fSumLen, fDrawLen As Single
        Dim oBitmap As Bitmap
        ' Every coordinate given to oGraphics from here on is in millimetres: the line fill, the
        ' item translation and the frame. The scratch Graphics g works in pixels instead.
        oGraphics.PageUnit = GraphicsUnit.Millimeter '単位をミリに
        ' fBarInterval and fBarHeight are the reciprocals of PD_PIXELSMM_X and PD_PIXELSMM_Y.
        ' Multiplying by them builds the pixel rectangle, and multiplying by PD_PIXELSMM_X later
        ' turns a pixel offset back into canvas units.
        Dim fBarInterval As Single = 1 / PD_PIXELSMM_X
        Dim fBarHeight As Single = 1 / PD_PIXELSMM_Y
        Dim iCtlTag As Integer = 0

        For iCnt As Integer = 0 To drs.Length - 1
            dr = drs(iCnt)
            ' DirectCast does not convert. The position and size columns must hold Single values
            ' and the type column an Integer, or the cast throws InvalidCastException and the
            ' whole preview stops.
            fL = DirectCast(dr(PD_IMAGEDATA_LEFT), Single) + iPaperMarginLeft
            fT = DirectCast(dr(PD_IMAGEDATA_TOP), Single) + iPaperMarginTop
            fH = DirectCast(dr(PD_IMAGEDATA_HEIGHT), Single)
            fW = DirectCast(dr(PD_IMAGEDATA_WIDTH), Single)
            iTmpCtlID = DirectCast(dr(PD_IMAGEDATA_TYPE), Integer) '種類
            fPicScaleOK = False

            ' An item whose right or bottom edge, margin included, lies past 500 is reported and
            ' skipped, so it gets neither content nor frame. The warning appears once per
            ' offending item each time the preview is redrawn.
            If fL + fW > 500 OrElse fT + fH > 500 Then
                Dim strMessage As String = "描画領域を超えているオブジェクトがあります。" & vbCrLf & "今行った変更を元に戻してください。(Ctl+Z)"
                MessageBox.Show(strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Continue For
            End If

            Dim cbGrapgicType As Byte, cbGrapgicSlope As Byte
            ' Graphic items get the paper margin added a second time on top of the one already
            ' applied. For type 0, slope 2 or 3 also recentres the box on the stroke: the top or
            ' left moves back by half the line width, and the height or width becomes that line
            ' width. Any width below 0.3 becomes 1 instead. For example, a width of 0.2 gives a
            ' size of 1, and a width of 0.6 shifts the top by 0.3 and sets the height to 0.6.
            If VP.CtlID.Graphic = iTmpCtlID Then
                cbGrapgicType = DirectCast(dr(PD_IMAGEDATA_GRAPHICTYPE), Byte)
                cbGrapgicSlope = DirectCast(dr(PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                If cbGrapgicType = 0 AndAlso cbGrapgicSlope = 2 Then '直線のみ
                    fL += S_PAPERMARGIN_LEFT
                    fT += S_PAPERMARGIN_TOP - DirectCast(dr(PD_IMAGEDATA_GRAPHICLINE), Single) * 0.5!
                    If 0.3! > DirectCast(dr(PD_IMAGEDATA_GRAPHICLINE), Single) Then
                        fH = 1
                    Else
                        fH = DirectCast(dr(PD_IMAGEDATA_GRAPHICLINE), Single)
                    End If
                ElseIf cbGrapgicType = 0 AndAlso cbGrapgicSlope = 3 Then
                    fL += S_PAPERMARGIN_LEFT - DirectCast(dr(PD_IMAGEDATA_GRAPHICLINE), Single) * 0.5!
                    fT += S_PAPERMARGIN_TOP
                    If 0.3! > DirectCast(dr(PD_IMAGEDATA_GRAPHICLINE), Single) Then
                        fW = 1
                    Else
                        fW = DirectCast(dr(PD_IMAGEDATA_GRAPHICLINE), Single)
                    End If
                ElseIf cbGrapgicType = 0 Then
                    fL += S_PAPERMARGIN_LEFT
                    fT += S_PAPERMARGIN_TOP
                Else
                    fL += S_PAPERMARGIN_LEFT
                    fT += S_PAPERMARGIN_TOP
                End If
            End If

            ' Converts the millimetre box to pixels of the canvas: each value times the reciprocal
            ' factor, times S_RATE, rounded by CInt. CInt rounds halves to even, so 2.5 becomes 2
            ' and 3.5 becomes 4.
            Dim rcBound As Rectangle = New Rectangle(CInt(fL * fBarInterval * S_RATE), CInt(fT * fBarHeight * S_RATE), CInt(fW * fBarInterval * S_RATE), CInt(fH * fBarHeight * S_RATE))
            ' A box that rounds to zero or negative width or height is skipped whole, including
            ' its frame, since Continue For leaves the iteration before any drawing.
            If rcBound.Width <= 0 OrElse 0 >= rcBound.Height Then Continue For
            ' Only the origin is clamped to zero; the size is kept. Bitmap.Clone throws when the
            ' rectangle reaches past the canvas, so rcBound must fit inside the picture-box-sized
            ' image.
            If 0 > rcBound.X Then rcBound.X = 0
            If 0 > rcBound.Y Then rcBound.Y = 0

            ' bmp starts fully transparent and receives the item's text. bmpWork is a copy of the
            ' canvas region as it looked before this item. The text path stamps bmpWork first and
            ' bmp after, so the text lands over the restored background.
            Dim bmp As Bitmap = New Bitmap(rcBound.Width, rcBound.Height)
            Dim bmpWork As Bitmap = oImage.Clone(rcBound, oImage.PixelFormat)
            Dim g As Graphics = Graphics.FromImage(bmp)
            ' g draws in pixels of bmp. The rotations, translations and scaling applied to it
            ' below decide where and how large the glyphs appear before bmp is copied back.
            g.PageUnit = GraphicsUnit.Pixel '単位をピクセルに
            oStringFormat.Trimming = StringTrimming.None

            '----------------------------------------
            '描画
            Select Case iTmpCtlID
                ' Line items are painted straight onto the millimetre canvas as a solid black
                ' rectangle at margin plus stored position. They bypass the scratch bitmap and the
                ' graphic recentring above.
                Case VP.CtlID.LineObj '罫線
                    Dim br As New SolidBrush(Color.Black) '黒ブラシ作成
                    With dr
                        oGraphics.FillRectangle(br, S_PAPERMARGIN_LEFT + DirectCast(.Item(PD_IMAGEDATA_LEFT), Single), S_PAPERMARGIN_TOP + DirectCast(.Item(PD_IMAGEDATA_TOP), Single), DirectCast(.Item(PD_IMAGEDATA_WIDTH), Single), DirectCast(.Item(PD_IMAGEDATA_HEIGHT), Single))
                    End With
                    br.Dispose()
                ' Image and free-frame items, and graphic items, are drawn by the helpers on the
                ' shared canvas with the raw row, so their placement rules live there.
                Case VP.CtlID.Image, VP.CtlID.Freename 'イメージ,自由枠
                    SpictureImage(oGraphics, dr)
                Case VP.CtlID.Graphic 'グラフィック
                    SpictureGraphic(oGraphics, dr)
                Case Else
                    ' bBarcodeAlign is true when the alignment byte lies anywhere in the Barcode
                    ' to MaxCode range, not only at Barcode itself.
                    Dim bBarcodeAlign As Boolean = False
                    Select Case DirectCast(dr(PD_IMAGEDATA_ALIGN), Byte) 'mmイメージ,固定文字,日付,Ｆナンバーのとき
                        Case VP.ALIGN.Barcode To VP.ALIGN.MaxCode 'バーコードのとき
                            bBarcodeAlign = True
                    End Select

                    ' Routing: barcode-aligned items outside type IDs 1 to 3 are drawn as images.
                    ' Items that are not barcode-aligned and whose bar type is not VolPict go to
                    ' SpictureBarcode. Everything else, meaning barcode-aligned types 1 to 3 or
                    ' VolPict bar types, is laid out as text below.
                    If bBarcodeAlign = True AndAlso Not (1 <= iTmpCtlID AndAlso iTmpCtlID <= 3) Then
                        SpictureImage(oGraphics, dr)
                    Else
                        If bBarcodeAlign = False AndAlso DirectCast(dr(PD_IMAGEDATA_BARTYPE), Byte) <> VP.BARTYPE.VolPict Then
                            SpictureBarcode(oGraphics, dr)
                        Else

                            ' iStrLen is the field's digit count. The padding rules compare it
                            ' with the byte count of the computed text to decide how many spaces
                            ' to insert.
                            Dim iStrLen As Integer = DirectCast(dr(PD_IMAGEDATAwDigit), Integer)
                            Dim iKakudo As Integer
                            '縦書き
                            Dim ThisFont As Font
                            ' A vertical font sets fPicScaleOK, which switches every later branch
                            ' to one-glyph-at-a-time column drawing. The font copy built here is
                            ' owned by this method and freed at the end. In the other branch the
                            ' row's own Font object is used and must not be disposed.
                            If DirectCast(dr(PD_IMAGEDATAwFont), Font).GdiVerticalFont = True Then
                                fPicScaleOK = True
                                ThisFont = New Font(DirectCast(dr(PD_IMAGEDATAwFont), Font).Name, DirectCast(dr(PD_IMAGEDATAwFont), Font).Size)
                                ' Each style is added through SAddPreviewFontStyle, which frees
                                ' the font it receives. Reassigning ThisFont each time means only
                                ' the final font stays alive, and the row's original font is never
                                ' touched.
                                If DirectCast(dr(PD_IMAGEDATAwFont), Font).Bold = True Then ThisFont = SAddPreviewFontStyle(ThisFont, FontStyle.Bold)
                                If DirectCast(dr(PD_IMAGEDATAwFont), Font).Italic = True Then ThisFont = SAddPreviewFontStyle(ThisFont, FontStyle.Italic)
                                If DirectCast(dr(PD_IMAGEDATAwFont), Font).Underline = True Then ThisFont = SAddPreviewFontStyle(ThisFont, FontStyle.Underline)
                                If DirectCast(dr(PD_IMAGEDATAwFont), Font).Strikeout = True Then ThisFont = SAddPreviewFontStyle(ThisFont, FontStyle.Strikeout)
                            Else
                                ThisFont = DirectCast(dr(PD_IMAGEDATAwFont), Font)
                            End If

                            ' fFontH is the column step for vertical text. fFontSize, the point
                            ' size times CPtToPx, is passed to SDrawMoveX and used to inset the
                            ' first vertical column.
                            Dim fFontH As Single = ThisFont.GetHeight 'ピクセル
                            Dim fFontSize As Single = ThisFont.SizeInPoints * CPtToPx

                            ' A null or non-positive scaling percentage is replaced by 100 in the
                            ' DataRow itself, so the table keeps the default afterwards and the
                            ' cast to Integer below succeeds.
                            If IsDBNull(dr(PD_IMAGEDATA_SCALING)) Then
                                dr(PD_IMAGEDATA_SCALING) = 100L
                            Else
                                If 1 > DirectCast(dr(PD_IMAGEDATA_SCALING), Integer) Then dr(PD_IMAGEDATA_SCALING) = 100L
                            End If

                            ' Percent to factor: a stored 80 gives fScale 0.8. The Scaling
                            ' auto-set may later lower it to fit AUTOWIDTH.
                            fScale = DirectCast(dr(PD_IMAGEDATA_SCALING), Integer) * 0.01F

                            '文字のブラシを作成
                            Dim ThisBrush As Brush = New SolidBrush(DirectCast(dr(PD_IMAGEDATAwFontColor), System.Drawing.Color))
                            ' Only this local angle falls back to 0 for a null column. The later
                            ' Select statements read the column directly, so their cases depend on
                            ' it holding an Integer.
                            If IsDBNull(dr(PD_IMAGEDATA_KAKUDO)) Then
                                iKakudo = 0
                            Else
                                iKakudo = DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                            End If
                            ' strLeft is a two-character flag pair that defaults to "00". Its
                            ' first character is taken from the leading character of the begin
                            ' string and its second from the leading character of the end string.
                            ' The padding branches select on "11", "10", "01" and "00".
                            Dim iPrefixCnt As Integer = 0
                            Dim strLeft As String = "00"
                            Dim BeginStr As String = Nothing
                            Dim EndStr As String = Nothing
                            '前置き後つめ
                            If DBNull.Value IsNot dr(PD_IMAGEDATAwStringBegin) Then
                                ' Comparing a String with Nothing in VB treats Nothing as "", so
                                ' an empty begin string is skipped. The leading character is split
                                ' off as the flag and the rest becomes BeginStr. For example, "1("
                                ' gives BeginStr "(", strLeft "10", and adds 1 to iPrefixCnt, its
                                ' P_SJis byte count minus one.
                                If Nothing <> dr(PD_IMAGEDATAwStringBegin).ToString Then
                                    iPrefixCnt = P_SJis.GetByteCount(dr(PD_IMAGEDATAwStringBegin).ToString) - 1
                                    BeginStr = dr(PD_IMAGEDATAwStringBegin).ToString.Substring(1)
                                    strLeft = dr(PD_IMAGEDATAwStringBegin).ToString.Substring(0, 1) & strLeft.Substring(1, 1)
                                End If
                            End If
                            '後つめ
                            If DBNull.Value IsNot dr(PD_IMAGEDATAwStringEnd) Then
                                ' Same split for the end string. For example, "0)" gives EndStr
                                ' ")" and sets the second flag to "0". When either string is
                                ' absent its variable stays Nothing, which VB concatenation treats
                                ' as empty text.
                                If Nothing <> dr(PD_IMAGEDATAwStringEnd).ToString Then
                                    iPrefixCnt += P_SJis.GetByteCount(dr(PD_IMAGEDATAwStringEnd).ToString) - 1
                                    EndStr = dr(PD_IMAGEDATAwStringEnd).ToString.Substring(1)
                                    strLeft = strLeft.Substring(0, 1) & dr(PD_IMAGEDATAwStringEnd).ToString.Substring(0, 1)
                                End If
                            End If
                            '桁数
                            Dim iNecDigits As Integer = iStrLen + iPrefixCnt
                            ' iNecDigits is the digit count plus the prefix and suffix bytes,
                            ' which is the number of character cells the zero-string measurement
                            ' below reserves. The canvas is put back into millimetres before
                            ' MeasureString, so the widths come out in millimetres.
                            oGraphics.PageUnit = GraphicsUnit.Millimeter '単位をミリに
                            ' fStringWidth is measured only when an auto-set mode is active. It is
                            ' declared outside the loop, so it keeps the previous item's value
                            ' otherwise, but only the Scaling branch reads it and that branch is
                            ' never Nomal.
                            If DirectCast(dr(PD_IMAGEDATA_AUTOSET), Byte) <> VP.OPSET.Nomal Then '自動設定あり
                                Select Case iTmpCtlID
                                    Case 0     'イメージのとき
                                        '印字位置カ所指定の場合項目幅が短い時は書式の項目幅を自動設定する
                                        If 0 = DirectCast(dr(PD_IMAGEDATA_PICH), Single) Then
                                            ' With no pitch, type 0 measures its actual text in
                                            ' millimetres. The 5000 layout width is far beyond any
                                            ' box, so the measurement reflects a single unwrapped
                                            ' line.
                                            fStringWidth = oGraphics.MeasureString(dr(PD_IMAGEDATA_TEXT).ToString, ThisFont, 5000, oStringFormat).Width '現在の項目幅
                                        Else
                                            ' With a pitch, the width is the pitch times the
                                            ' text's P_SJis byte count, so a character counting
                                            ' two bytes takes two pitch cells.
                                            fStringWidth = DirectCast(dr(PD_IMAGEDATA_PICH), Single) * P_SJis.GetByteCount(dr(PD_IMAGEDATA_TEXT).ToString) '項目幅をFを含んだ印字長とする
                                        End If
                                    Case Else   '固定文字イメージのとき
                                        '印字位置カ所指定の場合項目幅が短い時は書式の項目幅を自動設定する
                                        If 0 = DirectCast(dr(PD_IMAGEDATA_PICH), Single) Then
                                            ' Other types measure a run of iNecDigits zeros, which
                                            ' sizes the field for its full digit count rather than
                                            ' its current text.
                                            fStringWidth = oGraphics.MeasureString(StrDup(iNecDigits, "0"c), ThisFont, 5000, oStringFormat).Width '現在の項目幅
                                        Else
                                            ' With a pitch, the width is pitch times digit count.
                                            ' For example, a pitch of 2.5 and 8 digits give 20.
                                            ' Prefix and suffix bytes are not included here,
                                            ' unlike the zero-string case.
                                            fStringWidth = DirectCast(dr(PD_IMAGEDATA_PICH), Single) * DirectCast(dr(PD_IMAGEDATAwDigit), Integer) '項目幅をFを含んだ印字長とする
                                        End If
                                End Select
                            End If

#Region "ループ印字"

                            Dim tmpSize As New SizeF(DirectCast(dr(PD_IMAGEDATA_WIDTH), Single), DirectCast(dr(PD_IMAGEDATA_HEIGHT), Single))
                            Dim iPrintRange As Single
                            If 0 = iNecDigits Then
                                iPrintRange = tmpSize.Width
                            Else
                                iPrintRange = CInt(tmpSize.Width / iNecDigits)   '文字ごとの印字幅
                            End If
                            ' Font.Height is a whole number in pixels. It becomes the default
                            ' column or line advance for wrapping when AUTOLINES is zero.
                            Dim iStrHeight As Single = ThisFont.Height

                            If bBarcodeAlign = False Then
                                Select Case DirectCast(dr(PD_IMAGEDATA_AUTOSET), Byte) '自動設定
                                    Case VP.OPSET.Scaling '縮小率Auto
                                        '項目幅が長い時は目的の項目長に収まる縮小率Fで印字
                                        If fStringWidth * fScale > DirectCast(dr(PD_IMAGEDATA_AUTOWIDTH), Single) Then
                                            fScale = DirectCast(dr(PD_IMAGEDATA_AUTOWIDTH), Single) / fStringWidth
                                        End If
                                    Case VP.OPSET.LineFeed '行折り返し
                                        ' The wrap step between lines or columns is the stored
                                        ' AUTOLINES value, or the font height when it is zero.
                                        If 0 = DirectCast(dr(PD_IMAGEDATA_AUTOLINES), Single) Then
                                            iTmpAutoColumnH = iStrHeight
                                        Else
                                            iTmpAutoColumnH = DirectCast(dr(PD_IMAGEDATA_AUTOLINES), Single)
                                        End If
                                End Select
                            End If

                            If fPicScaleOK = True Then '縦書き
                                Select Case DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                                    Case 90, 270
                                        fPicScaleX = S_RATE
                                        fPicScaleY = fScale * S_RATE
                                    Case Else
                                        fPicScaleX = S_RATE
                                        fPicScaleY = fScale * S_RATE
                                End Select
                            Else
                                Select Case DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                                    Case 90, 270
                                        fPicScaleX = fScale * S_RATE
                                        fPicScaleY = S_RATE
                                    Case Else
                                        fPicScaleX = fScale * S_RATE
                                        fPicScaleY = S_RATE
                                End Select
                            End If
                            ' The item's top-left in millimetres, scaled by S_RATE. The canvas is
                            ' translated there so that drawing bmpWork and bmp at (0, 0) places
                            ' them at the item.
                            posX = (S_PAPERMARGIN_LEFT + DirectCast(dr(PD_IMAGEDATA_LEFT), Single)) * S_RATE
                            posY = (S_PAPERMARGIN_TOP + DirectCast(dr(PD_IMAGEDATA_TOP), Single)) * S_RATE

                            oGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

                            ' The canvas always moves to the item origin. The scratch Graphics
                            ' moves to the corner that becomes the text origin after rotation: the
                            ' top-right for 90, the bottom-right for 180, and the bottom-left for
                            ' 270. That way the rotated text still runs inside bmp.
                            Select Case DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                                Case 90
                                    oGraphics.TranslateTransform(posX, posY)
                                    g.TranslateTransform(rcBound.Width, 0) '座標変換
                                Case 180
                                    oGraphics.TranslateTransform(posX, posY)
                                    g.TranslateTransform(rcBound.Width, rcBound.Height) '座標変換
                                Case 270
                                    oGraphics.TranslateTransform(posX, posY)
                                    g.TranslateTransform(0, rcBound.Height) '座標変換
                                Case Else
                                    oGraphics.TranslateTransform(posX, posY)
                                    g.TranslateTransform(0, 0) '座標変換
                            End Select
                            oStringFormat.Trimming = StringTrimming.None
                            ' Vertical fonts rotate by the angle minus 90 and step back across the
                            ' box before the columns are drawn. Their scale applies only along the
                            ' column, giving x 1 and y fScale. Horizontal text rotates by the
                            ' stored angle, may spill past its layout box because of NoClip, and
                            ' is squeezed only along the line. These values override the scale
                            ' factors chosen earlier.
                            If fPicScaleOK = True Then '縦書き
                                g.RotateTransform(iKakudo - 90)
                                Select Case iKakudo
                                    Case 90, 270
                                        g.TranslateTransform(rcBound.Width * -1.2F, 0)   '座標変換
                                    Case Else
                                        g.TranslateTransform(rcBound.Height * -1.2F, 0)   '座標変換
                                End Select

                                fPicScaleX = 1
                                fPicScaleY = fScale
                            Else
                                oStringFormat.FormatFlags = StringFormatFlags.NoClip
                                g.RotateTransform(DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer))
                                fPicScaleX = fScale
                                fPicScaleY = 1
                            End If

                            ' s is the display text produced by SculcuDsp from the stored text and
                            ' the SIKI column. TextByteCount, its P_SJis byte count, is compared
                            ' with iStrLen to size the space padding.
                            s = SculcuDsp(dr(PD_IMAGEDATA_TEXT).ToString, dr(PD_IMAGEDATA_SIKI).ToString)
                            Dim TextByteCount As Integer = P_SJis.GetByteCount(s)

                            ' Text is drawn for the Nomal and Scaling modes and for LineFeed. Any
                            ' other auto-set value draws no text, so only the frame appears for
                            ' it.
                            Select Case DirectCast(dr(PD_IMAGEDATA_AUTOSET), Byte)
                                Case VP.OPSET.Nomal, VP.OPSET.Scaling   '自動設定なし,縮小率Auto
                                    ' Free placement by alignment is used when no pitch is set,
                                    ' and also whenever the alignment is 3, even with a pitch.
                                    ' Otherwise characters are placed at fixed pitch steps in the
                                    ' branch further down.
                                    If 0 = DirectCast(dr(PD_IMAGEDATA_PICH), Single) OrElse 3 = DirectCast(dr(PD_IMAGEDATA_ALIGN), Byte) Then '印字位置カ所指定の場合
                                        Select Case DirectCast(dr(PD_IMAGEDATA_ALIGN), Byte) '配置
                                            ' Left and barcode-range alignments share this layout.
                                            ' Graphics transforms are prepended by default, so the
                                            ' scale set here acts in the already rotated text
                                            ' axes.
                                            Case VP.ALIGN.Left, VP.ALIGN.Barcode To VP.ALIGN.MaxCode  'mm(Left)
                                                Dim fSpace As Single = 0
                                                oStringFormat.Alignment = StringAlignment.Near
                                                g.ScaleTransform(fPicScaleX, fPicScaleY)
                                                'DrawString(文字列, フォント, ブラシ, X, Y）
                                                If 0 = iPrefixCnt Then
                                                    ' With a prefix or suffix, spaces are inserted
                                                    ' before EndStr unless the end flag is "1", and only
                                                    ' when iStrLen exceeds the byte count by more than
                                                    ' one. For example, iStrLen 6 with "123" gives "(" +
                                                    ' "123" + 3 spaces + ")".
                                                    bmpStringBuf = s
                                                Else
                                                    bmpStringBuf = BeginStr + s
                                                    If "1" = strLeft.Substring(1, 1) Then
                                                        bmpStringBuf &= EndStr
                                                    Else
                                                        If iStrLen > TextByteCount + 1 Then
                                                            bmpStringBuf = bmpStringBuf + StrDup(iStrLen - TextByteCount, " "c) + EndStr
                                                        Else
                                                            bmpStringBuf &= EndStr
                                                        End If
                                                    End If
                                                End If
                                                ' Vertical text is drawn one glyph at a time.
                                                ' SDrawMoveX supplies each glyph's horizontal
                                                ' offset, and the translation moves down one font
                                                ' height before the next glyph.
                                                If fPicScaleOK = True Then '縦書き
                                                    For index As Integer = 0 To bmpStringBuf.Length - 1
                                                        strChar = bmpStringBuf.Substring(index, 1)
                                                        g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                        g.TranslateTransform(0, fFontH)   '座標変換
                                                    Next
                                                Else
                                                    g.DrawString(bmpStringBuf, ThisFont, ThisBrush, 0, 0, oStringFormat)
                                                End If

                                                ' Stamping order matters: first the saved
                                                ' background, then the text bitmap. Both go to (0,
                                                ' 0) in the translated canvas, that is, at the item
                                                ' origin.
                                                oGraphics.DrawImage(bmpWork, 0, 0)
                                                oGraphics.DrawImage(bmp, 0, 0)
                                            Case VP.ALIGN.Right                     'mm(Right)
                                                ' Far alignment anchors the string's end at the x
                                                ' passed to DrawString, so the right-alignment cases
                                                ' below pass the full box extent divided by the x
                                                ' scale.
                                                oStringFormat.Alignment = StringAlignment.Far
                                                g.ScaleTransform(fPicScaleX, fPicScaleY)
                                                'DrawString(文字列, フォント, ブラシ, X, Y）
                                                If 0 = iPrefixCnt Then
                                                    bmpStringBuf = s
                                                Else
                                                    ' Padding rules when both strings exist and the
                                                    ' field is longer than the text. "11" adds no
                                                    ' spaces. "10" puts the spaces before EndStr. Any
                                                    ' other pair puts them after BeginStr. For example,
                                                    ' "00" with iStrLen 6 and "123" gives "(   123)".
                                                    If "" <> BeginStr AndAlso "" <> EndStr Then
                                                        If iStrLen <= TextByteCount Then
                                                            bmpStringBuf = BeginStr + s + EndStr
                                                        Else
                                                            ' The "11" flags keep the text tight between the
                                                            ' begin and end strings even when the field is
                                                            ' longer.
                                                            If "11" = strLeft Then '後つめ
                                                                bmpStringBuf = BeginStr + s + EndStr
                                                            Else
                                                                If "10" = strLeft Then '両詰め
                                                                    bmpStringBuf = BeginStr + s + StrDup(iStrLen - TextByteCount, " "c) + EndStr
                                                                Else '前つめ
                                                                    bmpStringBuf = BeginStr + StrDup(iStrLen - TextByteCount, " "c) + s + EndStr
                                                                End If
                                                            End If
                                                        End If
                                                    ElseIf "" = EndStr Then
                                                        ' This branch is taken when EndStr is empty, whether
                                                        ' it is Nothing or "". A first flag of "1" keeps
                                                        ' BeginStr and the text together; otherwise spaces
                                                        ' fill the gap between them.
                                                        If iStrLen <= TextByteCount Then
                                                            bmpStringBuf = BeginStr + s
                                                        Else
                                                            If "1" = strLeft.Substring(0, 1) Then '後つめ
                                                                bmpStringBuf = BeginStr + s
                                                            Else
                                                                bmpStringBuf = BeginStr + StrDup(iStrLen - TextByteCount, " "c) + s
                                                            End If
                                                        End If
                                                    Else
                                                        ' Only an end string exists here, because an empty
                                                        ' BeginStr compares equal to "". A second flag of
                                                        ' "1" keeps the text against EndStr; otherwise
                                                        ' spaces go between them.
                                                        If iStrLen <= TextByteCount Then
                                                            bmpStringBuf = s + EndStr
                                                        Else
                                                            If "1" = strLeft.Substring(1, 1) Then '後つめ
                                                                bmpStringBuf = s + EndStr
                                                            Else
                                                                bmpStringBuf = s + StrDup(iStrLen - TextByteCount, " "c) + EndStr
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                ' For 90 and 270 the run is as long as the box
                                                ' height; for 0 and 180 it is the width. Vertical
                                                ' text starts one font height above the far end and
                                                ' draws the last glyph first, stepping back toward
                                                ' the start so the column ends at the box edge.
                                                Select Case iKakudo
                                                    Case 90, 270
                                                        If fPicScaleOK = True Then '縦書き
                                                            g.TranslateTransform(0, rcBound.Height - fFontH)   '座標変換
                                                            For index As Integer = bmpStringBuf.Length - 1 To 0 Step -1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                                g.TranslateTransform(0, fFontH * -1)   '座標変換
                                                            Next
                                                        Else
                                                            ' The x is the box height divided by the x scale, so
                                                            ' after ScaleTransform the Far-aligned string ends
                                                            ' exactly at the rotated box's far edge. For
                                                            ' example, a height of 120 and a scale of 0.8 give
                                                            ' 150 scaled units.
                                                            g.DrawString(bmpStringBuf, ThisFont, ThisBrush, rcBound.Height / fPicScaleX, 0, oStringFormat)
                                                        End If
                                                    Case Else
                                                        If fPicScaleOK = True Then '縦書き
                                                            g.TranslateTransform(0, rcBound.Width - fFontH)   '座標変換
                                                            For index As Integer = bmpStringBuf.Length - 1 To 0 Step -1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                                g.TranslateTransform(0, fFontH * -1)   '座標変換
                                                            Next
                                                        Else
                                                            g.DrawString(bmpStringBuf, ThisFont, ThisBrush, rcBound.Width / fPicScaleX, 0, oStringFormat)
                                                        End If
                                                End Select
                                                ' The alignment is restored to Near because
                                                ' oStringFormat is shared by every item and every
                                                ' branch in this method.
                                                oGraphics.DrawImage(bmpWork, 0, 0)
                                                oGraphics.DrawImage(bmp, 0, 0)
                                                oStringFormat.Alignment = StringAlignment.Near
                                            Case VP.ALIGN.Center                    'mm(Center)
                                                ' Center alignment places the string's middle at the
                                                ' x given, so the half-extent divided by the x scale
                                                ' centres it in the box.
                                                oStringFormat.Alignment = StringAlignment.Center
                                                g.ScaleTransform(fPicScaleX, fPicScaleY)
                                                'DrawString(文字列, フォント, ブラシ, X, Y）
                                                If 0 = iPrefixCnt Then
                                                    bmpStringBuf = s
                                                Else
                                                    ' Padding applies only when iStrLen exceeds the byte
                                                    ' count by more than one; otherwise begin, text and
                                                    ' end are joined directly. "11" adds no spaces, "10"
                                                    ' pads before EndStr, and "01" pads after BeginStr.
                                                    If iStrLen > TextByteCount + 1 Then
                                                        If "" <> BeginStr AndAlso "" <> EndStr Then
                                                            If "11" = strLeft Then '後つめ
                                                                bmpStringBuf = BeginStr + s + EndStr
                                                            ElseIf "10" = strLeft Then '後詰
                                                                bmpStringBuf = BeginStr + s + StrDup(iStrLen - TextByteCount, " "c) + EndStr
                                                            ElseIf "01" = strLeft Then '前詰
                                                                bmpStringBuf = BeginStr + StrDup(iStrLen - TextByteCount, " "c) + s + EndStr
                                                            ElseIf "00" = strLeft Then '左右詰め
                                                                ' Flags "00" split the free bytes evenly on both
                                                                ' sides using integer division. For example, iStrLen
                                                                ' 7 and 3 text bytes give 2 spaces each side, and
                                                                ' the odd byte is dropped. TextByteCount is reused
                                                                ' here to hold that half.
                                                                TextByteCount = (iStrLen - TextByteCount) \ 2
                                                                bmpStringBuf = BeginStr + StrDup(TextByteCount, " "c) + s + StrDup(TextByteCount, " "c) + EndStr
                                                            End If
                                                        ElseIf "" = EndStr Then
                                                            ' Begin string only: a first flag of "1" keeps it
                                                            ' tight against the text; otherwise the spaces sit
                                                            ' between them.
                                                            If "1" = strLeft.Substring(0, 1) Then '前詰
                                                                bmpStringBuf = BeginStr + s
                                                            Else
                                                                bmpStringBuf = BeginStr + StrDup(iStrLen - TextByteCount, " "c) + s
                                                            End If
                                                        Else
                                                            ' End string only: a second flag of "1" keeps the
                                                            ' text tight against it; otherwise the padding is
                                                            ' recomputed from the byte count of s and inserted
                                                            ' before EndStr.
                                                            If "1" = strLeft.Substring(1, 1) Then '後つめ
                                                                bmpStringBuf = s + EndStr
                                                            Else
                                                                bmpStringBuf = s + StrDup(iStrLen - P_SJis.GetByteCount(s), " "c) + EndStr
                                                            End If
                                                        End If
                                                    Else
                                                        bmpStringBuf = BeginStr + s + EndStr
                                                    End If
                                                End If

                                                Select Case DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                                                    Case 90, 270
                                                        If fPicScaleOK = True Then '縦書き
                                                            ' A vertical column is centred by shifting it half
                                                            ' of the space left over after Length × fFontH. For
                                                            ' example, a height of 100 with 4 glyphs of 20
                                                            ' starts the column at 10.
                                                            g.TranslateTransform(0, (rcBound.Height - (fFontH * bmpStringBuf.Length)) * 0.5!)   '座標変換
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                                g.TranslateTransform(0, fFontH)   '座標変換
                                                            Next
                                                        Else
                                                            g.DrawString(bmpStringBuf, ThisFont, ThisBrush, rcBound.Height * 0.5! / fPicScaleX, 0, oStringFormat)
                                                        End If
                                                    Case Else
                                                        If fPicScaleOK = True Then '縦書き
                                                            ' Here the centring offset uses the column
                                                            ' length, Length × fFontH.
                                                            g.TranslateTransform(0, (rcBound.Width - (fFontH * bmpStringBuf.Length)) * 0.5!)   '座標変換
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                                g.TranslateTransform(0, fFontH)   '座標変換
                                                            Next
                                                        Else
                                                            g.DrawString(bmpStringBuf, ThisFont, ThisBrush, rcBound.Width * 0.5! / fPicScaleX, 0, oStringFormat)
                                                        End If
                                                End Select

                                                oGraphics.DrawImage(bmpWork, 0, 0)
                                                oGraphics.DrawImage(bmp, 0, 0)
                                            Case 3 '均等割付
                                                oStringFormat.Alignment = StringAlignment.Near
                                                g.ScaleTransform(fPicScaleX, fPicScaleY)
                                                ' Distributed layout (alignment 3) joins begin, text
                                                ' and end with no space padding.
                                                ' PF_GETWIDTHMM_STRING gives the unpadded width, and
                                                ' the leftover space is shared out between the
                                                ' glyphs.
                                                bmpStringBuf = BeginStr & SculcuDsp(dr(PD_IMAGEDATA_TEXT).ToString, dr(PD_IMAGEDATA_SIKI).ToString) & EndStr
                                                Dim fDSPW, fPosNext As Single
                                                fDSPW = PF_GETWIDTHMM_STRING(ThisFont, bmpStringBuf, 0)
                                                fPosNext = 0
                                                Select Case DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                                                    Case 90, 270
                                                        If 1 = bmpStringBuf.Length Then '１文字
                                                            '下中央ぞろえ・右中央ぞろえ
                                                            fPosNext = ((DirectCast(dr(PD_IMAGEDATA_HEIGHT), Single) - 2) / fScale - fDSPW * fScale) / 2 / PD_PIXELSMM_X
                                                            ' A single character is centred. The box height less
                                                            ' 2, divided by the scale, less the scaled width, is
                                                            ' halved. For example, a height of 12 at scale 1
                                                            ' with a width of 4 gives (10 − 4) / 2 = 3, before
                                                            ' the division by PD_PIXELSMM_X.
                                                            g.DrawString(bmpStringBuf, ThisFont, ThisBrush, 0, fPosNext, oStringFormat)
                                                        Else
                                                            '全体均等ぞろえ
                                                            fPosNext = ((DirectCast(dr(PD_IMAGEDATA_HEIGHT), Single) - 1) / fScale - fDSPW * fScale) / (bmpStringBuf.Length - 1) / PD_PIXELSMM_X
                                                            ' fPosNext above is the free space shared among
                                                            ' Length - 1 gaps, and fDSPW becomes each
                                                            ' character's share of the drawn width. Example,
                                                            ' before the division by PD_PIXELSMM_X: a height of
                                                            ' 21 at scale 1, less 1, with a width of 8 leaves 12 for 3
                                                            ' gaps, which is 4 each.
                                                            fDSPW = fDSPW * fScale / bmpStringBuf.Length / PD_PIXELSMM_X

                                                            ' Each glyph sits at index × gap plus index × share,
                                                            ' because Substring(0, index).Length is simply
                                                            ' index. The first glyph is at 0, and the last one
                                                            ' lands where the available length runs out.
                                                            If fPicScaleOK = True Then '縦書き
                                                                For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                    strChar = bmpStringBuf.Substring(index, 1)
                                                                    g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), bmpStringBuf.Substring(0, index).Length * fPosNext + fDSPW * index)
                                                                Next
                                                            Else
                                                                For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                    ' This horizontal loop draws with the row's Font
                                                                    ' read again from the table. For horizontal text
                                                                    ' that is the same object held in ThisFont.
                                                                    g.DrawString(bmpStringBuf.Substring(index, 1), DirectCast(dr(PD_IMAGEDATAwFont), Font), ThisBrush, bmpStringBuf.Substring(0, index).Length * fPosNext + fDSPW * index, 0, oStringFormat)
                                                                Next
                                                            End If
                                                        End If
                                                    Case Else
                                                        ' Same rule along the box width for 0 and 180
                                                        ' degrees. The single-character case has a
                                                        ' one-iteration loop that draws the lone glyph at
                                                        ' the centred offset.
                                                        If 1 = bmpStringBuf.Length Then '１文字
                                                            '下中央ぞろえ・右中央ぞろえ
                                                            fPosNext = ((DirectCast(dr(PD_IMAGEDATA_WIDTH), Single) - 2) / fScale - fDSPW * fScale) / 2 / PD_PIXELSMM_X
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, fPosNext, 0, oStringFormat)
                                                            Next
                                                        Else
                                                            '全体均等ぞろえ
                                                            fPosNext = ((DirectCast(dr(PD_IMAGEDATA_WIDTH), Single) - 1) / fScale - fDSPW * fScale) / (bmpStringBuf.Length - 1) / PD_PIXELSMM_X
                                                            fDSPW = fDSPW * fScale / bmpStringBuf.Length / PD_PIXELSMM_X
                                                            If fPicScaleOK = True Then '縦書き
                                                                For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                    strChar = bmpStringBuf.Substring(index, 1)
                                                                    g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), bmpStringBuf.Substring(0, index).Length * fPosNext + fDSPW * index, oStringFormat)
                                                                Next
                                                            Else
                                                                For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                    g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, bmpStringBuf.Substring(0, index).Length * fPosNext + fDSPW * index, 0, oStringFormat)
                                                                Next
                                                            End If
                                                        End If
                                                End Select
                                                oGraphics.DrawImage(bmpWork, 0, 0)
                                                oGraphics.DrawImage(bmp, 0, 0)
                                        End Select
                                    Else '印字ピッチ指定の場合
                                        Select Case DirectCast(dr(PD_IMAGEDATA_ALIGN), Byte) '配置
                                            Case VP.ALIGN.Left                     'mm(Left)
                                                oStringFormat.Alignment = StringAlignment.Near
                                                g.ScaleTransform(fPicScaleX, fPicScaleY)
                                                ' The pitch is divided by fScale so that the
                                                ' ScaleTransform above brings the spacing back to
                                                ' the stored pitch. For example, a pitch of 2 at
                                                ' scale 0.5 becomes 4 in scaled units, which draws
                                                ' as 2.
                                                fPitch = DirectCast(dr(PD_IMAGEDATA_PICH), Single) / fScale / PD_PIXELSMM_X
                                                If 0 = iPrefixCnt Then
                                                    bmpStringBuf = s
                                                Else
                                                    ' Unlike the free-placement branch, spaces are added
                                                    ' whenever iStrLen exceeds the byte count at all.
                                                    ' For example, iStrLen 5 with 4 bytes adds one space
                                                    ' before EndStr.
                                                    bmpStringBuf = BeginStr + s
                                                    If "1" = strLeft.Substring(1, 1) Then
                                                        bmpStringBuf &= EndStr
                                                    Else
                                                        If iStrLen > TextByteCount Then
                                                            bmpStringBuf = bmpStringBuf + StrDup(iStrLen - TextByteCount, " "c) + EndStr
                                                        Else
                                                            bmpStringBuf &= EndStr
                                                        End If
                                                    End If
                                                End If
                                                Select Case DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                                                    Case 90, 270
                                                        If fPicScaleOK = True Then '縦書き
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                ' Vertical glyphs advance by twice the pitch per
                                                                ' character whatever their byte count. Horizontal
                                                                ' glyphs advance by the pitch times the bytes before
                                                                ' them, so a two-byte character occupies two cells.
                                                                g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), fPitch * bmpStringBuf.Substring(0, index).Length * 2.0F, oStringFormat)
                                                            Next
                                                        Else
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, fPitch * P_SJis.GetByteCount(bmpStringBuf.Substring(0, index).ToString), 0, oStringFormat)
                                                            Next
                                                        End If
                                                    Case Else
                                                        If fPicScaleOK = True Then '縦書き
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), fPitch * bmpStringBuf.Substring(0, index).Length * 2.0F, oStringFormat)
                                                            Next
                                                        Else
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, fPitch * P_SJis.GetByteCount(bmpStringBuf.Substring(0, index).ToString), 0, oStringFormat)
                                                            Next
                                                        End If
                                                End Select
                                                ' For left pitch layout the text starts at the item
                                                ' origin, so both bitmaps are stamped without
                                                ' offset.
                                                oGraphics.DrawImage(bmpWork, 0, 0)
                                                oGraphics.DrawImage(bmp, 0, 0)
                                            Case VP.ALIGN.Right                     'mm(Right)
                                                oStringFormat.Alignment = StringAlignment.Near
                                                g.ScaleTransform(fPicScaleX, fPicScaleY)
                                                fPitch = DirectCast(dr(PD_IMAGEDATA_PICH), Single) / fScale / PD_PIXELSMM_X
                                                If 0 = iPrefixCnt Then
                                                    bmpStringBuf = s
                                                Else
                                                    ' Right pitch layout builds the string from the end.
                                                    ' EndStr follows the text directly, and spaces go
                                                    ' between BeginStr and the text unless the first
                                                    ' flag is "1" or the text already fills iStrLen.
                                                    bmpStringBuf = s + EndStr
                                                    If "1" = strLeft.Substring(0, 1) Then
                                                        bmpStringBuf = BeginStr + bmpStringBuf
                                                    Else
                                                        If iStrLen > TextByteCount Then
                                                            bmpStringBuf = BeginStr + StrDup(iStrLen - TextByteCount, " "c) + bmpStringBuf
                                                        Else
                                                            bmpStringBuf = BeginStr + bmpStringBuf
                                                        End If
                                                    End If
                                                End If
                                                Select Case iKakudo
                                                    Case 90, 270
                                                        If fPicScaleOK = True Then '縦書き
                                                            ' The vertical right-aligned column starts at the
                                                            ' slot of the last glyph and walks upward. fSumLen
                                                            ' adds up twice the pitch per glyph to give the
                                                            ' drawn length used for the offset below.
                                                            g.TranslateTransform(0, fPitch * (bmpStringBuf.Length - 1) * 2.0F)   '座標変換
                                                            fSumLen = 0
                                                            For index As Integer = bmpStringBuf.Length - 1 To 0 Step -1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                                g.TranslateTransform(0, fPitch * -2.0F)   '座標変換
                                                                fSumLen += fPitch * 2.0F
                                                            Next
                                                            fDrawLen = CInt(fSumLen)
                                                        Else
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, fPitch * P_SJis.GetByteCount(bmpStringBuf.Substring(0, index).ToString), 0, oStringFormat)
                                                            Next
                                                            ' The horizontal drawn length is the pitch times the
                                                            ' total bytes, divided by PD_PIXELSMM_X and rounded.
                                                            ' It is compared with the pixel box to find the
                                                            ' right-alignment shift.
                                                            fDrawLen = CInt(DirectCast(dr(PD_IMAGEDATA_PICH), Single) * P_SJis.GetByteCount(bmpStringBuf) / PD_PIXELSMM_X)
                                                        End If
                                                    Case Else
                                                        If fPicScaleOK = True Then '縦書き
                                                            oStringFormat.Alignment = StringAlignment.Near
                                                            fSumLen = 0
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), fPitch * bmpStringBuf.Substring(0, index).Length * 2.0F, oStringFormat)
                                                                fSumLen += fPitch * 2.0F
                                                            Next
                                                            fDrawLen = CInt(fSumLen)
                                                        Else
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, fPitch * P_SJis.GetByteCount(bmpStringBuf.Substring(0, index).ToString), 0, oStringFormat)
                                                            Next
                                                            fDrawLen = CInt(DirectCast(dr(PD_IMAGEDATA_PICH), Single) * P_SJis.GetByteCount(bmpStringBuf) / PD_PIXELSMM_X)
                                                        End If
                                                End Select
                                                ' Only the background is stamped unshifted. The text
                                                ' bitmap is then offset by the unused length so the
                                                ' run ends at the box edge.
                                                oGraphics.DrawImage(bmpWork, 0, 0)
                                                Select Case DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                                                    Case 90
                                                        ' If the run is longer than the box, bmp is stamped
                                                        ' at the origin. Otherwise it is shifted by the
                                                        ' leftover pixels times PD_PIXELSMM_X, which
                                                        ' reverses the reciprocal used for rcBound. For
                                                        ' example, a height of 100 and a run of 60 give a
                                                        ' shift of 40 × PD_PIXELSMM_X.
                                                        If fDrawLen > rcBound.Height Then
                                                            rcBound.X = CInt(fDrawLen - rcBound.Height)
                                                            oGraphics.DrawImage(bmp, 0, 0)
                                                        Else
                                                            oGraphics.DrawImage(bmp, 0.0F, (rcBound.Height - fDrawLen) * PD_PIXELSMM_X)
                                                        End If
                                                    Case 270
                                                        If fDrawLen > rcBound.Height Then
                                                            rcBound.X = CInt(fDrawLen - rcBound.Height)
                                                            oGraphics.DrawImage(bmp, 0, 0)
                                                        Else
                                                            ' For 270 and 180 the text axis points the opposite
                                                            ' way on the canvas, so the same leftover shift is
                                                            ' applied with a negative sign.
                                                            oGraphics.DrawImage(bmp, 0.0F, (rcBound.Height - fDrawLen) * PD_PIXELSMM_X * -1.0F)
                                                        End If
                                                    Case 180
                                                        If fDrawLen > rcBound.Width Then
                                                            rcBound.X = CInt(fDrawLen - rcBound.Width)
                                                            oGraphics.DrawImage(bmp, 0, 0)
                                                        Else
                                                            oGraphics.DrawImage(bmp, (rcBound.Width - fDrawLen) * PD_PIXELSMM_X * -1.0F, 0.0F)
                                                        End If
                                                    Case Else
                                                        If fDrawLen > rcBound.Width Then
                                                            rcBound.X = CInt(fDrawLen - rcBound.Width)
                                                            oGraphics.DrawImage(bmp, 0, 0)
                                                        Else
                                                            oGraphics.DrawImage(bmp, (rcBound.Width - fDrawLen) * PD_PIXELSMM_X, 0.0F)
                                                        End If
                                                End Select
                                            Case VP.ALIGN.Center                    'mm(Center)
                                                oStringFormat.Alignment = StringAlignment.Near
                                                g.ScaleTransform(fPicScaleX, fPicScaleY)
                                                ' Same pitch compensation as the left case, so the
                                                ' spacing survives the scale transform.
                                                fPitch = DirectCast(dr(PD_IMAGEDATA_PICH), Single) / fScale / PD_PIXELSMM_X
                                                If 0 = iPrefixCnt Then
                                                    bmpStringBuf = s
                                                Else
                                                    ' The free bytes are halved before the flags choose
                                                    ' where the spaces go. "11" puts both halves outside
                                                    ' the begin and end strings, "00" puts both inside,
                                                    ' and "10" and "01" split them. For example, iStrLen
                                                    ' 9 with 3 bytes gives 3 spaces per side.
                                                    If iStrLen > TextByteCount + 1 Then
                                                        TextByteCount = (iStrLen - TextByteCount) \ 2
                                                        If "11" = strLeft Then
                                                            bmpStringBuf = StrDup(TextByteCount, " "c) + BeginStr + s + EndStr + StrDup(TextByteCount, " "c)
                                                        ElseIf "10" = strLeft Then
                                                            bmpStringBuf = StrDup(TextByteCount, " "c) + BeginStr + s + StrDup(TextByteCount, " "c) + EndStr
                                                        ElseIf "01" = strLeft Then
                                                            bmpStringBuf = BeginStr + StrDup(TextByteCount, " "c) + s + EndStr + StrDup(TextByteCount, " "c)
                                                        ElseIf "00" = strLeft Then
                                                            bmpStringBuf = BeginStr + StrDup(TextByteCount, " "c) + s + StrDup(TextByteCount, " "c) + EndStr
                                                        End If
                                                    Else
                                                        bmpStringBuf = BeginStr + s + EndStr
                                                    End If
                                                End If
                                                Select Case DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                                                    Case 90, 270
                                                        If fPicScaleOK = True Then '縦書き
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), fPitch * bmpStringBuf.Substring(0, index).Length * 2.0F, oStringFormat)
                                                            Next
                                                        Else
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, fPitch * P_SJis.GetByteCount(bmpStringBuf.Substring(0, index).ToString), 0, oStringFormat)
                                                            Next
                                                        End If
                                                    Case Else
                                                        If fPicScaleOK = True Then '縦書き
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                strChar = bmpStringBuf.Substring(index, 1)
                                                                g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), fPitch * bmpStringBuf.Substring(0, index).Length * 2.0F, oStringFormat)
                                                            Next
                                                        Else
                                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                                g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, fPitch * P_SJis.GetByteCount(bmpStringBuf.Substring(0, index).ToString), 0, oStringFormat)
                                                            Next
                                                        End If
                                                End Select
                                                oGraphics.DrawImage(bmpWork, 0, 0)
                                                ' The drawn length for centring always uses pitch
                                                ' times byte count, including for vertical text,
                                                ' whose glyphs actually advance two pitches each.
                                                fDrawLen = CInt(DirectCast(dr(PD_IMAGEDATA_PICH), Single) * P_SJis.GetByteCount(bmpStringBuf) / PD_PIXELSMM_X)
                                                Select Case DirectCast(dr(PD_IMAGEDATA_KAKUDO), Integer)
                                                    Case 90
                                                        ' Centring stamps bmp half the leftover length along
                                                        ' the text axis. For example, a box of 100 and a run
                                                        ' of 60 shift it by 20 × PD_PIXELSMM_X. Overflowing
                                                        ' runs are stamped at the origin.
                                                        If fDrawLen > rcBound.Height Then
                                                            rcBound.X = CInt((fDrawLen - rcBound.Height) * 0.5)
                                                            oGraphics.DrawImage(bmp, 0, 0)
                                                        Else
                                                            oGraphics.DrawImage(bmp, 0.0F, (rcBound.Height - fDrawLen) * PD_PIXELSMM_X * 0.5F)
                                                        End If
                                                    Case 270
                                                        If fDrawLen > rcBound.Height Then
                                                            rcBound.X = CInt((fDrawLen - rcBound.Height) * 0.5)
                                                            oGraphics.DrawImage(bmp, 0, 0)
                                                        Else
                                                            oGraphics.DrawImage(bmp, 0.0F, (rcBound.Height - fDrawLen) * PD_PIXELSMM_X * 0.5F * -1.0F)
                                                        End If
                                                    Case 180
                                                        If fDrawLen > rcBound.Width Then
                                                            rcBound.X = CInt((fDrawLen - rcBound.Width) * 0.5)
                                                            oGraphics.DrawImage(bmp, 0, 0)
                                                        Else
                                                            oGraphics.DrawImage(bmp, (rcBound.Width - fDrawLen) * PD_PIXELSMM_X * 0.5F * -1.0F, 0.0F)
                                                        End If
                                                    Case Else
                                                        If fDrawLen > rcBound.Width Then
                                                            rcBound.X = CInt((fDrawLen - rcBound.Width) * 0.5)
                                                            oGraphics.DrawImage(bmp, 0, 0)
                                                        Else
                                                            oGraphics.DrawImage(bmp, (rcBound.Width - fDrawLen) * PD_PIXELSMM_X * 0.5F, 0.0F)
                                                        End If
                                                End Select
                                        End Select
                                    End If

                                    oBitmap = Nothing

                                    g.Clear(Color.White) '//背景を白く塗る。

                                Case VP.OPSET.LineFeed '行折り返し
                                    ' Wrapping works on the full begin + text + end string with no
                                    ' padding. P_i and P_iEnd_i are declared outside this method,
                                    ' so they keep their last values after it returns.
                                    bmpStringBuf = BeginStr + s + EndStr
                                    Dim fLinePos As Single = 0
                                    P_iEnd_i = bmpStringBuf.Length - 1
                                    If 0 = DirectCast(dr(PD_IMAGEDATA_PICH), Single) Then
                                        oStringFormat.Alignment = StringAlignment.Near
                                        g.ScaleTransform(fPicScaleX, fPicScaleY)
                                        Dim strLine As String = Nothing
                                        ' The wrap limit is AUTOWIDTH divided by the scale and by
                                        ' PD_PIXELSMM_X, which puts it in the same scaled units
                                        ' that MeasureString reports through g.
                                        Dim fMaxWidth As Single = DirectCast(dr(PD_IMAGEDATA_AUTOWIDTH), Single) / fScale / PD_PIXELSMM_X
                                        If fPicScaleOK = True Then '縦書き
                                            Select Case iKakudo
                                                Case 90, 270
                                                    ' Vertical wrapping starts in the column at the far
                                                    ' side of the box. Before a glyph would pass the box
                                                    ' end, the Graphics moves back by the wrap step and
                                                    ' rewinds fLinePos to the top. For example, a height
                                                    ' of 100 with a font height of 30 fits 3 glyphs per
                                                    ' column.
                                                    g.TranslateTransform((rcBound.Width - fFontSize) * 1.2F, 0)   '座標変換
                                                    For P_i = 0 To P_iEnd_i
                                                        strChar = bmpStringBuf.Substring(P_i, 1)
                                                        If fLinePos + fFontH > rcBound.Height Then
                                                            g.TranslateTransform(-iTmpAutoColumnH, -fLinePos)
                                                            fLinePos = 0
                                                        End If
                                                        g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                        g.TranslateTransform(0, fFontH)   '座標変換
                                                        fLinePos += fFontH
                                                    Next
                                                Case Else
                                                    g.TranslateTransform((rcBound.Height - fFontSize) * 1.2F, 0)   '座標変換
                                                    For P_i = 0 To P_iEnd_i
                                                        strChar = bmpStringBuf.Substring(P_i, 1)
                                                        If fLinePos + fFontH > rcBound.Width Then
                                                            g.TranslateTransform(-iTmpAutoColumnH, -fLinePos)
                                                            fLinePos = 0
                                                        End If
                                                        g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                        g.TranslateTransform(0, fFontH)   '座標変換
                                                        fLinePos += fFontH
                                                    Next
                                            End Select
                                        Else
                                            For P_i = 0 To P_iEnd_i
                                                ' Each candidate line, meaning the current line plus
                                                ' the next character, is measured. When it exceeds
                                                ' the limit, the line built so far is drawn. The
                                                ' origin then moves by the wrap step, sideways for a
                                                ' vertical font and downward otherwise, and the next
                                                ' line restarts with the ImgAutoBegin text as its
                                                ' prefix.
                                                fLinePos = g.MeasureString(strLine + bmpStringBuf.Substring(P_i, 1).ToString, ThisFont, 5000, oStringFormat).Width
                                                If fLinePos > fMaxWidth Then
                                                    g.DrawString(strLine, ThisFont, ThisBrush, 0, 0, oStringFormat)
                                                    If ThisFont.GdiVerticalFont = True Then
                                                        g.TranslateTransform(iTmpAutoColumnH, 0)
                                                    Else
                                                        g.TranslateTransform(0, iTmpAutoColumnH)
                                                    End If
                                                    strLine = dr("ImgAutoBegin").ToString
                                                End If
                                                strLine += bmpStringBuf.Substring(P_i, 1)
                                            Next
                                            ' The final partial line is drawn after the loop,
                                            ' because the loop draws a line only when the next
                                            ' character overflows it.
                                            g.DrawString(strLine, ThisFont, ThisBrush, 0, 0, oStringFormat)
                                        End If
                                    Else
                                        Dim iLineCount As Integer = 0
                                        ' With a pitch, the limit is the raw AUTOWIDTH. The line
                                        ' width is also built from the raw pitch times bytes, so
                                        ' both sides are in the same units and no scale division
                                        ' is needed.
                                        Dim fMaxWidth As Single = DirectCast(dr(PD_IMAGEDATA_AUTOWIDTH), Single)
                                        fPitch = DirectCast(dr(PD_IMAGEDATA_PICH), Single) / fScale / PD_PIXELSMM_X
                                        oStringFormat.Alignment = StringAlignment.Near
                                        g.ScaleTransform(fPicScaleX, fPicScaleY)
                                        Dim strLine As String = Nothing
                                        Dim fLineWidth As Single = 0
                                        Dim fLineTop As Single = 0
                                        If fPicScaleOK = True Then '縦書き
                                            Select Case iKakudo
                                                Case 90, 270
                                                    g.TranslateTransform((rcBound.Width - fFontSize) * 1.2F, 0)   '座標変換
                                                    For P_i = 0 To P_iEnd_i
                                                        strChar = bmpStringBuf.Substring(P_i, 1)
                                                        If fLinePos + fFontH > rcBound.Height Then
                                                            g.TranslateTransform(-iTmpAutoColumnH, -fLinePos)
                                                            fLinePos = 0
                                                        End If
                                                        g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                        ' Vertical pitch wrapping advances twice the pitch
                                                        ' per glyph. The overflow test still uses the font
                                                        ' height, so a column breaks when one more glyph's
                                                        ' height would not fit.
                                                        g.TranslateTransform(0, fPitch * 2.0F)   '座標変換
                                                        fLinePos += fPitch * 2.0F
                                                    Next
                                                Case Else
                                                    g.TranslateTransform((rcBound.Height - fFontSize) * 1.2F, 0)   '座標変換
                                                    For P_i = 0 To P_iEnd_i
                                                        strChar = bmpStringBuf.Substring(P_i, 1)
                                                        If fLinePos + fFontH > rcBound.Width Then
                                                            g.TranslateTransform(-iTmpAutoColumnH, -fLinePos)
                                                            fLinePos = 0
                                                        End If
                                                        g.DrawString(strChar, ThisFont, ThisBrush, SDrawMoveX(g, ThisFont, fFontSize, strChar, True), 0)
                                                        g.TranslateTransform(0, fPitch * 2.0F)   '座標変換
                                                        fLinePos += fPitch * 2.0F
                                                    Next
                                            End Select
                                        Else
                                            For index As Integer = 0 To bmpStringBuf.Length - 1
                                                ' The line width is the P_SJis byte count of the
                                                ' line so far plus the next character, times the
                                                ' pitch. For example, with a pitch of 2 and an
                                                ' AUTOWIDTH of 10, five bytes fit and the sixth
                                                ' starts a new line.
                                                fLineWidth = P_SJis.GetByteCount(strLine + bmpStringBuf.Substring(index, 1)) * DirectCast(dr(PD_IMAGEDATA_PICH), Single)
                                                If fLineWidth > fMaxWidth Then
                                                    fLineWidth = 0
                                                    If ThisFont.GdiVerticalFont = True Then
                                                        g.TranslateTransform(iTmpAutoColumnH, 0)
                                                    Else
                                                        g.TranslateTransform(0, iTmpAutoColumnH)
                                                    End If
                                                    ' On a wrap, the continuation prefix from
                                                    ' ImgAutoBegin is drawn at its own pitch positions
                                                    ' before the character that caused the break.
                                                    strLine = dr("ImgAutoBegin").ToString
                                                    For iBegin As Integer = 0 To strLine.Length - 1
                                                        g.DrawString(strLine.Substring(iBegin, 1), ThisFont, ThisBrush, P_SJis.GetByteCount(strLine.Substring(0, iBegin)) * fPitch, 0, oStringFormat)
                                                    Next
                                                End If
                                                strLine += bmpStringBuf.Substring(index, 1)
                                                ' Each character's x comes from the byte count of the current line
                                                ' before it, so continuation lines start after their prefix.
                                                g.DrawString(bmpStringBuf.Substring(index, 1), ThisFont, ThisBrush, (P_SJis.GetByteCount(strLine) - P_SJis.GetByteCount(bmpStringBuf.Substring(index, 1))) * fPitch, 0, oStringFormat)
                                            Next
                                        End If
                                    End If
                                    ' As in the other modes, the background copy goes first and
                                    ' the text bitmap is stamped over it at the item origin.
                                    oGraphics.DrawImage(bmpWork, 0, 0)
                                    oGraphics.DrawImage(bmp, 0, 0)

                                    oBitmap = Nothing

                                    g.Clear(Color.White) '//背景を白く塗る。
                                Case Else
                            End Select
#End Region

                            ' The brush is always created here and freed here. The font is freed
                            ' only when it is the vertical-font copy built above; the row's Font
                            ' must stay usable for the next preview.
                            ThisBrush.Dispose()
                            If fPicScaleOK = True Then ThisFont.Dispose()
                        End If

                        oGraphics.ScaleTransform(1, 1) 'Graphics(拡大/縮小)
                        oGraphics.RotateTransform(0) 'Graphics(回転)
                        ' ResetTransform returns the canvas to identity, so the next item's
                        ' translation starts from the canvas origin instead of piling onto this
                        ' one.
                        oGraphics.ResetTransform() 'Graphics(変換を初期化)
                    End If

            End Select
            '----------------------------------------

#Region "方眼・枠を表示"

            ' The frame colour follows the type ID. Graphic items get a transparent frame, so
            ' nothing visible is drawn around them, and unlisted IDs get black.
            Dim lColor As Color
            Select Case iTmpCtlID
                Case 0 : lColor = PD_PRINTIMAGE_COLOR_LABEL         '備考
                Case 1 : lColor = PD_PRINTIMAGE_COLOR_KIHON         '罫線
                Case 2 : lColor = PD_PRINTIMAGE_COLOR_LINES         '下線
                Case 3 : lColor = PD_PRINTIMAGE_COLOR_DA            'DA
                Case 4 : lColor = PD_PRINTIMAGE_COLOR_MEMO          'memo
                Case 5, 8 : lColor = PD_PRINTIMAGE_COLOR_CONST         '印刷時固定文字,レイアウト時固定文字
                Case 21 To 29 : lColor = PD_PRINTIMAGE_COLOR_OUTSIDE       '外装関連
                Case VP.CtlID.Graphic : lColor = System.Drawing.Color.Transparent
                Case Else : lColor = System.Drawing.Color.Black
            End Select
            '----------------------------------------
            '方眼・枠を表示
            Dim iPenWidth As Single = 0.5!
            ' Pen width in millimetres. Locked items get 0.7 when selected and 0.9 otherwise.
            ' Unlocked items get 0.53 or 0.7 only when S_LISTSETTING is not True and the section
            ' is 1. Every other case keeps 0.5.
            If DirectCast(dr(PD_IMAGEDATA_LOCK), Boolean) = True Then 'ロック
                If DirectCast(dr(PD_IMAGEDATAwCtlSelect), Boolean) = True Then
                    iPenWidth = 0.7!    'ペン太さ
                Else
                    iPenWidth = 0.9!    'ペン太さ
                End If
            Else
                If S_LISTSETTING <> True Then
                    If DirectCast(dr(PD_IMAGEDATA_SECTION), Integer) = 1 Then '選択可
                        If DirectCast(dr(PD_IMAGEDATAwCtlSelect), Boolean) = True Then
                            iPenWidth = 0.53!   'ペン太さ
                        Else
                            iPenWidth = 0.7!    'ペン太さ
                        End If
                    End If
                End If
            End If

            Dim Pen01 As New Drawing.Pen(lColor, iPenWidth)
            Pen01.DashCap = Drawing2D.DashCap.Round
            ' Selected items get a solid frame. All others get a custom dash, and a Pen's dash
            ' pattern is measured in multiples of its width. For example, at 0.7 the pattern gives
            ' 0.35 drawn and 0.7 blank.
            If DirectCast(dr(PD_IMAGEDATAwCtlSelect), Boolean) = True Then
                Pen01.DashStyle = Drawing2D.DashStyle.Solid '▲枠　実線
            Else
                Pen01.DashPattern = New Single() {0.5!, 1.0!}
                Pen01.DashStyle = Drawing2D.DashStyle.Custom
            End If
            Select Case iTmpCtlID
                Case VP.CtlID.Image, VP.CtlID.Freename 'イメージかフリー枠なら
                    ' Image and free-frame frames use the stored position without the paper
                    ' margin. All other items add the margin, matching where their content was
                    ' drawn.
                    posX = DirectCast(dr(PD_IMAGEDATA_LEFT), Single) * S_RATE
                    posY = DirectCast(dr(PD_IMAGEDATA_TOP), Single) * S_RATE
                Case Else
                    posX = (S_PAPERMARGIN_LEFT + DirectCast(dr(PD_IMAGEDATA_LEFT), Single)) * S_RATE
                    posY = (S_PAPERMARGIN_TOP + DirectCast(dr(PD_IMAGEDATA_TOP), Single)) * S_RATE
            End Select

            oGraphics.DrawRectangle(Pen01, posX, posY, DirectCast(dr(PD_IMAGEDATA_WIDTH), Single) * S_RATE, DirectCast(dr(PD_IMAGEDATA_HEIGHT), Single) * S_RATE) '罫線
            Pen01.Dispose()
            ' The flags are cleared so that the NoClip set for horizontal text does not carry into
            ' the next item's DrawString calls.
            oStringFormat.FormatFlags = Nothing
            oGraphics.ScaleTransform(1, 1) 'Graphics(拡大/縮小)
            oGraphics.RotateTransform(0) 'Graphics(回転)
            oGraphics.ResetTransform() 'Graphics(変換を初期化)

#End Region
            ' The per-item surface, its Graphics and the background copy are released here.
            g.Dispose()
            ' The scratch bitmaps are created for every item that passes the size checks, so
            ' freeing them in every iteration keeps the number of live bitmaps to one set.
            bmp.Dispose()
            bmpWork.Dispose()
        Next iCnt

        '表示
        Try
            Dim oldImage As Image = S_MAINPICTUREBOX.Image
            ' The picture box gets a new bitmap copied from the canvas at its own size. The old
            ' image is disposed only after the replacement is assigned, so the control never shows
            ' a disposed image.
            S_MAINPICTUREBOX.Image = New Bitmap(oImage, S_MAINPICTUREBOX.Width, S_MAINPICTUREBOX.Height)

            '前のバッファの破棄
            If Not ((oldImage Is Nothing)) Then oldImage.Dispose()
        Catch ex As Exception
            ' Any failure during the swap is reported with the form name and method name. The
            ' canvas is still released below.
            MsgBox(Me.Name & "/" & "SpictureString" & " Last" & vbCrLf & ex.Message)
        End Try
        ' The canvas and its Graphics are freed last, after their copy has been handed to the
        ' picture box.
        oGraphics.Dispose()
        oImage.Dispose()

    End Sub

    ''' <summary>
    ''' Returns a copy of the font with the given style added and releases the original.
    ''' </summary>
    Private Shared Function SAddPreviewFontStyle(ByVal oFont As Font, ByVal eStyle As FontStyle) As Font
        ' This Font constructor keeps the family and size and applies the combined style. Or-ing
        ' keeps styles added by earlier calls, so chaining Bold then Italic gives both.
        Dim oNewFont As New Font(oFont, oFont.Style Or eStyle)
        ' The incoming font is disposed, so callers must replace their reference with the result
        ' and never pass a font that other code still uses.
        oFont.Dispose()
        Return oNewFont
    End Function

#End Region
#End Region

End Class
