' Renders the layout preview for the form into a new bitmap on S_MAINPICTUREBOX by walking the
' rectangle shapes on S_SHAPECONTAINER and drawing the S_PRINTIMAGE entry whose index each shape's
' Tag holds. Types 11 and 12 draw a picture, taken from a built-in resource or a file, stretched
' or fitted into the element's rectangle and rotated about one of its corners. Every other type is
' text: it is drawn on a scratch bitmap in pixel units, cut out at the shape's pixel size with
' white made transparent, and pasted onto the millimetre-unit page graphics. Text placement comes
' from the alignment code and the character gap, which gives either a measured width or a fixed
' pitch per Shift-JIS byte. Both graphics objects are reset and the scratch bitmap is cleared
' after each element, so no transform or ink carries into the next one.
Partial Public Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

    '''----------------------------------------------------------------------------------------------------------------------------------------------'
    '''     印刷
    '''----------------------------------------------------------------------------------------------------------------------------------------------'
    Private Sub S_RET_PICPRINT()

        'ページ設定の用紙幅（シートに設定する用紙サイズの矩形幅を取得する）
        Dim pNowPaperLeft As Single = 0    'mm単位
        Dim pNowPaperTop As Single = 0     'mm単位
        Dim pNowPaperWidth As Single = 0   'mm単位
        Dim pNowPaperHeight As Single = 0  'mm単位

        Dim pLoopCount As Integer = 0

        Dim pOutputPicTemp As Bitmap
        Dim pOutputPic As Bitmap
        Dim pOutputPicClone As Bitmap = Nothing

        ' Only the paper width and height feed the preview size below; the margins are read again
        ' from S_PAPERMARGIN_LEFT and S_PAPERMARGIN_TOP wherever an element is placed.
        pNowPaperLeft = S_PAPERMARGIN_LEFT
        pNowPaperTop = S_PAPERMARGIN_TOP
        pNowPaperWidth = S_PAPERSIZE_WIDTH
        pNowPaperHeight = S_PAPERSIZE_HEIGHT
        ' The scratch canvas takes the picture box control's size, not the paper size. Every
        ' capture rectangle cut from it later must lie inside these bounds for Bitmap.Clone to
        ' succeed.
        pOutputPicTemp = New Bitmap(S_MAINPICTUREBOX.Width, S_MAINPICTUREBOX.Height)
        Dim g0 As Graphics = Graphics.FromImage(pOutputPicTemp)

        With S_MAINPICTUREBOX
            ' The preview is the paper size plus 50 mm on each axis, converted from millimetres to
            ' pixels with PD_PIXELSMM_X and PD_PIXELSMM_Y and zoomed. A 210 mm wide sheet at zoom 2
            ' gets (260 / PD_PIXELSMM_X) * 2 pixels.
            .Image = New Bitmap(CInt((pNowPaperWidth + 50) / BasConst.PD_PIXELSMM_X * S_RATE), CInt((pNowPaperHeight + 50) / BasConst.PD_PIXELSMM_Y * S_RATE))

        End With
        ' Each element is drawn onto this graphics, so the preview keeps everything composed here
        ' after the scratch objects are disposed at the end.
        Dim g As Graphics = Graphics.FromImage(S_MAINPICTUREBOX.Image)
        Dim ScaleX As Single = 0             'パースに使用する変倍率
        Dim ScaleY As Single = 0             'パースに使用する変倍率
        Dim CharLength As Single = 0
        Dim LedgerHeadX As Single = 0        'パースに使用する補正距離
        Dim LengAdjust As Single = 0         'パースに使用する補正距離
        Dim stringformat As New StringFormat
        Dim FontHeight As Single = 0
        Dim tempStr As String = Nothing
        Dim TempPrnStrings As String = Nothing
        Dim intFEED_SPACE_COUNT As Integer = 0  'フォントサイズに合わせた調整文字数
        Dim strSPACE As String = "00"
        Dim strCharRight As String = ""
        Dim strCharLeft As String = ""
        Dim DataLen As Integer = 0
        Dim i As Integer = 0
        Dim rectclone As Rectangle
        Dim tempRect As RectangleF
        Dim CharSize As SizeF
        Dim LengthCount As Single = 0

        Dim fltExpandX As Single = 1
        Dim fltExpandY As Single = 1
        Dim fltAdjustX As Single
        Dim TempString As String

        ' The scratch canvas works in pixels so that measured text widths can be compared directly
        ' with the shape's pixel width in rectclone. The page works in millimetres so that element
        ' positions stored in mm can be used as they are.
        g0.PageUnit = GraphicsUnit.Pixel
        g.PageUnit = GraphicsUnit.Millimeter

        'コントロールを表示
        For pLoopCount = S_SHAPECONTAINER.Shapes.Count - 1 To 0 Step -1

            ' The loop runs from the last shape down to index 0, so shapes earlier in the
            ' collection are drawn later and end up on top where elements overlap. Shapes other
            ' than RectangleShape are ignored.
            If TypeOf S_SHAPECONTAINER.Shapes(pLoopCount) Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                Dim targetLabel As Microsoft.VisualBasic.PowerPacks.RectangleShape = CType(S_SHAPECONTAINER.Shapes(pLoopCount), Microsoft.VisualBasic.PowerPacks.RectangleShape)

                ' The Tag carries the index into S_PRINTIMAGE. A shape with no Tag or a
                ' non-numeric Tag has no print data and is skipped.
                If targetLabel.Tag Is Nothing Then Continue For
                If Not IsNumeric(targetLabel.Tag.ToString) Then Continue For
                Dim pIndex As Integer = targetLabel.Tag

                ' A shape with zero width or height gives an empty capture region, so there is
                ' nothing to draw for it.
                If targetLabel.Width = 0 OrElse targetLabel.Height = 0 Then Continue For

                ' The capture region always starts at the scratch origin, where every text element
                ' is drawn, and has the shape's pixel size. The right and centre alignments may
                ' later shift its X to keep the visible part of text that is too long.
                rectclone = New Rectangle(0, 0, targetLabel.Width, targetLabel.Height)
                targetLabel = Nothing

                ' With no trimming, DrawString does not cut text with ellipses. Together with
                ' NoClip set later, the full string reaches the scratch canvas, and the capture
                ' rectangle alone decides what is visible.
                stringformat.Trimming = StringTrimming.None

                '図（四角や楕円、矢印など）を描く
                With S_PRINTIMAGE(pIndex)

                    ' Types 11 and 12 are drawn as pictures, and every other type value is drawn
                    ' as text.
                    Select Case .sDATATYPE

                        Case 11, 12

                            ' "MaruBA" and "Discount" select bitmaps embedded in the resources.
                            ' Any other value is used as a file path, and a path that
                            ' BasFile.PF_FILEEXISTS rejects shows the ImageFileNothing placeholder
                            ' instead of failing.
                            Select Case .sIMAGEFILE

                                Case "MaruBA"
                                    pOutputPic = New Bitmap(My.Resources.MaruBA_M)

                                Case "Discount"
                                    pOutputPic = New Bitmap(My.Resources.Discount1)

                                Case Else
                                    If BasFile.PF_FILEEXISTS(.sIMAGEFILE) = False Then
                                        pOutputPic = New Bitmap(My.Resources.ImageFileNothing)
                                    Else
                                        pOutputPic = New Bitmap(.sIMAGEFILE)
                                    End If
                            End Select

                            ' The zoom is applied before the translation. Because GDI+ prepends
                            ' the later transforms, the millimetre offsets below are zoomed too.
                            ' The text branch gets the same result without a scale by multiplying
                            ' its offsets by S_RATE itself.
                            g.ScaleTransform(S_RATE, S_RATE)
                            If .sDATATYPE = 12 OrElse .sDATATYPE = 11 Then                '12=楕円.11=四角
                                ' The origin goes to the rectangle corner that becomes the
                                ' picture's top-left after the rotation. At 90 that is the
                                ' top-right corner: once rotated, the local x axis runs down the
                                ' rectangle and the local y axis runs back to its left edge, so a
                                ' picture drawn at 0,0 covers the rectangle.
                                Select Case .sANGLE
                                    Case 90
                                        g.TranslateTransform((.sRECTLEFT + .sRECTWIDTH), .sRECTTOP)
                                    Case 180
                                        g.TranslateTransform((.sRECTLEFT + .sRECTWIDTH), (.sRECTTOP + .sRECTHEIGHT))
                                    Case 270
                                        g.TranslateTransform(.sRECTLEFT, (.sRECTTOP + .sRECTHEIGHT))
                                    Case Else
                                        g.TranslateTransform(.sRECTLEFT, .sRECTTOP)
                                End Select
                            Else
                                Select Case .sANGLE
                                    Case 90 '反時計回りに90度
                                        g.TranslateTransform((S_PAPERMARGIN_LEFT + .sRECTLEFT + .sRECTWIDTH), (S_PAPERMARGIN_TOP + .sRECTTOP))
                                    Case 180 '反時計回りに180度
                                        g.TranslateTransform((S_PAPERMARGIN_LEFT + .sRECTLEFT + .sRECTWIDTH), (S_PAPERMARGIN_TOP + .sRECTTOP + .sRECTHEIGHT))
                                    Case 270 '反時計回りに270度
                                        g.TranslateTransform((S_PAPERMARGIN_LEFT + .sRECTLEFT), (S_PAPERMARGIN_TOP + .sRECTTOP + .sRECTHEIGHT))
                                    Case Else '0度（普通）
                                        g.TranslateTransform((S_PAPERMARGIN_LEFT + .sRECTLEFT), (S_PAPERMARGIN_TOP + .sRECTTOP))
                                End Select
                            End If


                            ' With sAUTOSET at 1, white pixels in the picture become transparent
                            ' so that whatever lies underneath shows through.
                            If .sAUTOSET = 1 Then
                                pOutputPic.MakeTransparent(Color.White)
                            End If

                            ' The rotation comes after the translation, so the picture turns about
                            ' the chosen corner and not about the page origin.
                            g.RotateTransform(.sANGLE)

                            Select Case .sALIGNMENT
                                ' Codes 4 and 6 stretch the picture to fill the rectangle and
                                ' ignore its aspect ratio. At 90 and 270 the width and height are
                                ' swapped because the rotated local axes run along the other
                                ' sides.
                                Case 4, 6 '拡大（縦横）
                                    Select Case S_PRINTIMAGE(pIndex).sANGLE
                                        Case 90, 270

                                            g.DrawImage(pOutputPic, 0, 0, .sRECTHEIGHT, .sRECTWIDTH)
                                        Case Else

                                            g.DrawImage(pOutputPic, 0, 0, .sRECTWIDTH, .sRECTHEIGHT)
                                    End Select

                                ' Code 5 fits the picture inside the rectangle and keeps its
                                ' aspect ratio. Each ratio compares the rectangle's side with the
                                ' picture's pixel size in mm, and the smaller ratio wins. Example:
                                ' a 40 x 40 mm rectangle with a picture that is 50 x 25 mm gives
                                ' 40/25 = 1.6 and 40/50 = 0.8, so 0.8 is used and the picture is
                                ' drawn at 40 x 20 mm. Any other alignment code draws no picture.
                                Case 5
                                    Select Case .sANGLE

                                        Case 90, 270

                                            If (.sRECTHEIGHT / (pOutputPic.Width * BasConst.PD_PIXELSMM_X)) <= (.sRECTWIDTH / (pOutputPic.Height * BasConst.PD_PIXELSMM_Y)) Then
                                                ScaleX = .sRECTHEIGHT / (pOutputPic.Width * BasConst.PD_PIXELSMM_X)
                                            Else
                                                ScaleX = .sRECTWIDTH / (pOutputPic.Height * BasConst.PD_PIXELSMM_Y)
                                            End If
                                        Case Else
                                            If (.sRECTHEIGHT / (pOutputPic.Height * BasConst.PD_PIXELSMM_X)) <= (.sRECTWIDTH / (pOutputPic.Width * BasConst.PD_PIXELSMM_Y)) Then
                                                ScaleX = .sRECTHEIGHT / (pOutputPic.Height * BasConst.PD_PIXELSMM_X)
                                            Else
                                                ScaleX = .sRECTWIDTH / (pOutputPic.Width * BasConst.PD_PIXELSMM_Y)
                                            End If

                                    End Select

                                    ' The single factor ScaleX scales both sides, which keeps the
                                    ' aspect ratio. Multiplying by PD_PIXELSMM converts the
                                    ' picture's pixel dimensions into millimetres on the page.
                                    g.DrawImage(pOutputPic, 0, 0, pOutputPic.Width * ScaleX * BasConst.PD_PIXELSMM_X, pOutputPic.Height * ScaleX * BasConst.PD_PIXELSMM_Y)
                            End Select

                        Case Else

                            ' A scaling below 1 percent is treated as 100 percent, so ScaleX is
                            ' never zero or negative. ScaleX then stretches only the horizontal
                            ' axis of the text, for example 0.5 at 50 percent.
                            If .sSCALING < 1 Then .sSCALING = 100
                            ScaleX = (.sSCALING * 0.01)

                            Dim CharBrush As Brush = New SolidBrush(.sFONTCOLOR)


                            DataLen = .sLENG

                            g.PageUnit = GraphicsUnit.Millimeter
                            Select Case .sDATATYPE
                                Case 0
                                    If .sCHARGAP = 0 Then
                                        LengAdjust = g.MeasureString(.sTEXT, .sFONT, 5000, stringformat).Width
                                    Else
                                        LengAdjust = .sCHARGAP * BasConst.P_SJis.GetByteCount(.sTEXT)
                                    End If


                                Case Else
                                    If .sCHARGAP = 0 Then
                                        LengAdjust = g.MeasureString(StrDup(.sLENG, "0"c), .sFONT, 5000, stringformat).Width
                                    Else
                                        LengAdjust = .sCHARGAP * .sLENG
                                    End If

                            End Select


                            CharSize = New SizeF(.sRECTWIDTH, .sRECTHEIGHT)

                            Select Case DataLen
                                Case 0
                                    CharLength = CharSize.Width
                                Case Else
                                    CharLength = CInt(CharSize.Width / DataLen)

                            End Select

                            FontHeight = .sFONT.Height * BasConst.PD_PIXELSMM_Y

                            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                            g0.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias


                            stringformat.Trimming = StringTrimming.None

                            ' No scale is set on the page here, so the margin-plus-rectangle
                            ' offset is zoomed by multiplying it by S_RATE. Every capture taken
                            ' below is drawn at 0,0 relative to this origin, or at a right or
                            ' centre offset from it.
                            g.TranslateTransform((S_PAPERMARGIN_LEFT + .sRECTLEFT) * S_RATE, (S_PAPERMARGIN_TOP + .sRECTTOP) * S_RATE)
                            g.TranslateTransform(0, 0)


                            ' A vertical font turns on the vertical, right-to-left layout flags,
                            ' and the scratch rotation is reduced by 90 degrees to make up for the
                            ' vertical direction. The rotation is applied to the scratch graphics
                            ' and not to the page, so the captured bitmap already holds rotated
                            ' text.
                            If .sFONT.GdiVerticalFont = True Then
                                '----------------------------------------------------------------------------------------------------------------------------------
                                stringformat.FormatFlags = StringFormatFlags.DirectionVertical Or StringFormatFlags.DirectionRightToLeft Or StringFormatFlags.NoClip
                                g0.RotateTransform(.sANGLE - 90)
                                '----------------------------------------------------------------------------------------------------------------------------------
                            Else
                                stringformat.FormatFlags = StringFormatFlags.NoClip
                                g0.RotateTransform(.sANGLE)
                            End If

                            tempStr = .sTEXT

                            ' With no character gap, placement comes from the text's measured
                            ' width. With a gap, each character sits at a fixed pitch per
                            ' Shift-JIS byte, in the branch further below.
                            If .sCHARGAP = 0 Then
                                '文字間スペースが未指定の時
                                Select Case .sALIGNMENT
                                    ' Codes 0, 4, 5 and 6 all place the text at the left edge of
                                    ' the element, so the capture simply starts at the scratch
                                    ' origin.
                                    Case 0, 4, 5, 6
                                        '追加のパディングスペースは必須なし

                                        g0.ScaleTransform(ScaleX * S_RATE, 1 * S_RATE)

                                        ' When intFEED_SPACE_COUNT is zero the bare text is drawn.
                                        ' Otherwise the branch builds a padded string around the
                                        ' text.
                                        If intFEED_SPACE_COUNT = 0 Then
                                            '追加スペース不要
                                            g0.DrawString(tempStr, .sFONT, CharBrush, 0, 0, stringformat)
                                            pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)

                                            ' Transparent white lets the page show through around
                                            ' the glyphs. Any white ink, including text drawn in
                                            ' white, disappears as well.
                                            pOutputPicClone.MakeTransparent(Color.White)
                                            g.DrawImage(pOutputPicClone, 0, 0)
                                        Else
                                            '追加スペースあり

                                            TempPrnStrings = strCharLeft & tempStr

                                            ' The second character of strSPACE controls the right
                                            ' bracket. With "1" it goes directly after the text.
                                            ' With anything else the string is padded with spaces
                                            ' to sLENG Shift-JIS bytes before the bracket is
                                            ' added.
                                            If strSPACE.Substring(1, 1) = "1" Then
                                                TempPrnStrings &= strCharRight
                                            Else

                                                If .sLENG > BasConst.P_SJis.GetByteCount(tempStr) Then
                                                    TempPrnStrings &= StrDup(.sLENG - BasConst.P_SJis.GetByteCount(tempStr), " "c) & strCharRight

                                                Else
                                                    TempPrnStrings &= strCharRight
                                                End If

                                            End If
                                            g0.DrawString(TempPrnStrings, .sFONT, CharBrush, 0, 0, stringformat)
                                            pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                            pOutputPicClone.MakeTransparent(Color.White)
                                            g.DrawImage(pOutputPicClone, 0, 0)
                                        End If

                                    Case 1


                                        ' The scale is horizontal stretch times zoom and vertical
                                        ' zoom only. Measured widths must therefore be multiplied
                                        ' by ScaleX * S_RATE, as they are below, to get scratch
                                        ' pixels.
                                        g0.ScaleTransform(ScaleX * S_RATE, 1 * S_RATE)

                                        If intFEED_SPACE_COUNT = 0 Then
                                            '追加パディングスペース不要　FEEDSPACECOUNT＝０　右寄せ時はパディングスペース側に全部文字を描く
                                            g0.DrawString(tempStr, .sFONT, CharBrush, 0, 0, stringformat)

                                            ' MeasureString is not affected by the world scale, so
                                            ' the width is multiplied by ScaleX and S_RATE here to
                                            ' match the pixels actually drawn.
                                            LengthCount = g0.MeasureString(tempStr, .sFONT, 5000).Width * ScaleX * S_RATE
                                            ' When the text is wider than the shape, the capture
                                            ' is shifted right so that the text's right end stays
                                            ' visible. Example: text 300 px wide in a 200 px shape
                                            ' gives X = 100, so pixels 100 to 300 are kept.
                                            If LengthCount > rectclone.Width Then
                                                '指定文字数より長い
                                                rectclone.X = (LengthCount - rectclone.Width)
                                                pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                                pOutputPicClone.MakeTransparent(Color.White)
                                                g.DrawImage(pOutputPicClone, 0, 0)
                                            Else
                                                pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                                pOutputPicClone.MakeTransparent(Color.White)
                                                ' Text that fits is pasted further right by the
                                                ' spare pixels, converted to mm because the page is
                                                ' in millimetres. Example: a 200 px shape and 150 px
                                                ' of text give an offset of 50 * PD_PIXELSMM_X mm.
                                                g.DrawImage(pOutputPicClone, (rectclone.Width - LengthCount) * BasConst.PD_PIXELSMM_X, 0)
                                            End If


                                        Else
                                            '追加パディングスペースあり

                                            TempPrnStrings = tempStr & strCharRight

                                            ' The first character of strSPACE controls the left
                                            ' bracket. With "1" it goes directly before the text.
                                            ' With anything else the spaces that pad the text out
                                            ' to sLENG bytes go between the bracket and the text.
                                            If strSPACE.Substring(0, 1) = "1" Then
                                                TempPrnStrings = strCharLeft & TempPrnStrings
                                            Else

                                                If .sLENG > BasConst.P_SJis.GetByteCount(tempStr) Then
                                                    TempPrnStrings = strCharLeft & StrDup(.sLENG - BasConst.P_SJis.GetByteCount(tempStr), " "c) & TempPrnStrings

                                                Else
                                                    TempPrnStrings = strCharLeft & TempPrnStrings
                                                End If

                                            End If
                                            g0.DrawString(tempStr, .sFONT, CharBrush, 0, 0, stringformat)

                                            LengthCount = g0.MeasureString(tempStr, .sFONT, 5000).Width * ScaleX * S_RATE
                                            If LengthCount > rectclone.Width Then
                                                '指定文字数より長い
                                                rectclone.X = (LengthCount - rectclone.Width)
                                                pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                                pOutputPicClone.MakeTransparent(Color.White)
                                                g.DrawImage(pOutputPicClone, 0, 0)
                                            Else
                                                pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                                pOutputPicClone.MakeTransparent(Color.White)
                                                g.DrawImage(pOutputPicClone, (rectclone.Width - LengthCount) * BasConst.PD_PIXELSMM_X, 0)
                                            End If

                                        End If

                                    Case 2

                                        ' Centre alignment works like the right alignment above,
                                        ' but only half of the overflow or of the spare width is
                                        ' used.
                                        g0.ScaleTransform(ScaleX * S_RATE, 1 * S_RATE)


                                        If intFEED_SPACE_COUNT = 0 Then
                                            '追加スペース不要　FEEDSPACECOUNT＝０
                                            g0.DrawString(tempStr, .sFONT, CharBrush, 0, 0, stringformat)

                                            LengthCount = g0.MeasureString(tempStr, .sFONT, 5000).Width * ScaleX * S_RATE
                                            ' Example: text 260 px wide in a 200 px shape gives X
                                            ' = 30, cutting 30 px from each side so that the
                                            ' middle of the text stays visible.
                                            If LengthCount > rectclone.Width Then
                                                '指定文字数より長い
                                                rectclone.X = (LengthCount - rectclone.Width) * 0.5
                                                pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                                pOutputPicClone.MakeTransparent(Color.White)
                                                g.DrawImage(pOutputPicClone, 0, 0)
                                            Else
                                                pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                                pOutputPicClone.MakeTransparent(Color.White)
                                                g.DrawImage(pOutputPicClone, (rectclone.Width - LengthCount) * 0.5F * BasConst.PD_PIXELSMM_X, 0)
                                            End If

                                        Else
                                            '追加部分あり
                                            If .sLENG > BasConst.P_SJis.GetByteCount(tempStr) + 1 Then
                                                'No46
                                                Select Case strSPACE
                                                    ' Padding is added only when at least two bytes are
                                                    ' spare, and half of the spare bytes go on each
                                                    ' side. Each strSPACE digit set to "1" keeps that
                                                    ' side's bracket next to the text instead of at the
                                                    ' outer edge. Example: sLENG 10 with 3-byte text
                                                    ' gives 7 * 0.5 = 3.5, which CInt rounds to 4 spaces
                                                    ' per side.
                                                    Case "11"
                                                        'No46
                                                        TempPrnStrings = StrDup(CInt((.sLENG - BasConst.P_SJis.GetByteCount(tempStr)) * 0.5), " "c) & strCharLeft & tempStr & strCharRight & StrDup(CInt((.sLENG - BasConst.P_SJis.GetByteCount(tempStr)) * 0.5), " "c)
                                                    Case "10"
                                                        'No46
                                                        TempPrnStrings = StrDup(CInt((.sLENG - BasConst.P_SJis.GetByteCount(tempStr)) * 0.5), " "c) & strCharLeft & tempStr & StrDup(CInt((.sLENG - BasConst.P_SJis.GetByteCount(tempStr)) * 0.5), " "c) & strCharRight
                                                    Case "01"
                                                        'No46
                                                        TempPrnStrings = strCharLeft & StrDup(CInt((.sLENG - BasConst.P_SJis.GetByteCount(tempStr)) * 0.5), " "c) & tempStr & strCharRight & StrDup(CInt((.sLENG - BasConst.P_SJis.GetByteCount(tempStr)) * 0.5), " "c)
                                                    Case "00"
                                                        'No46
                                                        TempPrnStrings = strCharLeft & StrDup(CInt((.sLENG - BasConst.P_SJis.GetByteCount(tempStr)) * 0.5), " "c) & tempStr & StrDup(CInt((.sLENG - BasConst.P_SJis.GetByteCount(tempStr)) * 0.5), " "c) & strCharRight
                                                End Select
                                            Else
                                                ' With fewer than two spare bytes the brackets
                                                ' simply wrap the text, with no padding.
                                                TempPrnStrings = strCharLeft & tempStr & strCharRight
                                            End If

                                            g0.DrawString(TempPrnStrings, .sFONT, CharBrush, 0, 0, stringformat)
                                            ' Here the padded string is the one measured, so the
                                            ' spaces and brackets count toward the width that is
                                            ' centred or cut.
                                            LengthCount = g0.MeasureString(TempPrnStrings, .sFONT, 5000).Width * ScaleX * S_RATE
                                            If LengthCount > rectclone.Width Then
                                                '指定文字数より長い
                                                rectclone.X = (LengthCount - rectclone.Width) * 0.5
                                                pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                                pOutputPicClone.MakeTransparent(Color.White)
                                                g.DrawImage(pOutputPicClone, 0, 0)
                                            Else
                                                pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                                pOutputPicClone.MakeTransparent(Color.White)
                                                g.DrawImage(pOutputPicClone, (rectclone.Width - LengthCount) * 0.5F * BasConst.PD_PIXELSMM_X, 0)
                                            End If

                                        End If

                                    Case 3 '割付

                                        '文字列の長さを取得

                                        g0.ScaleTransform(ScaleX * S_RATE, 1 * S_RATE)
                                        ' Code 3 spreads the characters evenly across the full
                                        ' width of the rectangle. The text is first passed through
                                        ' S_CULCUDSP together with sCALCULATION, and the brackets
                                        ' are then added around it.
                                        TempPrnStrings = strCharLeft & S_CULCUDSP(.sTEXT, .sCALCULATION) & strCharRight


                                        ' TempWidth is the natural width of the whole string. The
                                        ' space left over in the rectangle after this width is
                                        ' what gets shared out between the characters.
                                        Dim TempWidth As Single = BasForm.PF_GETWIDTHMM_STRING(.sFONT, TempPrnStrings, 0)
                                        Dim TempDiff As Single = 0

                                        ' Positions here are in millimetres. The switch changes
                                        ' only the page unit, so the horizontal-stretch-and-zoom
                                        ' world transform set above still applies to them.
                                        g0.PageUnit = GraphicsUnit.Millimeter
                                        ' A single character cannot be spread out, so it is
                                        ' centred in the rectangle instead.
                                        If TempPrnStrings.Length = 1 Then
                                            TempDiff = (.sRECTWIDTH - TempWidth) / 2
                                            For i = 0 To TempPrnStrings.Length - 1
                                                g0.DrawString(TempPrnStrings.Substring(i, 1), .sFONT, CharBrush, TempDiff, 0, stringformat)
                                            Next
                                        Else
                                            ' The spare width is divided by the number of gaps
                                            ' between characters, and each character gets the
                                            ' average width. Example: a 50 mm rectangle holding 4
                                            ' characters with a total width of 20 mm gives a 10 mm
                                            ' gap and 5 mm per character, so x = 0, 15, 30 and 45,
                                            ' and the last character ends at 50 mm.
                                            TempDiff = (.sRECTWIDTH - TempWidth) / (TempPrnStrings.Length - 1)
                                            TempWidth = TempWidth / TempPrnStrings.Length
                                            For i = 0 To TempPrnStrings.Length - 1
                                                g0.DrawString(TempPrnStrings.Substring(i, 1), .sFONT, CharBrush, TempPrnStrings.Substring(0, i).Length * TempDiff + TempWidth * i, 0, stringformat)
                                                Debug.Print(TempPrnStrings.Substring(0, i).Length * TempDiff + TempWidth * i)
                                            Next
                                        End If
                                        ' The scratch graphics goes back to pixels so that the
                                        ' next element's measurements and the capture stay in
                                        ' pixel terms.
                                        g0.PageUnit = GraphicsUnit.Pixel

                                        ' The capture is always taken from X 0 here, because the
                                        ' characters were placed across the rectangle's width and
                                        ' no shift is needed.
                                        pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                        pOutputPicClone.MakeTransparent(Color.White)

                                        g.DrawImage(pOutputPicClone, 0, 0)
                                End Select

                                pOutputPicClone = Nothing

                                ' The scratch canvas is shared by every text element. Clearing it
                                ' to white stops this element's glyphs from appearing inside the
                                ' next element's capture.
                                g0.Clear(Color.White)
                            Else
                                '-------------------------------------------------------------------------------------------------------------------------
                                '文字間スペース間指定時
                                '-------------------------------------------------------------------------------------------------------------------------


                                Select Case .sALIGNMENT
                                    Case 0

                                        g0.ScaleTransform(ScaleX * S_RATE, 1 * S_RATE)

                                        TempPrnStrings = strCharLeft & tempStr & strCharRight
                                        ' The gap is divided by ScaleX so that the horizontal
                                        ' stretch does not widen the character pitch as well.
                                        fltAdjustX = .sCHARGAP / ScaleX * S_RATE

                                        g0.PageUnit = GraphicsUnit.Millimeter

                                        For i = 0 To TempPrnStrings.Length - 1
                                            ' Each character starts at the pitch times the
                                            ' Shift-JIS byte count of the text before it, so a
                                            ' full-width character uses two pitches. Example: for
                                            ' "A", then a kanji, then "B", the x positions are 0,
                                            ' 1 and 3 pitches.
                                            g0.DrawString(TempPrnStrings.Substring(i, 1), .sFONT, CharBrush, fltAdjustX * BasConst.P_SJis.GetByteCount(TempPrnStrings.Substring(0, i)), 0, stringformat)
                                        Next
                                        g0.PageUnit = GraphicsUnit.Pixel

                                        pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                        pOutputPicClone.MakeTransparent(Color.White)

                                        g.DrawImage(pOutputPicClone, 0, 0)


                                    Case 1


                                        TempPrnStrings = strCharLeft & tempStr & strCharRight

                                        g0.ScaleTransform(ScaleX * S_RATE, 1 * S_RATE)

                                        fltAdjustX = .sCHARGAP / ScaleX * S_RATE
                                        g0.PageUnit = GraphicsUnit.Millimeter

                                        For i = 0 To TempPrnStrings.Length - 1
                                            g0.DrawString(TempPrnStrings.Substring(i, 1), .sFONT, CharBrush, fltAdjustX * BasConst.P_SJis.GetByteCount(TempPrnStrings.Substring(0, i)), 0, stringformat)
                                        Next
                                        g0.PageUnit = GraphicsUnit.Pixel

                                        ' The width comes from the fixed pitch, the gap in mm
                                        ' times the byte count, converted to pixels and zoomed,
                                        ' and not from measuring. Example: a 2 mm gap over 10
                                        ' bytes is 20 mm, which is 20 / PD_PIXELSMM_X pixels
                                        ' before zoom.
                                        LengthCount = CInt(.sCHARGAP * BasConst.P_SJis.GetByteCount(TempPrnStrings) / BasConst.PD_PIXELSMM_X) * S_RATE
                                        ' The overflow cut and the right shift follow the same
                                        ' rule as the measured right alignment, but use the
                                        ' fixed-pitch width.
                                        If LengthCount > rectclone.Width Then
                                            '指定文字数より長い
                                            rectclone.X = (LengthCount - rectclone.Width)
                                            pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                            pOutputPicClone.MakeTransparent(Color.White)
                                            g.DrawImage(pOutputPicClone, 0, 0)
                                        Else
                                            pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                            pOutputPicClone.MakeTransparent(Color.White)
                                            g.DrawImage(pOutputPicClone, (rectclone.Width - LengthCount) * BasConst.PD_PIXELSMM_X, 0)
                                        End If


                                    Case 2


                                        TempPrnStrings = strCharLeft & tempStr & strCharRight

                                        ' The characters are placed the same way as in code 0.
                                        ' Only the capture position differs, using half of the
                                        ' overflow or of the spare width to centre the text.
                                        g0.ScaleTransform(ScaleX * S_RATE, 1 * S_RATE)

                                        g0.PageUnit = GraphicsUnit.Millimeter

                                        fltAdjustX = .sCHARGAP / ScaleX * S_RATE
                                        For i = 0 To TempPrnStrings.Length - 1
                                            g0.DrawString(TempPrnStrings.Substring(i, 1), .sFONT, CharBrush, fltAdjustX * BasConst.P_SJis.GetByteCount(TempPrnStrings.Substring(0, i)), 0, stringformat)
                                        Next
                                        g0.PageUnit = GraphicsUnit.Pixel

                                        ' The width is computed as for the right alignment: pitch
                                        ' times bytes, converted to pixels and zoomed.
                                        LengthCount = CInt(.sCHARGAP * BasConst.P_SJis.GetByteCount(TempPrnStrings) / BasConst.PD_PIXELSMM_X) * S_RATE
                                        ' Example: a 240 px pitch width in a 200 px shape gives X
                                        ' = 20, so 20 px are cut from each end.
                                        If LengthCount > rectclone.Width Then
                                            '指定文字数より長い
                                            rectclone.X = (LengthCount - rectclone.Width) * 0.5
                                            pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                            pOutputPicClone.MakeTransparent(Color.White)
                                            g.DrawImage(pOutputPicClone, 0, 0)
                                        Else
                                            pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                            pOutputPicClone.MakeTransparent(Color.White)
                                            g.DrawImage(pOutputPicClone, (rectclone.Width - LengthCount) * 0.5F * BasConst.PD_PIXELSMM_X, 0)
                                        End If


                                    Case 3 '割付

                                        '文字列の長さを取得

                                        g0.ScaleTransform(ScaleX * S_RATE, 1 * S_RATE)
                                        ' The characters are spread out exactly as in the code 3
                                        ' branch above. In this branch the character gap does not
                                        ' affect the layout.
                                        TempPrnStrings = strCharLeft & S_CULCUDSP(.sTEXT, .sCALCULATION) & strCharRight


                                        Dim TempWidth As Single = BasForm.PF_GETWIDTHMM_STRING(.sFONT, TempPrnStrings, 0)
                                        Dim TempDiff As Single = 0

                                        g0.PageUnit = GraphicsUnit.Millimeter
                                        If TempPrnStrings.Length = 1 Then
                                            TempDiff = (.sRECTWIDTH - TempWidth) / 2
                                            For i = 0 To TempPrnStrings.Length - 1
                                                g0.DrawString(TempPrnStrings.Substring(i, 1), .sFONT, CharBrush, TempDiff, 0, stringformat)
                                            Next
                                        Else
                                            TempDiff = (.sRECTWIDTH - TempWidth) / (TempPrnStrings.Length - 1)
                                            TempWidth = TempWidth / TempPrnStrings.Length
                                            For i = 0 To TempPrnStrings.Length - 1
                                                g0.DrawString(TempPrnStrings.Substring(i, 1), .sFONT, CharBrush, TempPrnStrings.Substring(0, i).Length * TempDiff + TempWidth * i, 0, stringformat)
                                            Next

                                        End If

                                        g0.PageUnit = GraphicsUnit.Pixel
                                        pOutputPicClone = pOutputPicTemp.Clone(rectclone, pOutputPicTemp.PixelFormat)
                                        pOutputPicClone.MakeTransparent(Color.White)

                                        g.DrawImage(pOutputPicClone, 0, 0)
                                End Select

                                pOutputPicClone = Nothing

                                ' Clearing here too leaves the shared scratch canvas blank before
                                ' the next shape is drawn.
                                g0.Clear(Color.White)

                            End If
                            g.ScaleTransform(1, 1)
                            g.RotateTransform(0)
                            ' Only ResetTransform matters on these lines; a scale of 1 and a
                            ' rotation of 0 leave the matrix unchanged. The reset puts the page
                            ' origin back before the next element applies its own offset.
                            g.ResetTransform()

                    End Select

                End With
                ' Setting the flags to zero removes the vertical and NoClip flags. Without this,
                ' an element in a vertical font would turn the next element vertical as well.
                stringformat.FormatFlags = Nothing

                g.ScaleTransform(1, 1)
                g.RotateTransform(0)
                ' The picture branch never resets the page inside its Select, so this reset
                ' removes its zoom, offset and rotation before the next shape.
                g.ResetTransform()

                g0.ScaleTransform(1 / fltExpandX, 1 / fltExpandY)
                g0.RotateTransform(0)
                ' The scratch rotation and scale are composed onto whatever is already set, so
                ' without this reset every element would inherit the turns and stretches of all
                ' earlier ones.
                g0.ResetTransform()
            End If

        Next

        ' Disposing releases the two graphics objects and the scratch bitmap, while the composed
        ' preview stays on S_MAINPICTUREBOX.Image. Any exception raised during disposal is
        ' ignored.
        Try
            g.Dispose()
            g0.Dispose()
            pOutputPicTemp.Dispose()
        Catch ex As Exception

        End Try

    End Sub


End Class
