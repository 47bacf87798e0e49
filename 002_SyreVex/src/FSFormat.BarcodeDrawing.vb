' Draws one barcode item of a form layout onto a Graphics surface, and keeps the item's stored
' size and its preview PictureBox in step with what was drawn. SpictureBarcode reads its settings
' from a DataRow and builds a barcode control scaled in dots from the target's DPI. The control
' gets either the row's own text or a run of sample digits cut to the symbology's length. It
' renders an EMF image, which is drawn at the row's position scaled by S_RATE; the millimetre size
' comes from the row or, when that is zero, from the rendered image. When that size differs from
' the row's stored height or width, the PictureBox is resized and the row is rewritten; if
' rendering or sizing throws, a resource bitmap is drawn at the row's stored size instead.
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    'バーコードの設定
    Private Sub SpictureBarcode(ByVal grpwrk As Graphics, ByVal row As DataRow)

        ' A new control is made on each call and disposed after the Try block; every setting below
        ' goes onto this instance before GetBarCodeImage renders it.
        Dim bc As AdvanceSoftware.VBBarCode4.BarCodeControl = New AdvanceSoftware.VBBarCode4.BarCodeControl
        Dim WORK_STRING As String = Nothing
        ' Page position in drawing units: the paper margin plus the row's offset, scaled by
        ' S_RATE. It is set before the Try so the error path can use it too.
        Dim intLeft As Single = 0
        Dim intTop As Single = 0
        ' barHeight and WORK_WIDTH hold the drawn size in millimetres, chosen inside the Try from
        ' the row or from the rendered image.
        Dim barHeight As Single = 0
        Dim WORK_WIDTH As Single = 0
        ' Millimetres per dot on the Y and X axes. They turn row sizes into dot counts, and image
        ' widths back into millimetres.
        Dim wudm As Double
        Dim wudp As Double

        '単位設定
        With bc
            ' DPI comes from the target Graphics, so the same row gives more dots on a 600 dpi
            ' printer than on a 96 dpi screen.
            .DpiX = grpwrk.DpiX

            ' When S_PRINTERDPIY is 0, the Y resolution is copied from X so both axes share one
            ' scale; otherwise the Graphics' own DpiY is used.
            If S_PRINTERDPIY = 0 Then
                .DpiY = .DpiX
            Else
                .DpiY = grpwrk.DpiY
            End If
            ._Unit = AdvanceSoftware.VBBarCode4.Unit.UnitPoint
            .Quiet = 1 'クワイエット幅を1ドットに設定
        End With

        '１ミリあたり=25.4/DPI
        wudm = 25.4F / bc.DpiY
        ' Example: at 600 dpi, 25.4 / 600 ≈ 0.04233 mm per dot; at 96 dpi it is about 0.2646.
        wudp = 25.4F / bc.DpiX

        ' Sample value of 100 characters (the ten digits repeated ten times), used as placeholder
        ' content for every type except 0.
        WORK_STRING = String.Concat(Enumerable.Repeat("1234567890", 10))

        'バーコードの文字列
        If CByte(row("ImgBarType")) = 0 Then
            '帳票に記載されている項目名
            WORK_STRING = row(BasConst.PD_IMAGEDATA_TEXT).ToString
        Else
            ' Fixed lengths are cut directly: type 1 keeps "12345678", type 2 keeps 13 digits and
            ' type 12 keeps 20.
            Select Case CByte(row("ImgBarType"))
                Case 1
                    'EAN-8
                    WORK_STRING = WORK_STRING.Substring(0, 8)
                Case 2
                    'JAN
                    WORK_STRING = WORK_STRING.Substring(0, 13)
                Case 12
                    'カスタマバーコード
                    WORK_STRING = WORK_STRING.Substring(0, 20)
                Case Else
                    ' With no SIKI value, the wDigit column sets the length: 5 gives "12345",
                    ' while 150 is more than the 100 sample characters and keeps all of them.
                    If "" = row(BasConst.PD_IMAGEDATA_SIKI).ToString Then
                        If WORK_STRING.Length > CInt(row(BasConst.PD_IMAGEDATAwDigit)) Then
                            WORK_STRING = WORK_STRING.Substring(0, CInt(row(BasConst.PD_IMAGEDATAwDigit)))
                        Else
                            WORK_STRING = WORK_STRING.Substring(0, WORK_STRING.Length)
                        End If
                    Else
                        ' Otherwise the length is the integer in the three characters starting at
                        ' index 4 of SIKI; if those are "015", the first 15 digits are kept. A
                        ' SIKI that is shorter than 7 characters, or not numeric there, throws
                        ' here, outside the Try, so the exception reaches the caller.
                        Dim COUNT As Integer = Integer.Parse(row(BasConst.PD_IMAGEDATA_SIKI).ToString.Substring(4, 3))

                        If WORK_STRING.Length > COUNT Then
                            WORK_STRING = WORK_STRING.Substring(0, COUNT)
                        Else
                            WORK_STRING = WORK_STRING.Substring(0, WORK_STRING.Length)
                        End If
                    End If
            End Select
        End If

        '種類
        With bc
            ' Codes not listed, including 0, leave _Type at the new control's default. Later
            ' Select blocks without a Case Else behave the same way.
            Select Case CByte(row("ImgBarType"))
                Case 1
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeEAN8
                Case 2
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeEAN13
                Case 3
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeCODE39
                Case 4
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeCODE93
                Case 5
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeCODE128
                Case 6
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeITF2OF5
                Case 7
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeNW7
                Case 8
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeCODABAR
                Case 9
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeMATRIX2OF5
                Case 10
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeITFPERFORATION
                Case 11
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeQRCODE
                Case 12
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.POSTAL_CUSTOMER
                Case 13
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeMICROPDF417
                Case 14
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeCODABLOCK_F
                Case 15
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeIND_2OF5
                Case 16
                    ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeUPCE
            End Select

            'バーコード値
            .Value = WORK_STRING
            '角度
            Select Case CByte(row("ImgBarRotate"))
                Case 1
                    .Rotate = AdvanceSoftware.VBBarCode4.Rotate.Rotate90
                Case 2
                    .Rotate = AdvanceSoftware.VBBarCode4.Rotate.Rotate180
                Case 3
                    .Rotate = AdvanceSoftware.VBBarCode4.Rotate.Rotate270
                ' Any rotate code other than 1 to 3 falls back to no rotation.
                Case Else
                    .Rotate = AdvanceSoftware.VBBarCode4.Rotate.Rotate0
            End Select
            'チェックデジット
            '設定
            If CByte(row("ImgBarCheckSet")) = 1 Then
                .CheckCharMode = True
            Else
                .CheckCharMode = False
            End If

            'メッセージを表示
            '設定
            If CByte(row("ImgBarMessageSet")) = 1 Then
                .ShowMessage = True
            Else
                .ShowMessage = False
            End If

            'フラットバーコード描画
            '設定
            If CByte(row("ImgBarFlatHeight")) = 2 Then
                ' Only code 2 turns FlatHeight on; any other value leaves it off.
                .FlatHeight = True
            Else
                .FlatHeight = False
            End If

            'バーコード開始コード
            '開始コード
            Select Case CByte(row("ImgBarCode128Start"))
                ' Codes 1 to 3 pick code sets A to C, and 9 means none. This runs for every type,
                ' because nothing here branches on _Type.
                Case 9
                    .Codeset = AdvanceSoftware.VBBarCode4.Codeset.None
                Case 1
                    .Codeset = AdvanceSoftware.VBBarCode4.Codeset.CodeA
                Case 2
                    .Codeset = AdvanceSoftware.VBBarCode4.Codeset.CodeB
                Case 3
                    .Codeset = AdvanceSoftware.VBBarCode4.Codeset.CodeC
            End Select

            '選択した種類がITFの場合
            'ボーダー/カウント幅 の設定
            If CByte(row("ImgBarItfShowBearer")) = 1 Then
                ' Bearer, NW-7 checksum and QR settings are also applied whatever type was chosen
                ' above.
                .ShowBearer = True
            Else
                .ShowBearer = False
            End If

            '選択した種類がNW-7の場合
            'チェックパターン 取得
            Select Case CByte(row("ImgBarNw7Checksum"))
                ' Code 5 selects no checksum; codes 1 to 4, 6 and 7 map to the pattern with the
                ' same number.
                Case 5
                    .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.NoneCheckSum
                Case 1
                    .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Pattern1
                Case 2
                    .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Pattern2
                Case 3
                    .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Pattern3
                Case 4
                    .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Pattern4
                Case 6
                    .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Pattern6
                Case 7
                    .CheckPattern = AdvanceSoftware.VBBarCode4.CheckPattern.Pattern7
            End Select

            '選択した種類がQRコードの場合
            'QRモデルの取得
            Select Case CByte(row("ImgBarQRModel"))
                Case 1
                    .QRModel = AdvanceSoftware.VBBarCode4.QRModel.QRModel1
                Case 2
                    .QRModel = AdvanceSoftware.VBBarCode4.QRModel.QRModel2
            End Select

            'QR誤り訂正レベルの取得
            Select Case CByte(row("ImgBarQRLevel"))
                Case 1
                    .QRLevel = AdvanceSoftware.VBBarCode4.QRLevel.LevelL
                Case 2
                    .QRLevel = AdvanceSoftware.VBBarCode4.QRLevel.LevelM
                Case 3
                    .QRLevel = AdvanceSoftware.VBBarCode4.QRLevel.LevelQ
                Case 4
                    .QRLevel = AdvanceSoftware.VBBarCode4.QRLevel.LevelH
            End Select

            'バージョンを設定
            Select Case CByte(row("ImgBarQRVersion"))
                ' 99 selects automatic version choice; 1 to 40 map one to one.
                Case 99
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersionAUTO
                Case 1
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion1
                Case 2
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion2
                Case 3
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion3
                Case 4
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion4
                Case 5
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion5
                Case 6
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion6
                Case 7
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion7
                Case 8
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion8
                Case 9
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion9
                Case 10
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion10
                Case 11
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion11
                Case 12
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion12
                Case 13
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion13
                Case 14
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion14
                Case 15
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion15
                Case 16
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion16
                Case 17
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion17
                Case 18
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion18
                Case 19
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion19
                Case 20
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion20
                Case 21
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion21
                Case 22
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion22
                Case 23
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion23
                Case 24
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion24
                Case 25
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion25
                Case 26
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion26
                Case 27
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion27
                Case 28
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion28
                Case 29
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion29
                Case 30
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion30
                Case 31
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion31
                Case 32
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion32
                Case 33
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion33
                Case 34
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion34
                Case 35
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion35
                Case 36
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion36
                Case 37
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion37
                Case 38
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion38
                Case 39
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion39
                Case 40
                    .QRVersion = AdvanceSoftware.VBBarCode4.QRVersion.QRVersion40
            End Select

            'マスクパターンの取得
            Select Case CByte(row("ImgBarQRMask"))
                ' Mask code 9 means none; 1 to 8 map to the pattern with the same number.
                Case 9
                    .QRMask = AdvanceSoftware.VBBarCode4.QRMask.None
                Case 1
                    .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Pattern1
                Case 2
                    .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Pattern2
                Case 3
                    .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Pattern3
                Case 4
                    .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Pattern4
                Case 5
                    .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Pattern5
                Case 6
                    .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Pattern6
                Case 7
                    .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Pattern7
                Case 8
                    .QRMask = AdvanceSoftware.VBBarCode4.QRMask.Pattern8
            End Select


            'フォント
            If "ＭＳ ゴシック" <> DirectCast(row(BasConst.PD_IMAGEDATAwFont), System.Drawing.Font).Name.ToString Then
                ' Any font other than ＭＳ ゴシック is rebuilt from the row font's name and point size,
                ' while ＭＳ ゴシック always gets the fixed size below whatever the row holds. The
                ' DirectCast throws if the column holds anything but a Font.
                .Font = New System.Drawing.Font(DirectCast(row(BasConst.PD_IMAGEDATAwFont), System.Drawing.Font).Name.ToString, DirectCast(row(BasConst.PD_IMAGEDATAwFont), System.Drawing.Font).SizeInPoints)
            Else
                .Font = New Font("ＭＳ ゴシック", 5.510551F)
            End If

            'バーコードの文字帯の高さ
            If Not CSng(row(BasConst.PD_IMAGEDATA_BARCHARHEIGHT)) = 0 Then
                ' Converts points to dots with the X resolution: 8 at 600 dpi gives 8 × 600 / 72 ≈
                ' 66.7.
                .CharSize = CSng(row(BasConst.PD_IMAGEDATA_BARCHARHEIGHT)) * (1 / 72 * .DpiX)
            End If

            'エレメント幅
            If Not CSng(row("ImgBarElementWidth")) = 0 Then
                ' A zero element width falls back to 1.
                .Element = CSng(row("ImgBarElementWidth"))
            Else
                .Element = CSng(1)
            End If

            'バー/スペース幅比 （黒ドット数）を設定
            If Not CSng(row("ImgBarBlackRatio")) = 0 Then
                ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
                .BlackRatio = CInt(CSng(row("ImgBarBlackRatio")))
            End If

            'バー比
            If Not CSng(row("ImgBarBarRatio")) = 0 Then
                .BarRatio = CSng(row("ImgBarBarRatio"))
            End If

            ' In VB, comparing a string with Nothing treats Nothing as empty, so an empty or
            ' DBNull value skips this block. For "AB", 'A' is the start character and 'B' the stop
            ' character; for "ABC", CChar keeps only 'B'.
            If Not row("ImgBarStartStop").ToString = Nothing Then
                '開始キャラクタ
                .StartChar = CChar(row("ImgBarStartStop").ToString.Substring(0, 1))

                '終了キャラクタ
                .StopChar = CChar(row("ImgBarStartStop").ToString.Substring(1))
            End If

            '郵便番号 設定
            If Not CInt(row("ImgBarYubinPoint")) = 0 Then
                ' A zero YubinPoint leaves Point unset; the same column also feeds the fallback
                ' height computed after rendering.
                .Point = CInt(row("ImgBarYubinPoint"))
            End If

            'テキストレンダリングヒント
            .TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit

            '高さを設定
            If Not CSng(row(BasConst.PD_IMAGEDATA_BARHEIGHT)) = 0 Then
                ' Millimetres divided by millimetres per dot gives dots: 10 mm at 600 dpi is 10 /
                ' 0.04233 ≈ 236 dots.
                .BarHeight = (CSng(row(BasConst.PD_IMAGEDATA_BARHEIGHT)) / wudm)
            End If

            '幅を設定
            If Not CSng(row(BasConst.PD_IMAGEDATA_BARWIDTH)) = 0 Then
                ' Width uses the X-axis factor; a zero width in the row leaves BarWidth at its
                ' default.
                .BarWidth = (CSng(row(BasConst.PD_IMAGEDATA_BARWIDTH)) / wudp)
            End If

            ' MicroPDF417 is made square by shrinking the larger side to the smaller one: height
            ' 300 and width 200 both become 200.
            If ._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeMICROPDF417 Then
                If .BarHeight > .BarWidth Then
                    .BarHeight = .BarWidth
                ElseIf .BarWidth > .BarHeight Then
                    .BarWidth = .BarHeight
                End If
            End If

        End With
        ' The row offset is added to the paper margin before scaling, so both must be in the same
        ' unit; intTop follows the same rule.
        intLeft = (S_PAPERMARGIN_LEFT + CSng(row(BasConst.PD_IMAGEDATA_LEFT))) * S_RATE
        intTop = (S_PAPERMARGIN_TOP + CSng(row(BasConst.PD_IMAGEDATA_TOP))) * S_RATE

        'バーコードを作成し、指定されたフォーマットでイメージを取得する
        Try
            ' Rendered as a metafile; its Width feeds the fallback width below.
            Dim MemoBarcodeGrp As Image = bc.GetBarCodeImage(ImageFormat.Emf)

            ' The image is also put on the system clipboard, which replaces whatever it held.
            Clipboard.SetImage(MemoBarcodeGrp)

            '標準2of5
            If CByte(row(BasConst.PD_IMAGEDATA_BARTYPE)) = 12 Then
                ' Height is the row's value in millimetres when nonzero; otherwise it is
                ' YubinPoint × 25.7 / 72, so 10 gives about 3.57.
                If Not 0F = CSng(row(BasConst.PD_IMAGEDATA_BARHEIGHT)) Then
                    'テーブルの設定を使用する
                    barHeight = CSng(row(BasConst.PD_IMAGEDATA_BARHEIGHT)) '標準２Ｏｆ５のＵＰＣA
                Else
                    'バーコードの計算でBarHeightを求める
                    barHeight = (CInt(row(BasConst.PD_IMAGEDATA_BARYUBINPOINT)) * 25.7F / 72)
                End If

                If Not 0F = CSng(row(BasConst.PD_IMAGEDATA_BARWIDTH)) Then
                    'テーブルの設定を使用する
                    WORK_WIDTH = CSng(row(BasConst.PD_IMAGEDATA_BARWIDTH))
                Else
                    ' Image width in dots times millimetres per dot gives millimetres: 400 dots at
                    ' 600 dpi is about 16.9 mm.
                    WORK_WIDTH = CSng(MemoBarcodeGrp.Width * wudp)
                End If
            Else
                ' Uses the same height and width rules as the branch above.
                If Not 0F = CSng(row(BasConst.PD_IMAGEDATA_BARHEIGHT)) Then
                    'テーブルの設定を使用する
                    barHeight = CSng(row(BasConst.PD_IMAGEDATA_BARHEIGHT))
                Else
                    'バーコードの計算でBarHeightを求める
                    barHeight = (CInt(row(BasConst.PD_IMAGEDATA_BARYUBINPOINT)) * 25.7F / 72)
                End If

                If Not 0F = CSng(row(BasConst.PD_IMAGEDATA_BARWIDTH)) Then
                    'テーブルの設定を使用する
                    WORK_WIDTH = CSng(row(BasConst.PD_IMAGEDATA_BARWIDTH))
                Else
                    WORK_WIDTH = CSng(MemoBarcodeGrp.Width * wudp)
                End If
            End If

            ' Applies the square rule again, in millimetres, so the drawn box matches the squared
            ' symbol: 20 by 12 becomes 12 by 12.
            If bc._Type = AdvanceSoftware.VBBarCode4.BarCodeType.TypeMICROPDF417 Then
                If barHeight > WORK_WIDTH Then
                    barHeight = WORK_WIDTH
                ElseIf WORK_WIDTH > barHeight Then
                    WORK_WIDTH = barHeight
                End If
            End If

            ' The image is stretched to the chosen millimetre size times S_RATE, at the scaled
            ' position.
            grpwrk.DrawImage(MemoBarcodeGrp, intLeft, intTop, WORK_WIDTH * S_RATE, barHeight * S_RATE)

            ' Disposed as soon as it is drawn; nothing below reads it.
            MemoBarcodeGrp.Dispose()

            ' Compares the drawn size with the row's stored size. A mismatch resizes the preview
            ' control and rewrites the row, so the next call with the same data skips this block.
            If barHeight <> CSng(((row(BasConst.PD_IMAGEDATA_HEIGHT)))) OrElse WORK_WIDTH <> CSng(((row(BasConst.PD_IMAGEDATA_WIDTH)))) Then
                ' For a selected control, CSMarkerPictureBox_Delete runs before the resize and
                ' CSMarkerPictureBox_AddNew after it, so the two calls bracket the size change.
                If CBool(((row(BasConst.PD_IMAGEDATAwCtlSelect)))) Then
                    CSMarkerPictureBox_Delete(row)
                End If

                ' Millimetres become control pixels by dividing by the PD_PIXELSMM constants,
                ' scaling by S_RATE and truncating with Fix. With a divisor of 0.25 and S_RATE 1,
                ' 16.9 mm gives 67.6, truncated to 67.
                CType(((row(BasConst.PD_IMAGEDATAwCtlObj))), PictureBox).Size = New System.Drawing.Size(CInt(Fix(WORK_WIDTH / BasConst.PD_PIXELSMM_X * S_RATE)), CInt(Fix(barHeight / BasConst.PD_PIXELSMM_Y * S_RATE)))

                If CBool(((row(BasConst.PD_IMAGEDATAwCtlSelect)))) Then
                    CSMarkerPictureBox_AddNew(row)
                End If

                With CType(((row(BasConst.PD_IMAGEDATAwCtlObj))), PictureBox)
                    ' The control-size columns store the unscaled quotient with no S_RATE or
                    ' truncation, while HEIGHT and WIDTH store millimetres, which the comparison
                    ' above checks next time.
                    row(BasConst.PD_IMAGEDATAwCtlHeight) = barHeight / BasConst.PD_PIXELSMM_Y
                    row(BasConst.PD_IMAGEDATAwCtlWidth) = WORK_WIDTH / BasConst.PD_PIXELSMM_X
                    row(BasConst.PD_IMAGEDATA_HEIGHT) = barHeight
                    row(BasConst.PD_IMAGEDATA_WIDTH) = WORK_WIDTH
                End With
            End If

        Catch ex As Exception
            Dim Imgws As Drawing.Image

            ' Any exception from rendering, the clipboard or resizing lands here. A resource
            ' bitmap is drawn at the row's stored width and height, and the row and the PictureBox
            ' are left as they were.
            Imgws = New Bitmap(My.Resources.BarcodeStringOut)

            If S_LISTSETTING = False AndAlso CInt(row(BasConst.PD_IMAGEDATA_SECTION)) = 1 Then
                grpwrk.DrawImage(Imgws, intLeft, intTop, CSng(row(BasConst.PD_IMAGEDATA_WIDTH)) * S_RATE, CSng(row(BasConst.PD_IMAGEDATA_HEIGHT)) * S_RATE)
            Else
                grpwrk.DrawImage(Imgws, intLeft, intTop, CSng(row(BasConst.PD_IMAGEDATA_WIDTH)) * S_RATE, CSng(row(BasConst.PD_IMAGEDATA_HEIGHT)) * S_RATE)
            End If
            Imgws.Dispose()
        End Try

        ' Disposed after the Try, so the control is released on both the success and the error
        ' path. The transform calls that follow end with ResetTransform, which leaves grpwrk at
        ' the identity matrix for whatever draws next.
        bc.Dispose()

        '回転角度を解除する
        grpwrk.RotateTransform(0)

        '拡大・縮小を戻す
        grpwrk.ScaleTransform(1, 1)

        '全てリセット
        grpwrk.ResetTransform()
    End Sub
End Class
