' Draws the image section of a layout onto a print Graphics, one DataRow at a time: a bitmap
' picture, a line, rectangle or ellipse shape, or a barcode. Each routine reads position and size
' from the row's image-data columns and, for most items, adds the S_PAPERMARGIN_LEFT and
' S_PAPERMARGIN_TOP offsets held elsewhere in the form. The picture routine moves and rotates the
' Graphics itself. The barcode routine renders through a BarCodeControl built from the printer DPI
' fields and many Img-prefixed columns. Each routine ends with ResetTransform, so the caller's
' shared Graphics is left untransformed for the next item.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports AdvanceSoftware.VBBarCode4
Imports System.Drawing.Imaging

Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    '印刷用変数

    ''' <summary>
    ''' 印字　イメージの部　写真を印字する
    ''' </summary>
    ''' <param name="grpwrk">グラフィック変数</param>
    ''' <param name="row">イメージデータ</param>
    Private Sub S_PICTURE_IMAGE(ByVal grpwrk As Drawing.Graphics,
                                ByVal row As DataRow)
        ' Every branch of the Select below creates a new Bitmap that this method owns; it is
        ' disposed near the end, after drawing.
        Dim bmp As Drawing.Bitmap
        ' Scale factor used only by align mode 5; it relates bitmap pixels to drawing units
        ' through the PD_PIXELSMM constants.
        Dim r As Single = 0

        Dim IMAGE_x, IMAGE_y, IMAGE_width, IMAGE_height, IMAGE_kakudo As Single

        ' Picks the bitmap source: two fixed names map to embedded resources and anything else is
        ' treated as a file path. A path that PF_FILEEXISTS rejects falls back to the
        ' ImageFileNothing resource, so a placeholder is printed instead of the load throwing.
        Select Case (row(BasConst.PD_IMAGEDATA_BITMAPFILE).ToString)
            Case "MaruBA"
                bmp = New Bitmap(My.Resources.MaruBA_M)
            Case "Discount"
                bmp = New Bitmap(My.Resources.Discount1)
            Case Else
                If Not BasFile.PF_FILEEXISTS(row(BasConst.PD_IMAGEDATA_BITMAPFILE).ToString) Then
                    '登録されていない場合はデフォルトの画像を使用する
                    bmp = New Bitmap(My.Resources.ImageFileNothing)
                Else
                    bmp = New Bitmap(row(BasConst.PD_IMAGEDATA_BITMAPFILE).ToString)
                End If
        End Select


        ' Left, top, width and height of the target box; the rotation cases below treat this box
        ' as the final on-page area whatever the angle.
        IMAGE_x = CSng(row(BasConst.PD_IMAGEDATA_LEFT))
        IMAGE_y = CSng(row(BasConst.PD_IMAGEDATA_TOP))
        IMAGE_width = CSng(row(BasConst.PD_IMAGEDATA_WIDTH))
        IMAGE_height = CSng(row(BasConst.PD_IMAGEDATA_HEIGHT))
        ' The angle goes through CInt, so it is a whole number and the cases below can match 90,
        ' 180 and 270 exactly. Any other angle only translates to the box's top-left and is then
        ' rotated by that value.
        IMAGE_kakudo = CInt(row(BasConst.PD_IMAGEDATA_KAKUDO))

        '回転
        If (CInt(row(BasConst.PD_IMAGEDATA_TYPE)) = 12 OrElse
            CInt(row(BasConst.PD_IMAGEDATA_TYPE)) = 11) Then
            '任意枠は直接上左を指定
            'なんて仕打ち
            '縦にすると上左が逆になる・・
            Select Case IMAGE_kakudo
                ' Types 11 and 12 use the stored coordinates as they are, while every other type
                ' adds the paper margins in the second Select. In both, the origin moves to the
                ' corner that becomes the image's top-left after rotation, because RotateTransform
                ' turns drawing clockwise about that origin. Example: a box at x=10, y=20 with
                ' w=30, h=40 at 90 degrees translates to (40, 20). The image is then drawn 40 long
                ' along rotated x (down the page to y=60) and 30 along rotated y (leftward to
                ' x=10), filling the box.
                Case 90
                    grpwrk.TranslateTransform(IMAGE_x + IMAGE_width, IMAGE_y)
                Case 180
                    ' At 180 degrees both axes are reversed, so the origin goes to the
                    ' bottom-right corner.
                    grpwrk.TranslateTransform(IMAGE_x + IMAGE_width, IMAGE_y + IMAGE_height)
                Case 270
                    ' At 270 degrees rotated x points up the page, so the origin is the
                    ' bottom-left corner.
                    grpwrk.TranslateTransform(IMAGE_x, IMAGE_y + IMAGE_height)
                Case Else
                    grpwrk.TranslateTransform(IMAGE_x, IMAGE_y)
            End Select
        Else
            Select Case IMAGE_kakudo
                Case 90
                    ' Same corner choices as above, shifted by the paper margins so these types
                    ' are placed relative to the printable area.
                    grpwrk.TranslateTransform((S_PAPERMARGIN_LEFT + IMAGE_x) + IMAGE_width, S_PAPERMARGIN_TOP + IMAGE_y)
                Case 180
                    grpwrk.TranslateTransform((S_PAPERMARGIN_LEFT + IMAGE_x) + IMAGE_width, (S_PAPERMARGIN_TOP + IMAGE_y) + IMAGE_height)
                Case 270
                    grpwrk.TranslateTransform(S_PAPERMARGIN_LEFT + IMAGE_x, (S_PAPERMARGIN_TOP + IMAGE_y) + IMAGE_height)
                Case Else
                    grpwrk.TranslateTransform(S_PAPERMARGIN_LEFT + IMAGE_x, S_PAPERMARGIN_TOP + IMAGE_y)
            End Select
        End If

        '背景色を透過にする
        If CByte(row(BasConst.PD_IMAGEDATA_AUTOSET)) = 1 Then
            ' When the AUTOSET flag is 1, pure white pixels become transparent so earlier drawing
            ' shows through; any other value keeps white opaque.
            bmp.MakeTransparent(Color.White)
        End If

        ' Applied after the translation: with the default prepend order, drawing coordinates are
        ' rotated first and then moved to the chosen corner. The corner choices above depend on
        ' this order.
        grpwrk.RotateTransform(IMAGE_kakudo)

        ' Alignments 4 and 6 stretch the bitmap to the full box, and 5 fits it inside while
        ' keeping its aspect ratio and centring it. Any other value draws nothing, though the
        ' transforms are still reset below.
        Select Case CByte(row(BasConst.PD_IMAGEDATA_ALIGN))
            Case 4, 6 'そのまま
                Select Case IMAGE_kakudo
                    Case 90, 270
                        ' At 90 or 270 degrees the rotated x axis runs along the box's height, so
                        ' width and height are passed swapped.
                        grpwrk.DrawImage(bmp, 0, 0, IMAGE_height, IMAGE_width)
                    Case Else
                        grpwrk.DrawImage(bmp, 0, 0, IMAGE_width, IMAGE_height)
                End Select

            Case 5 '展開
                Dim hyoujiX As Single
                Dim hyoujiY As Single
                Dim sc_x As Double = 0
                Dim sc_y As Double = 0
                Select Case IMAGE_kakudo
                    Case 90, 270
                        ' r is the smaller of the two ratios of box side to (bitmap side × pixel
                        ' factor), so the scaled bitmap fits inside the box on both axes. At
                        ' 90/270 the bitmap width lies along the box height, hence Width is paired
                        ' with IMAGE_height.
                        sc_x = 1 / (bmp.Width * BasConst.PD_PIXELSMM_X)
                        sc_y = 1 / (bmp.Height * BasConst.PD_PIXELSMM_Y)
                        If ((IMAGE_height * sc_x) <= (IMAGE_width * sc_y)) Then
                            r = CSng(IMAGE_height * sc_x)
                        Else
                            r = CSng(IMAGE_width * sc_y)
                        End If
                    Case Else
                        ' Unrotated case. With equal X and Y pixel factors p, a 200×100 bitmap in
                        ' a 50×50 box gives r·p = min(50/100, 50/200) = 0.25, so the drawn size
                        ' below is 50×25.
                        sc_x = 1 / (bmp.Height * BasConst.PD_PIXELSMM_X)
                        sc_y = 1 / (bmp.Width * BasConst.PD_PIXELSMM_Y)
                        If ((IMAGE_height * sc_x) <= (IMAGE_width * sc_y)) Then
                            r = CSng(IMAGE_height * sc_x)
                        Else
                            r = CSng(IMAGE_width * sc_y)
                        End If
                End Select


                ' Drawn size in the box's units: one side equals the box side that limited r, and
                ' the other is smaller or equal.
                hyoujiX = bmp.Width * r * BasConst.PD_PIXELSMM_X
                hyoujiY = bmp.Height * r * BasConst.PD_PIXELSMM_Y

                Select Case IMAGE_kakudo
                    Case 90, 270
                        ' Centres the fitted image by splitting the leftover space equally. This
                        ' translation is in rotated coordinates, so at 90/270 hyoujiX is paired
                        ' with the box height. In the 50×25 example the offset is (0, 12.5).
                        grpwrk.TranslateTransform((IMAGE_height - hyoujiX) * 0.5!, (IMAGE_width - hyoujiY) * 0.5!)
                    Case Else
                        grpwrk.TranslateTransform((IMAGE_width - hyoujiX) * 0.5!, (IMAGE_height - hyoujiY) * 0.5!)
                End Select

                grpwrk.DrawImage(bmp, 0, 0, hyoujiX, hyoujiY)

        End Select

        ' The bitmap is released before the transforms are cleared; nothing after this point uses
        ' it.
        bmp.Dispose()
        grpwrk.RotateTransform(0)
        grpwrk.ScaleTransform(1, 1)
        ' ResetTransform restores the identity matrix, so the next draw on this shared Graphics
        ' starts from plain page coordinates.
        grpwrk.ResetTransform()
    End Sub

    ''' <summary>
    ''' 印字　イメージの部　加工を印字する
    ''' </summary>
    ''' <param name="grpwrk">グラフィック変数</param>
    Private Sub S_PICTURE_GRAPHIC(ByVal grpwrk As Drawing.Graphics,
                                    ByVal row As DataRow)
        Dim GRA_PENSIZE As Single = 0
        Dim GRA_X As Single = 0
        Dim GRA_Y As Single = 0

        ' Pen width in drawing units; it also sets how far the fills below are inset.
        GRA_PENSIZE = CSng(row(BasConst.PD_IMAGEDATA_GRAPHICLINE))
        ' The outline colour comes from an ARGB integer column, while the fill brush casts the
        ' font-colour column directly to Color, so that column must hold a Color value.
        Dim pen As New Pen(Color.FromArgb(CInt(row("ImgGraphicColor"))), GRA_PENSIZE)
        Dim brush As New SolidBrush(CType(row(BasConst.PD_IMAGEDATAwFontColor), Color))

        ' Shapes use the stored coordinates as they are, with no paper margin added and no
        ' rotation.
        GRA_X = CSng(row(BasConst.PD_IMAGEDATA_LEFT))
        GRA_Y = CSng(row(BasConst.PD_IMAGEDATA_TOP))

        ' Graphic type 0 is a line, 1 a rectangle and 2 an ellipse; other values draw nothing.
        Select Case CByte(row(BasConst.PD_IMAGEDATA_GRAPHICTYPE))
            Case 0 '線
                ' Slope picks a line inside the width×height box: 2 runs horizontally along the
                ' top and 3 vertically down the left edge. 1 runs from bottom-left to top-right,
                ' and any other value from top-left to bottom-right.
                Select Case CByte(row(BasConst.PD_IMAGEDATA_GRAPHICSLOPE))
                    Case 2 '→
                        grpwrk.DrawLine(pen, GRA_X, GRA_Y, GRA_X + CSng(row(BasConst.PD_IMAGEDATA_WIDTH)), GRA_Y)
                    Case 3 '↓
                        grpwrk.DrawLine(pen, GRA_X, GRA_Y, GRA_X, GRA_Y + CSng(row(BasConst.PD_IMAGEDATA_HEIGHT)))
                    Case Else
                        If CByte(row(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 1 Then '↗
                            grpwrk.DrawLine(pen, GRA_X, GRA_Y + CSng(row(BasConst.PD_IMAGEDATA_HEIGHT)), GRA_X + CSng(row(BasConst.PD_IMAGEDATA_WIDTH)), GRA_Y)
                        Else
                            grpwrk.DrawLine(pen, GRA_X, GRA_Y, GRA_X + CSng(row(BasConst.PD_IMAGEDATA_WIDTH)), GRA_Y + CSng(row(BasConst.PD_IMAGEDATA_HEIGHT)))
                        End If
                End Select
            Case 1 '四角
                grpwrk.DrawRectangle(pen, GRA_X, GRA_Y, CSng(row(BasConst.PD_IMAGEDATA_WIDTH)), CSng(row(BasConst.PD_IMAGEDATA_HEIGHT)))
                If CByte(row("ImgGraphicFill")) = 1 Then
                    ' The fill is inset by half the pen width on each side, so it stays inside the
                    ' stroke's centreline. Example: pen 2 and box (10, 10, 100, 50) give a fill at
                    ' (11, 11) sized 98×48.
                    grpwrk.FillRectangle(brush, GRA_X + CSng(row(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * 0.5!,
                                                GRA_Y + CSng(row(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * 0.5!,
                                                CSng(row(BasConst.PD_IMAGEDATA_WIDTH)) - CSng(row(BasConst.PD_IMAGEDATA_GRAPHICLINE)),
                                                CSng(row(BasConst.PD_IMAGEDATA_HEIGHT)) - CSng(row(BasConst.PD_IMAGEDATA_GRAPHICLINE)))
                End If
            Case 2  '楕円
                grpwrk.DrawEllipse(pen, GRA_X, GRA_Y, CSng(row(BasConst.PD_IMAGEDATA_WIDTH)), CSng(row(BasConst.PD_IMAGEDATA_HEIGHT)))
                If CByte(row("ImgGraphicFill")) = 1 Then
                    ' Same half-pen inset as the rectangle fill, applied to the ellipse bounds.
                    grpwrk.FillEllipse(brush, GRA_X + CSng(row(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * 0.5!,
                                                GRA_Y + CSng(row(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * 0.5!,
                                                CSng(row(BasConst.PD_IMAGEDATA_WIDTH)) - CSng(row(BasConst.PD_IMAGEDATA_GRAPHICLINE)),
                                                CSng(row(BasConst.PD_IMAGEDATA_HEIGHT)) - CSng(row(BasConst.PD_IMAGEDATA_GRAPHICLINE)))
                End If
        End Select

        ' Pen and brush are created per call and released here; the transform reset afterwards
        ' matches the other routines.
        pen.Dispose()
        brush.Dispose()
        grpwrk.RotateTransform(0)
        grpwrk.ScaleTransform(1, 1)
        grpwrk.ResetTransform()
    End Sub

    ''' <summary>
    ''' 印字　イメージの部　バーコードを印字する
    ''' </summary>
    ''' <param name="grpwrk">グラフィック変数</param>
    Private Sub S_PICTURE_BARCODE(ByVal grpwrk As Drawing.Graphics,
                                    ByVal row As DataRow)
        ' A fresh control per call renders one barcode; it is configured, rendered and disposed
        ' within this method.
        Dim BAR As BarCodeControl = New BarCodeControl()
        Dim code As String = Nothing

        With BAR
            '解像度設定
            .DpiX = S_PRINTERDPIX
            ' A zero vertical DPI means only one printer resolution is known, so the horizontal
            ' value is reused.
            If S_PRINTERDPIY = 0 Then
                .DpiY = .DpiX
            Else
                .DpiY = S_PRINTERDPIY
            End If

            '画像単位と余白の設定
            ._Unit = Unit.Pixel
            .Quiet = 1
        End With

        '桁数設定
        code = String.Concat(Enumerable.Repeat("1234567890", 10))
        '変換文字列がある場合は文字列を取得
        If CByte(row("ImgBarType")) = 0 Then
            ' Bar type 0 prints the row's stored text. Every other type prints sample digits cut
            ' from a 100-character run of repeated 1234567890.
            code = row(BasConst.PD_IMAGEDATA_TEXT).ToString
        Else
            Select Case CByte(row("ImgBarType"))
                Case 1 'EAN-8
                    ' EAN-8 gets 12345678 and EAN-13 gets 1234567890123.
                    code = code.Substring(0, 8)
                Case 2 'EAN-13
                    code = code.Substring(0, 13)
                Case 12 'GS1 DataBar(RSS-14)
                    ' RSS-14 takes the 13 digits of a GTIN; the control adds the check digit.
                    code = code.Substring(0, 13)
                Case Else
                    ' Other types take as many sample digits as the digit column asks, so 12 gives
                    ' 123456789012. A count of 100 or more keeps all 100 characters.
                    If code.Length > CInt(row(BasConst.PD_IMAGEDATAwDigit)) Then
                        code = code.Substring(0, CInt(row(BasConst.PD_IMAGEDATAwDigit)))
                    Else
                        code = code.Substring(0, code.Length)
                    End If

            End Select
        End If

        '表示するデータ
        BAR.Value = code

        '形式　変換するなら
        With BAR
            ' Type codes 1 to 16 map to symbologies. 0 and values above 16 assign no _Type,
            ' leaving the property as the control holds it.
            Select Case CByte(row("ImgBarType"))
                Case 1
                    ._Type = BarCodeType.EAN8
                Case 2
                    ._Type = BarCodeType.EAN13
                Case 3
                    ._Type = BarCodeType.CODE39
                Case 4
                    ._Type = BarCodeType.CODE93
                Case 5
                    ._Type = BarCodeType.ITF
                Case 6
                    ._Type = BarCodeType.CODABAR
                Case 7
                    ._Type = BarCodeType.CODE128
                Case 8
                    ._Type = BarCodeType.GS1_128
                Case 9
                    ._Type = BarCodeType.QRCode
                Case 10
                    ._Type = BarCodeType.DataMatrix
                Case 11
                    ._Type = BarCodeType.PDF417
                Case 12
                    ._Type = BarCodeType.RSS14
                Case 13
                    ._Type = BarCodeType.GS1_Stacked
                Case 14
                    ._Type = BarCodeType.RSS14_STACKED_OMNI
                Case 15
                    ._Type = BarCodeType.POSTAL_CUSTOMER
                Case 16
                    ._Type = BarCodeType.GS1_Expanded
            End Select

            ' Rotation is done by the control itself, not by Graphics transforms as in the picture
            ' routine; codes outside 0 to 3 leave it unset.
            Select Case CByte(row("ImgBarRotate"))
                Case 0
                    .Rotate = Rotate.Zero
                Case 1
                    .Rotate = Rotate.clockwise90
                Case 2
                    .Rotate = Rotate.clockwise180
                Case 3
                    .Rotate = Rotate.clockwise270
            End Select

            'ITF、NW-7、CODE-39、COOEBIDR-Wにおけるチェックサムの設定
            Select Case CByte(row("ImgBarCheckSet"))
                ' Only 1 turns check characters on; 2 and any other value turn them off.
                Case 1 '存在する場合
                    .CheckCharMode = True
                Case 2  '存在しない場合
                    .CheckCharMode = False
                Case Else  '初期値　存在しない場合
                    .CheckCharMode = False
            End Select

            'EAN、UPC-k、JAN13のオプションシンボル表示 設定
            Select Case CByte(row("ImgBarMessageSet"))
                ' Only 1 and 2 change this setting; other values leave ShowMessage as it is. The
                ' FlatHeight, Codeset, ShowBearer, CheckPattern and QR selects below follow the
                ' same rule for unlisted codes.
                Case 1 '存在する場合
                    .ShowMessage = True
                Case 2 '存在しない場合
                    .ShowMessage = False
            End Select

            'バーコードリボンのフラット化を設定
            Select Case CByte(row("ImgBarFlatHeight"))
                ' Here 1 means False and 2 means True, the reverse of the pairing used for
                ' ShowMessage and ShowBearer.
                Case 1
                    .FlatHeight = False
                Case 2
                    .FlatHeight = True
            End Select

            'CODE128-A,B,C指定　ｷｬﾗｸﾀｰ表示
            Select Case CByte(row("ImgBarCode128Start"))
                ' 9 selects the automatic code set; 1 to 3 select A, B and C.
                Case 9  '自動
                    .Codeset = Codeset.Auto
                Case 1
                    .Codeset = Codeset.A
                Case 2
                    .Codeset = Codeset.B
                Case 3
                    .Codeset = Codeset.C
            End Select

            'ITFのバー無視　ITF-14なら無効
            Select Case CByte(row("ImgBarItfShowBearer"))
                Case 1  '存在する場合
                    .ShowBearer = True
                Case 2  'しない場合
                    .ShowBearer = False
            End Select

            'NW-7のチェックサム指定
            Select Case CByte(row("ImgBarNw7Checksum"))
                ' Stored codes are not the pattern numbers: 5 selects Zero, 1 to 4 map to One to
                ' Four, and 6 and 7 map to Five and Six.
                Case 5 '自動
                    .CheckPattern = CheckPattern.Zero
                Case 1 '1
                    .CheckPattern = CheckPattern.One
                Case 2 '2
                    .CheckPattern = CheckPattern.Two
                Case 3 '3
                    .CheckPattern = CheckPattern.Three
                Case 4 '4
                    .CheckPattern = CheckPattern.Four
                Case 6 '5
                    .CheckPattern = CheckPattern.Five
                Case 7 '6
                    .CheckPattern = CheckPattern.Six
            End Select


            'QR　モデル
            Select Case CByte(row("ImgBarQRModel"))
                Case 1
                    .QRModel = QRModel.Model1
                Case 2
                    .QRModel = QRModel.Model2
            End Select

            'QR　誤り訂正レベル
            Select Case CByte(row("ImgBarQRLevel"))
                Case 1
                    .QRLevel = QRLevel.Low
                Case 2
                    .QRLevel = QRLevel.Middle
                Case 3
                    .QRLevel = QRLevel.Semi_High
                Case 4
                    .QRLevel = QRLevel.High
            End Select

            'QR　バージョン　自動判定などはQRVersion.Zero
            Select Case CByte(row("ImgBarQRVersion"))
                ' 99 selects QRVersion.Zero; 1 to 40 map to the version with the same number.
                Case 99
                    .QRVersion = QRVersion.Zero
                Case 1
                    .QRVersion = QRVersion.Ver1
                Case 2
                    .QRVersion = QRVersion.Ver2
                Case 3
                    .QRVersion = QRVersion.Ver3
                Case 4
                    .QRVersion = QRVersion.Ver4
                Case 5
                    .QRVersion = QRVersion.Ver5
                Case 6
                    .QRVersion = QRVersion.Ver6
                Case 7
                    .QRVersion = QRVersion.Ver7
                Case 8
                    .QRVersion = QRVersion.Ver8
                Case 9
                    .QRVersion = QRVersion.Ver9
                Case 10
                    .QRVersion = QRVersion.Ver10
                Case 11
                    .QRVersion = QRVersion.Ver11
                Case 12
                    .QRVersion = QRVersion.Ver12
                Case 13
                    .QRVersion = QRVersion.Ver13
                Case 14
                    .QRVersion = QRVersion.Ver14
                Case 15
                    .QRVersion = QRVersion.Ver15
                Case 16
                    .QRVersion = QRVersion.Ver16
                Case 17
                    .QRVersion = QRVersion.Ver17
                Case 18
                    .QRVersion = QRVersion.Ver18
                Case 19
                    .QRVersion = QRVersion.Ver19
                Case 20
                    .QRVersion = QRVersion.Ver20
                Case 21
                    .QRVersion = QRVersion.Ver21
                Case 22
                    .QRVersion = QRVersion.Ver22
                Case 23
                    .QRVersion = QRVersion.Ver23
                Case 24
                    .QRVersion = QRVersion.Ver24
                Case 25
                    .QRVersion = QRVersion.Ver25
                Case 26
                    .QRVersion = QRVersion.Ver26
                Case 27
                    .QRVersion = QRVersion.Ver27
                Case 28
                    .QRVersion = QRVersion.Ver28
                Case 29
                    .QRVersion = QRVersion.Ver29
                Case 30
                    .QRVersion = QRVersion.Ver30
                Case 31
                    .QRVersion = QRVersion.Ver31
                Case 32
                    .QRVersion = QRVersion.Ver32
                Case 33
                    .QRVersion = QRVersion.Ver33
                Case 34
                    .QRVersion = QRVersion.Ver34
                Case 35
                    .QRVersion = QRVersion.Ver35
                Case 36
                    .QRVersion = QRVersion.Ver36
                Case 37
                    .QRVersion = QRVersion.Ver37
                Case 38
                    .QRVersion = QRVersion.Ver38
                Case 39
                    .QRVersion = QRVersion.Ver39
                Case 40
                    .QRVersion = QRVersion.Ver40
            End Select

            'QR　マスク指定　QRMask.Unknownは自動
            Select Case CByte(row("ImgBarQRMask"))
                ' 9 selects QRMask.Unknown; 1 to 8 map to Style1 to Style8.
                Case 9
                    .QRMask = QRMask.Unknown  '自動
                Case 1
                    .QRMask = QRMask.Style1
                Case 2
                    .QRMask = QRMask.Style2
                Case 3
                    .QRMask = QRMask.Style3
                Case 4
                    .QRMask = QRMask.Style4
                Case 5
                    .QRMask = QRMask.Style5
                Case 6
                    .QRMask = QRMask.Style6
                Case 7
                    .QRMask = QRMask.Style7
                Case 8
                    .QRMask = QRMask.Style8
            End Select
        End With
        ' 1 mm は 1/25.4 インチなので インチ当たりのドット数 / 25.4 で 1mm当たりのドット数とする
        Const MM_PER_INCH As Single = 25.4!
        ' Dots per millimetre at the printer resolution, used below to turn the millimetre element
        ' width into dots. At 600 dpi this is about 23.62, so a 0.25 mm element becomes
        ' Ceiling(5.9) = 6 dots.
        Dim lineSizeY As Double = BAR.DpiY / MM_PER_INCH
        Dim lineSizeX As Double = BAR.DpiX / MM_PER_INCH

        '文字の高さ入力値があった場合
        If Not CSng(row("ImgBarCharHeight")) = 0 Then
            ' A zero character height leaves CharSize as the control holds it.
            BAR.CharSize = CSng(row("ImgBarCharHeight"))
        End If

        'エレメントの幅　Unitと照らし合わせ
        If Not CSng(row("ImgBarElementWidth")) = 0 Then
            'コンマ2位まで入力可なため
            BAR.Element = Math.Ceiling(CSng(row("ImgBarElementWidth")) * lineSizeY)
        Else
            ' A zero element width falls back to one dot.
            BAR.Element = 1
        End If

        'バー幅　黒
        If Not CSng(row("ImgBarBlackRatio")) = 0 Then
            ' Ratios are read as numbers and rounded to whole integers by CInt; zero leaves the
            ' control's own setting.
            BAR.BlackRatio = CInt(CSng(row("ImgBarBlackRatio")))
        End If

        'バー幅　白（バー）
        If Not CSng(row("ImgBarBarRatio")) = 0 Then
            BAR.BarRatio = CInt(CSng(row("ImgBarBarRatio")))
        End If

        'Start Stop設定　NW-7 CODABER　
        If Not row("ImgBarStartStop").ToString = Nothing Then
            ' Comparing the text with Nothing is true for an empty string, so an empty or DBNull
            ' column skips this block. Otherwise the first character is the start character and
            ' the next one the stop character, so AB gives A and B.
            BAR.StartChar = CChar(row("ImgBarStartStop").ToString.Substring(0, 1))
            BAR.StopChar = CChar(row("ImgBarStartStop").ToString.Substring(1))
        End If

        '郵便バーコードの　郵便物状態　BarCodeType.POSTAL_CUSTOMER
        If CInt(row("ImgBarYubinPoint")) <> 0 Then
            ' A zero postal point leaves the control's setting unchanged.
            BAR.Point = CInt(row("ImgBarYubinPoint"))
        End If

        Try
            ' The barcode is rendered as a BMP image and stretched into the row's box, shifted by
            ' the paper margins.
            grpwrk.DrawImage(BAR.GetBarCodeImage(Imaging.ImageFormat.Bmp),
                             S_PAPERMARGIN_LEFT + CSng(row(BasConst.PD_IMAGEDATA_LEFT)),
                             S_PAPERMARGIN_TOP + CSng(row(BasConst.PD_IMAGEDATA_TOP)),
                             CSng(row(BasConst.PD_IMAGEDATA_WIDTH)),
                             CSng(row(BasConst.PD_IMAGEDATA_HEIGHT))
                             )
        Catch ex As Exception
            ' Any exception while rendering or drawing prints the BarcodeStringOut placeholder in
            ' the same box, so one bad value does not stop the page.
            Dim bmp00 As Drawing.Image = New Bitmap(My.Resources.BarcodeStringOut)
            grpwrk.DrawImage(bmp00,
                             S_PAPERMARGIN_LEFT + CSng(row(BasConst.PD_IMAGEDATA_LEFT)),
                             S_PAPERMARGIN_TOP + CSng(row(BasConst.PD_IMAGEDATA_TOP)),
                             CSng(row(BasConst.PD_IMAGEDATA_WIDTH)),
                             CSng(row(BasConst.PD_IMAGEDATA_HEIGHT))
                             )
        End Try

        ' The control is disposed before the transforms are cleared, as in the other two routines.
        BAR.Dispose()
        grpwrk.RotateTransform(0)
        grpwrk.ScaleTransform(1, 1)
        grpwrk.ResetTransform()

    End Sub

End Class
