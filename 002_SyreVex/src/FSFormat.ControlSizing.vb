' Lays out the designer's PictureBox controls from the millimetre positions and sizes held in
' format-table rows, and converts measured control sizes back into millimetres. SresizeControl
' walks every row of S_DATATABLE_FORMAT and positions each control it finds by name. SsizeGraphic,
' SsizeBarcode and STagetResize each work on one row whose control object is stored in the row
' itself. STagetResize dispatches by item type, calls SsizeGraphic for graphics, measures text to
' derive a size, and writes the result back into the row. All four share the zoom factor S_RATE,
' the PD_PIXELSMM_X/Y conversion factors and the paper margins, so a size written back by
' STagetResize is what a later SresizeControl lays out.
Option Strict Off
Option Explicit On

Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' コントロールのサイズ調整
    ''' </summary>
    Private Sub SresizeControl()

        ' Millimetres times these rates give on-screen pixels at the current zoom. STagetResize
        ' undoes this by multiplying pixels by PD_PIXELSMM_X/Y and dividing by S_RATE.
        Dim XrateS As Single = S_RATE / PD_PIXELSMM_X
        Dim YrateS As Single = S_RATE / PD_PIXELSMM_Y
        Dim wkCtl As System.Windows.Forms.PictureBox

        'Ｘ座標設定
        Dim wkX As Single

        'Ｙ座標設定
        Dim wkY As Single

        '幅設定
        Dim wkW As Single

        '高さ設定
        Dim wkH As Single

        Dim wkType As Integer

        '線種、線の傾き
        Dim wkGraphicType As Byte
        Dim wkGraphicSlope As Byte

        ' Rows are visited in table order. Each one moves only its own control, so the order of
        ' rows does not affect the result.
        For Each wRow As DataRow In S_DATATABLE_FORMAT.Rows
            '削除フラグがたっている場合はスキップ
            If DirectCast(wRow.Item("CtlDelete"), Boolean) Then Continue For

            ' Any failure on a row is swallowed and the loop moves to the next row. This covers a
            ' control name not found under S_MAINPICTUREBOX, which leaves wkCtl as Nothing, and a
            ' field that is not a boxed Single or Integer, which makes DirectCast fail. The
            ' control for that row is left unchanged or only partly set.
            Try
                'クリア
                wkY = 0
                wkX = 0
                wkW = 0
                wkH = 0

                'Y座標
                wkY = DirectCast(wRow.Item(PD_IMAGEDATA_TOP), Single)
                'X座標
                wkX = DirectCast(wRow.Item(PD_IMAGEDATA_LEFT), Single)
                '幅
                wkW = DirectCast(wRow.Item(PD_IMAGEDATA_WIDTH), Single)
                '高さ
                wkH = DirectCast(wRow.Item(PD_IMAGEDATA_HEIGHT), Single)

                'Picture Boxへの参照
                wkCtl = CType(S_MAINPICTUREBOX.Controls(wRow.Item("CtlName").ToString()), System.Windows.Forms.PictureBox)

                'タイプ取得
                wkType = DirectCast(wRow.Item(PD_IMAGEDATA_TYPE), Integer)
                ' Every bound below rounds with CType to Integer, which rounds halves to even. For
                ' example, with XrateS of 4 pixels per mm, X of 10 and a left margin of 5, Left
                ' becomes 60.
                With wkCtl

                    ' Only type 7 (graphics) gets special handling for line thickness. Every other
                    ' type takes its box straight from the row's position and size.
                    Select Case wkType

                        'X座標、Y座標、幅、高さ設定
                        Case 7
                            'グラフィック
                            '線種
                            wkGraphicType = DirectCast(wRow.Item(PD_IMAGEDATA_GRAPHICTYPE), Byte)

                            '線の傾き(直線の場合) 2(180度線)、3(90度線)
                            wkGraphicSlope = DirectCast(wRow.Item(PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                            ' This branch handles a straight horizontal line. It also writes 0
                            ' back into the row's height, so later code that reads the row treats
                            ' the line as having no height.
                            If wkGraphicType = 0 AndAlso 2 = wkGraphicSlope Then
                                '傾き0、180度ラインの時は高さを0にする
                                wRow.Item(PD_IMAGEDATA_HEIGHT) = 0

                                'boxの設定
                                .Left = CType((wkX + S_PAPERMARGIN_LEFT) * XrateS, Integer)
                                ' The row's height was set to 0 above, so the height below comes
                                ' from the line thickness. The top is
                                ' raised by half the line thickness so the line is centred on its
                                ' Y position.
                                .Top = CType((wkY + S_PAPERMARGIN_TOP - DirectCast(wRow.Item(PD_IMAGEDATA_GRAPHICLINE), Single) * 0.5F) * YrateS, Integer)
                                .Width = CType(wkW * XrateS, Integer)
                                If 0.3F > DirectCast(wRow.Item(PD_IMAGEDATA_GRAPHICLINE), Single) Then
                                    '幅0.3mm未満の場合、幅を1ドットとする
                                    .Height = (1 * S_RATE)
                                Else
                                    .Height = CType(DirectCast(wRow.Item(PD_IMAGEDATA_GRAPHICLINE), Single) * YrateS, Integer)
                                End If

                            ElseIf wkGraphicType = 0 AndAlso 3 = wkGraphicSlope Then
                                '傾き0、90度ラインの時は幅を0にする
                                wRow.Item(PD_IMAGEDATA_WIDTH) = 0

                                'boxの設定
                                .Left = CType((wkX + S_PAPERMARGIN_LEFT - DirectCast(wRow.Item(PD_IMAGEDATA_GRAPHICLINE), Single) * 0.5F) * XrateS, Integer)
                                ' This is the vertical counterpart of the horizontal case above.
                                ' The row's width was set to 0, the left edge moved back by half
                                ' the thickness, and the control width comes from the line
                                ' thickness, with the same 0.3 mm minimum.
                                .Top = CType((wkY + S_PAPERMARGIN_TOP) * YrateS, Integer)
                                If 0.3F > DirectCast(wRow.Item(PD_IMAGEDATA_GRAPHICLINE), Single) Then
                                    '幅0.3mm未満の場合、幅を1ドットとする
                                    .Width = (1 * S_RATE)
                                Else
                                    .Width = CType(DirectCast(wRow.Item(PD_IMAGEDATA_GRAPHICLINE), Single) * XrateS, Integer)
                                End If
                                ' The row's own height is kept here, so the control spans the full
                                ' length of the line.
                                .Height = CType(wkH * YrateS, Integer)

                            ElseIf wkGraphicType = 0 Then
                                'その他の直線
                                'boxの設定
                                .Left = CType((wkX + S_PAPERMARGIN_LEFT) * XrateS, Integer)
                                ' A straight line at any other slope, or with no slope value, uses
                                ' the row's box unchanged.
                                .Top = CType((wkY + S_PAPERMARGIN_TOP) * YrateS, Integer)
                                .Width = CType(wkW * XrateS, Integer)
                                .Height = CType(wkH * YrateS, Integer)

                            Else
                                '線種 "細"以下
                                '太線より細いもの
                                .Left = CType((wkX + S_PAPERMARGIN_LEFT) * XrateS, Integer) + 1
                                ' Every non-straight graphic type is moved 1 pixel right and down
                                ' and made 2 pixels narrower. Its height is not changed.
                                .Top = CType((wkY + S_PAPERMARGIN_TOP) * YrateS, Integer) + 1
                                .Width = CType(wkW * XrateS, Integer) - 2
                                .Height = CType(wkH * YrateS, Integer)
                            End If

                        Case Else 'グラフィック以外
                            ' AndAlso binds tighter than OrElse. The test therefore reads: type
                            ' 11, or type 12, or (S_LISTSETTING is False and section is 1). Only
                            ' those rows are placed without the paper margins.
                            If 11 = wkType OrElse 12 = wkType OrElse False = S_LISTSETTING AndAlso 1 = DirectCast(wRow.Item(PD_IMAGEDATA_SECTION), Integer) Then
                                'バーコード または 固定情報
                                .Left = CType(wkX * XrateS, Integer)
                                ' In this branch the stored X and Y are used without adding the
                                ' paper margin.
                                .Top = CType(wkY * YrateS, Integer)
                            Else
                                .Left = CType((wkX + S_PAPERMARGIN_LEFT) * XrateS, Integer)
                                .Top = CType((wkY + S_PAPERMARGIN_TOP) * YrateS, Integer)
                            End If
                            ' Width and height do not depend on the margin rule, so both branches
                            ' share them.
                            .Width = CType(wkW * XrateS, Integer)
                            .Height = CType(wkH * YrateS, Integer)

                    End Select

                End With

            Catch Scc As Exception
            End Try

        Next

    End Sub

    'グラフィックサイズ変更
    Private Sub SsizeGraphic(row As DataRow)

        ' Here 1 / PD_PIXELSMM_X converts millimetres to unzoomed pixels, and S_RATE is applied
        ' afterwards in each expression. The results match SresizeControl's XrateS and YrateS.
        Dim pwXmm As Single = 1 / PD_PIXELSMM_X
        Dim pwYmm As Single = 1 / PD_PIXELSMM_Y
        ' sLine is the line thickness in zoomed pixels. It is always derived with the X factor,
        ' even when it sizes a height.
        Dim sLine As Single = DirectCast(row(PD_IMAGEDATA_GRAPHICLINE), Single) * pwXmm * S_RATE

        Dim ptop As Single = DirectCast(row(PD_IMAGEDATA_TOP), Single)
        Dim pleft As Single = DirectCast(row(PD_IMAGEDATA_LEFT), Single)
        Dim pwidth As Single = DirectCast(row(PD_IMAGEDATA_WIDTH), Single)
        Dim pheight As Single = DirectCast(row(PD_IMAGEDATA_HEIGHT), Single)

        ' The control comes from the object stored in the row, not from a lookup by name. The
        ' row's width and height are only read here and never written.
        Dim ctls As System.Windows.Forms.PictureBox = CType(row(PD_IMAGEDATAwCtlObj), System.Windows.Forms.PictureBox)
        Dim sType As Byte
        Dim sSlope As Byte
        sType = DirectCast(row.Item(PD_IMAGEDATA_GRAPHICTYPE), Byte)

        '直線のみが傾きを表現するもの
        '線種 @線種（四角枠、円枠、角丸枠）
        Select Case sType

            Case 0 '直線
                sSlope = DirectCast(row.Item(PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                Select Case sSlope

                    ' Horizontal line. If the thickness is under 1 pixel, the control is 2 pixels
                    ' high and placed 1 unzoomed pixel above the line. Otherwise it is sLine + 2
                    ' pixels high and moved up by half of sLine. For example, with sLine 4, Height
                    ' is 6 and Top is raised by 2.
                    Case 2 '180の場合
                        ctls.Left = CInt((pleft + S_PAPERMARGIN_LEFT) * pwXmm * S_RATE)
                        ctls.Width = CInt(pwidth * pwXmm * S_RATE)
                        If 1 > sLine Then
                            ctls.Top = CInt(((ptop + S_PAPERMARGIN_TOP) * pwYmm - 1) * S_RATE)
                            ctls.Height = 2
                        Else
                            ctls.Top = CInt((ptop + S_PAPERMARGIN_TOP) * pwYmm * S_RATE - sLine * 0.5)
                            ctls.Height = CInt(sLine + 2)
                        End If

                    ' Vertical line, mirroring the horizontal case. Here Left and Width are
                    ' adjusted for thickness, while Top and Height come from the row.
                    Case 3 '90の場合
                        '線幅に合わせて補正する
                        ctls.Top = CInt((ptop + S_PAPERMARGIN_TOP) * pwYmm * S_RATE)
                        ctls.Height = CInt(pheight * pwYmm * S_RATE)
                        If 1 > sLine Then
                            ctls.Left = CInt(((pleft + S_PAPERMARGIN_LEFT) * pwXmm - 1) * S_RATE)
                            ctls.Width = 2
                        Else
                            ctls.Left = CInt((pleft + S_PAPERMARGIN_LEFT) * pwXmm * S_RATE - sLine * 0.5)
                            ctls.Width = CInt(sLine + 2)
                        End If

                    ' Any other slope keeps the full box. The top moves up by half of sLine and
                    ' the height grows by sLine, and both adjustments sit inside the S_RATE
                    ' multiplication.
                    Case Else 'それ以外
                        ctls.Location = New Point(CInt((pleft + S_PAPERMARGIN_LEFT) * pwXmm * S_RATE), CInt(((ptop + S_PAPERMARGIN_TOP) * pwYmm - sLine / 2) * S_RATE))
                        ctls.Size = New Size(CInt(pwidth * pwXmm * S_RATE), CInt((pheight * pwYmm + sLine) * S_RATE))


                End Select

            ' Non-line shapes get no thickness adjustment, and no 1-pixel inset is applied here
            ' either.
            Case Else '線種 @線種（四角枠、円枠、角丸枠）
                '傾きは無いので、均等に調整
                '線幅に合わせて補正する
                ctls.Location = New Point(CInt((pleft + S_PAPERMARGIN_LEFT) * pwXmm * S_RATE), CInt((ptop + S_PAPERMARGIN_TOP) * pwYmm * S_RATE))
                ctls.Size = New Size(CInt(pwidth * pwXmm * S_RATE), CInt(pheight * pwYmm * S_RATE))

        End Select

    End Sub

    'バーコードサイズ変更
    Private Sub SsizeBarcode(row As DataRow)


        Dim widthMM As Single
        Dim heightMM As Single
        ' Unlike in SsizeGraphic, pwXmm here is millimetres per pixel at the current zoom, so millimetres are divided by it.
        Dim pwXmm As Single = PD_PIXELSMM_X / S_RATE
        ' pwXmm and pwYmm are millimetres per zoomed pixel, so dividing millimetres by them gives
        ' pixels.
        Dim pwYmm As Single = PD_PIXELSMM_Y / S_RATE

        Dim ctls As System.Windows.Forms.PictureBox = CType(row(PD_IMAGEDATAwCtlObj), System.Windows.Forms.PictureBox)

        ' With Option Strict Off, the row value is converted implicitly, so this works for any
        ' numeric column type.
        Dim BarType As Integer = row(PD_IMAGEDATA_BARTYPE)

        ' A stored bar height (ImgBarHeight) takes priority over the row height whenever it is
        ' non-zero. Only DataMatrix and linear codes add room for human-readable text.
        Select Case BarType
            '2次元コード
            '@2次元コードの図形種別(標準 miniQR microQR)
            Case 12, 13, 14
                'QRコードは値が入っていれば(0がデフォルト)水平バーコードサイズのheightを使用する
                If 0.0F <> DirectCast(row.Item("ImgBarHeight"), Single) Then
                    heightMM = DirectCast(row.Item("ImgBarHeight"), Single)
                Else
                    heightMM = DirectCast(row.Item(PD_IMAGEDATA_HEIGHT), Single)
                End If

            ' When PD_IMAGEDATA_BARMESSAGESET is 1, DataMatrix reserves two text lines below the
            ' symbol. 0.35277778 converts points to millimetres. For example, ImgBarHeight 10 with
            ' ImgBarCharHeight 9 gives 10 + 9 × 2 × 0.3528, which is about 16.35 mm.
            Case 15
                '@DataMatrix処理
                '値が入っていれば水平バーコードサイズのheightを使用する
                If 1 = DirectCast(row.Item(PD_IMAGEDATA_BARMESSAGESET), Byte) Then
                    '2次元時2行までを表示
                    If 0.0F <> DirectCast(row.Item("ImgBarHeight"), Single) Then
                        If 0.0F <> DirectCast(row.Item("ImgBarCharHeight"), Single) Then
                            'DataMatrixは2行対応
                            heightMM = DirectCast(row.Item("ImgBarHeight"), Single) + DirectCast(row.Item("ImgBarCharHeight"), Single) * 2 * 0.35277778F
                        Else
                            ' With no character height set, a fixed allowance is added. It is
                            ' twice the single-line allowance used for linear codes below.
                            heightMM = DirectCast(row.Item("ImgBarHeight"), Single) + 3.8879998F
                        End If
                    Else
                        ' When ImgBarHeight is 0, the row height is used and the font's point size
                        ' gives the text allowance, read from the Font stored in the row.
                        heightMM = DirectCast(row.Item(PD_IMAGEDATA_HEIGHT), Single) + CType(row.Item(PD_IMAGEDATAwFont), Font).SizeInPoints * 2 * 0.35277778F
                    End If
                Else
                    If 0.0F <> DirectCast(row.Item("ImgBarHeight"), Single) Then
                        heightMM = DirectCast(row.Item("ImgBarHeight"), Single)
                    Else
                        heightMM = DirectCast(row.Item(PD_IMAGEDATA_HEIGHT), Single)
                    End If
                End If

            Case Else

                ' Linear codes reserve a single text line. For example, ImgBarHeight 10 with
                ' ImgBarCharHeight 9 gives about 13.175 mm.
                If 0.0F <> DirectCast(row.Item("ImgBarHeight"), Single) Then
                    If 0.0F <> DirectCast(row.Item("ImgBarCharHeight"), Single) Then
                        heightMM = DirectCast(row.Item("ImgBarHeight"), Single) + DirectCast(row.Item("ImgBarCharHeight"), Single) * 0.35277778F
                    Else
                        heightMM = DirectCast(row.Item("ImgBarHeight"), Single) + 1.9439999F
                    End If
                Else
                    'それ以外のバーコードはフォントサイズ加算
                    heightMM = DirectCast(row.Item(PD_IMAGEDATA_HEIGHT), Single) + CType(row.Item(PD_IMAGEDATAwFont), Font).SizeInPoints * 0.35277778F
                End If

        End Select

        '幅は値が入っていれば水平バーコードサイズのwidthを使用する
        If 0.0F <> DirectCast(row.Item("ImgBarWidth"), Single) Then
            widthMM = DirectCast(row.Item("ImgBarWidth"), Single)
        Else
            widthMM = DirectCast(row.Item(PD_IMAGEDATA_WIDTH), Single)
        End If

        '位置を修正
        ctls.Location = New Point(CInt((DirectCast(row.Item(PD_IMAGEDATA_LEFT), Single) + S_PAPERMARGIN_LEFT) / pwXmm), CInt((DirectCast(row.Item(PD_IMAGEDATA_TOP), Single) + S_PAPERMARGIN_TOP) / pwYmm))
        ' The location rounds with CInt, but the size is truncated with Fix, so the control never
        ' becomes larger than the computed millimetre size. Unlike SresizeControl, the margins are
        ' always added here, whatever the type.
        ctls.Size = New Size(CInt(Fix(widthMM / pwXmm)), CInt(Fix(heightMM / pwYmm)))

    End Sub

    'テキスト描画サイズ変更
    Private Sub STagetResize(row As DataRow)

        ' This scratch bitmap exists only to supply a Graphics object for TextRenderer
        ' measurements. Both the Graphics and the bitmap are released in the Finally block, and
        ' that block runs even on the early Exit Sub.
        Dim gg As New Bitmap(S_MAINPICTUREBOX.Width, S_MAINPICTUREBOX.Height)
        Dim g As Graphics = Graphics.FromImage(gg)
        Dim ctls As System.Windows.Forms.PictureBox
        Dim tg As Graphics
        Dim Text_Ancnor As Integer 'アンダーライン位置計算用
        Dim Text_width As Integer
        Dim infoSF As New StringFormat
        Dim brush As Brush
        Dim linecnt As Integer
        Dim wLwith As Single
        Dim wLineSpace As Single
        Dim wFormat As String
        Dim AutoPitch As Single

        Try
        ctls = CType(row(PD_IMAGEDATAwCtlObj), System.Windows.Forms.PictureBox)
        Dim wType As Integer = DirectCast(row(PD_IMAGEDATA_TYPE), Integer)

        'テキストの場合
        Select Case wType

            ' Type 6 takes its height from the font and is painted solid black. The row's height
            ' is converted back to millimetres, but width and position are not written back,
            ' because this case never reaches label 1.
            Case 6 '縦線
                ctls.Height = CType(row(PD_IMAGEDATAwFont), Font).Height
                ' The new image is assigned before the old one is disposed, so the control never
                ' holds a disposed image.
                Dim oldImage As Image = ctls.BackgroundImage
                ctls.BackgroundImage = New Bitmap(ctls.Width, ctls.Height)
                If oldImage IsNot Nothing Then oldImage.Dispose()
                tg = Graphics.FromImage(ctls.BackgroundImage)
                brush = New SolidBrush(Color.Black)
                tg.FillRectangle(brush, 0, 0, ctls.Width, ctls.Height)
                brush.Dispose()
                tg.Dispose()
                row.Item(PD_IMAGEDATA_HEIGHT) = ctls.Size.Height * PD_PIXELSMM_Y / S_RATE

            ' Types 11 and 12 size the control straight from the row's millimetres at the current
            ' zoom and write nothing back.
            Case 11, 12
                ctls.Height = CInt(DirectCast(row(PD_IMAGEDATA_HEIGHT), Single) / PD_PIXELSMM_Y * S_RATE)
                ctls.Width = CInt(DirectCast(row(PD_IMAGEDATA_WIDTH), Single) / PD_PIXELSMM_X * S_RATE)

            Case 7 'グラフィック
                SsizeGraphic(row)

            ' The remaining types are measured text. Label 0 derives a pixel size from digits,
            ' pitch and auto-wrap settings. Label 1 stores the control's size and position back
            ' into the row in millimetres.
            Case Else
                Dim xFont As Font
                Dim sngHenpei As Single

                Dim intDirectDigits As Integer
                Dim StringSize As Size
                Dim NumericDigits As Integer
                Dim AutoWidth As Integer
                Dim AutoHeight As Integer
                Dim TitNoFrameB As String
                Dim AutoB As String
                Dim AutoE As String
                Dim AutoBB As String
                Dim AutoBE As String
                Dim TitNoFrameDeta As String()
                Dim TitAutoStr As String
                Dim wSiki As String

                'アライメント
                Select Case DirectCast(row(PD_IMAGEDATA_ALIGN), Byte)

                    ' With alignment 4 to 6, types 1 to 3 are still measured. Other types take
                    ' their size from the row and skip measuring. With any other alignment, a row
                    ' whose ImgBarType is non-zero keeps its current control size and only writes
                    ' it back.
                    Case 4 To 6
                        If 0 < wType AndAlso 4 > wType Then
                            GoTo 0
                        Else
                            'ID、日付、商品コード
                            ctls.Size = New Size(CInt(DirectCast(row(PD_IMAGEDATA_WIDTH), Single) / PD_PIXELSMM_X * S_RATE), CInt(DirectCast(row(PD_IMAGEDATA_HEIGHT), Single) / PD_PIXELSMM_Y * S_RATE))
                            GoTo 1
                        End If

                    Case Else
                        If 0 <> DirectCast(row("ImgBarType"), Byte) Then
                            GoTo 1
                        End If

                End Select
                '0:左詰 1:中央詰 2:右詰 3:均等

0:
                ' Measurement starts here, either by falling through from the alignment check or
                ' through GoTo 0.
                xFont = CType(row(PD_IMAGEDATAwFont), Font)

                ' A null ImgHenpei, or one below 1, is stored back as 100 first. It then becomes
                ' the factor sngHenpei, so 100 gives 1.0 and 80 gives 0.8.
                If row("ImgHenpei") Is DBNull.Value Then
                    row("ImgHenpei") = 100
                Else
                    If DirectCast(row("ImgHenpei"), Integer) < 1 Then row("ImgHenpei") = 100
                End If
                sngHenpei = DirectCast(row("ImgHenpei"), Integer) * 0.01F
                intDirectDigits = 0
                TitNoFrameB = "00"
                AutoB = Nothing
                AutoE = Nothing


                ' Comparing a String with Nothing treats Nothing as an empty string, so this block
                ' runs only for a non-empty begin string.
                If Nothing <> row(PD_IMAGEDATAwStringBegin).ToString Then
                    '開始括弧2文字以上なら2文字目から桁数として扱う
                    intDirectDigits = P_SJis.GetByteCount(row(PD_IMAGEDATAwStringBegin).ToString) - 1
                    ' The first character is treated as the bracket, and everything after it
                    ' counts toward the digits. For example, a begin string of "(AB" adds 2 to
                    ' intDirectDigits, sets AutoB to "AB", and puts "(" into TitNoFrameB.
                    AutoB = row(PD_IMAGEDATAwStringBegin).ToString.Substring(1)

                    TitNoFrameB = row(PD_IMAGEDATAwStringBegin).ToString.Substring(0, 1) & TitNoFrameB.Substring(1, 1)

                End If
                ' The end string works the same way. Its extra bytes add to intDirectDigits, and
                ' its first character replaces the second character of TitNoFrameB.
                If Nothing <> row(PD_IMAGEDATAwStringEnd).ToString Then
                    '終了括弧2文字以上なら2文字目から桁数として扱う
                    intDirectDigits = intDirectDigits + P_SJis.GetByteCount(row(PD_IMAGEDATAwStringEnd).ToString) - 1
                    AutoE = row(PD_IMAGEDATAwStringEnd).ToString.Substring(1)

                    TitNoFrameB = TitNoFrameB.Substring(0, 1) & row(PD_IMAGEDATAwStringEnd).ToString.Substring(0, 1)
                End If

                '優先順位
                '数値枠入
                '書式入力  枠入の桁数設定より優先
                '書式選択


                '数値枠入
                NumericDigits = 0
                wFormat = row("ImgFormat").ToString
                If Nothing <> wFormat Then
                    ' PadRight(4) lets a format shorter than four characters be compared without
                    ' Substring throwing.
                    If wFormat.PadRight(4).Substring(0, 4) = "数値枠入" Then

                        ' The text after the "数値枠入" prefix is split on ";". Only the first part
                        ' goes to PF_NUMERICFRAMING, and the P_SJis byte count of its result is
                        ' the digit count.
                        TitNoFrameDeta = Split(wFormat.Substring(4), ";", -1)

                        NumericDigits = P_SJis.GetByteCount(PF_NUMERICFRAMING(TitNoFrameDeta(0)))
                        ' If the framing result is empty, NumericDigits becomes the negative field
                        ' digit count, so it can never exceed wTitNo in the checks below.
                        If 0 = NumericDigits Then
                            NumericDigits = NumericDigits - DirectCast(row(PD_IMAGEDATAwFieldDigit), Integer)
                        End If

                    Else
                        ' Any other format gives the number of bytes by which the format is longer
                        ' than the field digits. For example, a 12-byte format with 5 field digits
                        ' gives 7.
                        NumericDigits = P_SJis.GetByteCount(wFormat) - DirectCast(row(PD_IMAGEDATAwFieldDigit), Integer)
                    End If
                End If


                '先頭0有り↑で桁数決定
                Dim wTitNo As Integer
                ' The digit count wTitNo comes from the field digits or from NumericDigits,
                ' whichever is larger. The exception is a wSiki without "空白" or "漢数字", whose
                ' characters 5 to 7 give a fixed count whenever it is non-zero. Integer.Parse
                ' throws on a short or non-numeric wSiki, and the outer Try has no Catch.
                wSiki = row(PD_IMAGEDATA_SIKI).ToString
                If Nothing = wSiki Then
                    wTitNo = DirectCast(row(PD_IMAGEDATAwFieldDigit), Integer)
                    If wTitNo < NumericDigits Then
                        wTitNo = NumericDigits
                    End If
                Else
                    If -1 = wSiki.IndexOf("空白") AndAlso -1 = wSiki.IndexOf("漢数字") Then
                        '数字のみ↑定義最大値
                        wTitNo = Integer.Parse(wSiki.Substring(4, 3))
                        If 0 = wTitNo Then
                            wTitNo = DirectCast(row(PD_IMAGEDATAwFieldDigit), Integer)
                            If wTitNo < NumericDigits Then
                                wTitNo = NumericDigits
                            End If
                        End If
                    Else
                        wTitNo = DirectCast(row(PD_IMAGEDATAwFieldDigit), Integer)
                        If wTitNo < NumericDigits Then
                            wTitNo = NumericDigits
                        End If
                    End If

                    '半角限定の場合最大桁数が2倍になる
                    If "1" = wSiki.Substring(0, 1) Then
                        ' A wSiki beginning with "1" doubles the count. For example, 6 digits
                        ' become 12.
                        wTitNo = wTitNo * 2
                    End If

                End If



                ' Bracket bytes are added last, so the stored digit count also covers the extra
                ' characters from the begin and end strings.
                wTitNo = wTitNo + intDirectDigits


                row(PD_IMAGEDATAwDigit) = wTitNo

                If xFont Is Nothing Then
                    infoSF.FormatFlags = 0
                Else
                    If xFont.GdiVerticalFont Then
                        infoSF.FormatFlags = StringFormatFlags.DirectionVertical Or StringFormatFlags.DirectionRightToLeft
                    Else
                        infoSF.FormatFlags = 0
                    End If
                End If

                Try
                    ' Sizes measured here are unzoomed pixels, and S_RATE is applied only when the
                    ' control is sized. Text types 0, 4 and 5 measure the real text only when its
                    ' byte count equals wTitNo. In every other case, wTitNo zeros are measured.
                    Select Case wType
                        Case 0, 4, 5 'テキストの場合

                            If wTitNo = P_SJis.GetByteCount(row(PD_IMAGEDATA_TEXT).ToString) Then
                                StringSize = TextRenderer.MeasureText(g, row(PD_IMAGEDATA_TEXT).ToString, xFont)
                            Else
                                StringSize = TextRenderer.MeasureText(g, StrDup(wTitNo, "0"c), xFont)
                            End If

                        Case Else
                            'ID、日付、及び複数列入等（選択項目）であっても、右詰、中央の場合０が必要
                            If DirectCast(row(PD_IMAGEDATA_ALIGN), Byte) < 4 Then
                                StringSize = TextRenderer.MeasureText(g, StrDup(wTitNo, "0"c), xFont)
                            Else
                                ' With alignment 4 or above, the size comes from the row's
                                ' millimetres and nothing is measured.
                                StringSize = New Size(Math.Ceiling(DirectCast(row(PD_IMAGEDATA_WIDTH), Single) / PD_PIXELSMM_X), Math.Ceiling(DirectCast(row(PD_IMAGEDATA_HEIGHT), Single) / PD_PIXELSMM_Y))
                            End If

                    End Select

                Catch exC As Exception
                    ' If measuring fails for any reason, such as a missing font or an invalid
                    ' digit count, the size falls back to the row's stored millimetres.
                    StringSize = New Size(Math.Ceiling(DirectCast(row(PD_IMAGEDATA_WIDTH), Single) / PD_PIXELSMM_X), Math.Ceiling(DirectCast(row(PD_IMAGEDATA_HEIGHT), Single) / PD_PIXELSMM_Y))

                End Try

                infoSF.FormatFlags = 0


                If 0 = wTitNo Then
                    '文字数が0の場合
                    Text_width = StringSize.Width
                Else
                    Text_width = Convert.ToInt32(Math.Ceiling(StringSize.Width \ wTitNo))
                End If
                ' Text_Ancnor holds the height of one line. The line-spacing calculation below
                ' adds it once, for the first line.
                Text_Ancnor = StringSize.Height

                ' When AUTOSET is 0, the width is chosen in this order: a pitch gives digits ×
                ' pitch, then AUTOWIDTH gives a fixed width, and otherwise the measured width is
                ' scaled by sngHenpei. For example, 120 pixels × 0.8 gives 96.
                If 0 = DirectCast(row(PD_IMAGEDATA_AUTOSET), Byte) Then
                    If 0.0F = DirectCast(row(PD_IMAGEDATA_PICH), Single) Then
                        If 0.0F = DirectCast(row(PD_IMAGEDATA_AUTOWIDTH), Single) Then
                            StringSize = New Size(Math.Ceiling(StringSize.Width * sngHenpei), StringSize.Height)
                        Else
                            StringSize = New Size(Math.Ceiling(DirectCast(row(PD_IMAGEDATA_AUTOWIDTH), Single) / PD_PIXELSMM_X), StringSize.Height)
                        End If
                    Else
                        ' For example, 8 digits at a pitch of 2.5 mm give 20 mm, converted to
                        ' unzoomed pixels.
                        StringSize = New Size(Math.Ceiling(wTitNo * (DirectCast(row(PD_IMAGEDATA_PICH), Single) / PD_PIXELSMM_X)), StringSize.Height)
                    End If
                Else
                    '幅自動
                    '横書きはできない
                    StringSize = New Size(Math.Ceiling(DirectCast(row(PD_IMAGEDATA_AUTOWIDTH), Single) / PD_PIXELSMM_X), StringSize.Height)

                    'ピッチ指定がある場合
                    g.PageUnit = GraphicsUnit.Millimeter
                    ' AutoPitch is the full text length used to count wrapped lines. Type 0
                    ' measures zeros or uses pitch × the text's byte count. Other types also
                    ' handle vertical fonts, where each character adds one font height, or double
                    ' the pitch when a pitch is set.
                    If 0 = wType Then
                        If 0.0F = DirectCast(row(PD_IMAGEDATA_PICH), Single) Then
                            AutoPitch = TextRenderer.MeasureText(g, StrDup(wTitNo, "0"c), CType(row(PD_IMAGEDATAwFont), Font)).Width
                        Else
                            AutoPitch = DirectCast(row(PD_IMAGEDATA_PICH), Single) * P_SJis.GetByteCount(row(PD_IMAGEDATA_TEXT).ToString)
                        End If
                    Else
                        If 0.0F = DirectCast(row(PD_IMAGEDATA_PICH), Single) Then
                            If xFont.GdiVerticalFont Then
                                AutoPitch = xFont.GetHeight() * PD_PIXELSMM_Y * wTitNo
                            Else
                                AutoPitch = TextRenderer.MeasureText(g, StrDup(wTitNo, "0"c), xFont).Width
                            End If

                        Else
                            If xFont.GdiVerticalFont Then
                                AutoPitch = DirectCast(row(PD_IMAGEDATA_PICH), Single) * wTitNo * 2
                            Else
                                AutoPitch = DirectCast(row(PD_IMAGEDATA_PICH), Single) * wTitNo
                            End If
                        End If
                    End If

                    ' PageUnit is set back to Pixel before any later measurement uses g.
                    g.PageUnit = GraphicsUnit.Pixel

                    '行数の算出
                    '1行に入る文字数の算出
                    If 0.0F = AutoPitch Then
                        '横書きの場合
                        If 0 = ctls.Size.Width Then
                            AutoHeight = sngHenpei
                        Else

                            AutoHeight = Math.Ceiling(sngHenpei / StringSize.Width)
                        End If
                    Else
                        '縦書か定ピッチ
                        If 0 = ctls.Size.Width Then
                            ' The line count is the full text length divided by the width of one
                            ' line, rounded up. For example, AutoPitch 300 with a scale factor of
                            ' 1 and a width of 120 gives 3 lines.
                            AutoHeight = Math.Ceiling(AutoPitch * sngHenpei)
                        Else
                            'ピッチ指定がされている場合
                            If 0.0F = DirectCast(row(PD_IMAGEDATA_PICH), Single) Then
                                AutoHeight = Math.Ceiling(AutoPitch * sngHenpei / StringSize.Width)
                            Else
                                '文字列長計算
                                AutoHeight = Math.Ceiling(AutoPitch / StringSize.Width)
                            End If
                        End If
                    End If

                    Dim Tw_AutoWidth As Single

                    Select Case DirectCast(row(PD_IMAGEDATA_AUTOSET), Byte)

                        ' Mode 1 keeps everything on one line. If the scaled text is longer than
                        ' AUTOWIDTH, sngHenpei is reduced to fit and the width is set to
                        ' AUTOWIDTH. For example, AutoPitch 50 with AUTOWIDTH 40 gives 0.8.
                        Case 1
                            '全体自動幅
                            Tw_AutoWidth = DirectCast(row(PD_IMAGEDATA_AUTOWIDTH), Single)
                            If AutoPitch * sngHenpei > Tw_AutoWidth Then
                                sngHenpei = Tw_AutoWidth / AutoPitch
                                StringSize = New Size(Math.Ceiling(Tw_AutoWidth / PD_PIXELSMM_X), StringSize.Height)

                            End If

                        ' Mode 2 counts wrapped lines. When ImgAutoBegin is set, each wrapped line
                        ' starts with that prefix, so its width is charged again at every wrap.
                        Case 2
                            '行間自動幅
                            If "" <> (row("ImgAutoBegin").ToString) Then
                                'エージングテキストの取得 
                                TitAutoStr = row(PD_IMAGEDATA_TEXT).ToString
                                '最終行のフィールドの場合をカバーするためにもう一度桁数を算出
                                If P_SJis.GetByteCount(TitAutoStr & AutoB & AutoE) < wTitNo Then
                                    ' If the text plus its bracket remainders is shorter than
                                    ' wTitNo bytes, wTitNo zeros are used instead, so the line
                                    ' count covers the widest possible value.
                                    AutoBB = New String("0"c, wTitNo)
                                Else
                                    AutoBB = TitAutoStr & AutoB & AutoE
                                End If

                                If 0.0F = DirectCast(row(PD_IMAGEDATA_PICH), Single) Then

                                    '縦書
                                    AutoHeight = 1

                                    AutoBE = Nothing
                                    Tw_AutoWidth = DirectCast(row(PD_IMAGEDATA_AUTOWIDTH), Single) / PD_PIXELSMM_X

                                    ' Without a pitch, each character is measured in pixels and
                                    ' scaled by sngHenpei. When the running total passes
                                    ' AUTOWIDTH, a line is added and the total restarts at the
                                    ' width of the prefix plus the current character.
                                    For linecnt = 0 To AutoBB.Length - 1
                                        wLwith = TextRenderer.MeasureText(g, AutoBB.Substring(linecnt, 1), xFont).Width * sngHenpei
                                        AutoWidth = AutoWidth + wLwith
                                        If AutoWidth > Tw_AutoWidth Then
                                            AutoHeight = AutoHeight + 1
                                            AutoBE = row("ImgAutoBegin").ToString
                                            AutoWidth = TextRenderer.MeasureText(g, AutoBE, xFont).Width * sngHenpei + wLwith
                                        End If
                                        AutoBE = AutoBE & AutoBB.Substring(linecnt, 1)
                                    Next

                                Else
                                    '横書き
                                    AutoHeight = 1

                                    Dim Maxwidth As Single = DirectCast(row(PD_IMAGEDATA_AUTOWIDTH), Single)
                                    Dim Nowwidth As Single = 0
                                    Dim AutoSpase As Single = P_SJis.GetByteCount(row("ImgAutoBegin").ToString) * DirectCast(row(PD_IMAGEDATA_PICH), Single)
                                    ' For example, with a pitch of 2, AUTOWIDTH 10, a 1-byte
                                    ' prefix and six single-byte characters, the total runs 2, 4,
                                    ' 6, 8, 10, 12. At 12 a second line starts, and the total
                                    ' restarts at 4.
                                    For linecnt = 0 To AutoBB.Length - 1
                                        ' A line is counted each time the running width passes the
                                        ' auto width, and it restarts from the prefix width on each wrap.
                                        Nowwidth = Nowwidth + (P_SJis.GetByteCount(AutoBB.Substring(linecnt, 1)) * DirectCast(row(PD_IMAGEDATA_PICH), Single))
                                        If Nowwidth > Maxwidth Then
                                            AutoHeight = AutoHeight + 1
                                            Nowwidth = AutoSpase + (P_SJis.GetByteCount(AutoBB.Substring(linecnt, 1)) * DirectCast(row(PD_IMAGEDATA_PICH), Single))
                                        End If
                                    Next
                                End If
                            Else
                                'エージングテキストがない場合
                                If 0.0F = DirectCast(row(PD_IMAGEDATA_PICH), Single) Then
                                    ' Without a prefix or pitch, the line count is the millimetre
                                    ' width of wTitNo zeros divided by AUTOWIDTH. With a pitch, it
                                    ' is wTitNo × pitch / AUTOWIDTH rounded up, so 20 digits at
                                    ' 2.5 mm in 20 mm give 3 lines.
                                    AutoBB = New String("0"c, wTitNo)

                                    If xFont.GdiVerticalFont Then
                                        AutoHeight = Math.Ceiling(xFont.GetHeight() * PD_PIXELSMM_Y * wTitNo * sngHenpei / DirectCast(row(PD_IMAGEDATA_AUTOWIDTH), Single))
                                    Else
                                        AutoHeight = Math.Ceiling(PF_GETWIDTHMM_STRING(xFont, AutoBB, 0) * sngHenpei / DirectCast(row(PD_IMAGEDATA_AUTOWIDTH), Single))
                                    End If
                                Else
                                    '横書き
                                    AutoHeight = Math.Ceiling(wTitNo * DirectCast(row(PD_IMAGEDATA_PICH), Single) / DirectCast(row(PD_IMAGEDATA_AUTOWIDTH), Single))
                                End If
                            End If

                            ' With no line spacing, the height is one line × the line count.
                            ' Otherwise it is spacing × (lines − 1) plus one line height. For
                            ' example, 3 lines with 5 mm spacing give 10 mm converted to pixels,
                            ' plus Text_Ancnor.
                            wLineSpace = DirectCast(row(PD_IMAGEDATA_AUTOLINES), Single)
                            If 0.0F = wLineSpace Then
                                StringSize = New Size(StringSize.Width, StringSize.Height * AutoHeight)
                            Else
                                StringSize = New Size(StringSize.Width, CInt(Math.Ceiling(wLineSpace / PD_PIXELSMM_Y * (AutoHeight - 1))) + Text_Ancnor)
                            End If

                    End Select

                End If

                ' Text rotated by 90 or 270 degrees swaps width and height.
                Select Case DirectCast(row(PD_IMAGEDATA_KAKUDO), Integer)
                    Case 90, 270
                        StringSize = New Size(StringSize.Height, StringSize.Width)
                End Select


                ' A width or height under 1 pixel leaves the control and the row untouched.
                If 1 > StringSize.Width OrElse 1 > StringSize.Height Then
                    Exit Sub
                End If

                ' Only at this point is the unzoomed measurement scaled by S_RATE.
                ctls.Size = New Size(CInt(StringSize.Width * S_RATE), CInt(StringSize.Height * S_RATE))

1:
                ' Label 1 is the shared write-back. The GoTo paths arrive here with the control
                ' size they set or kept.
                row(PD_IMAGEDATAwCtlHeight) = ctls.Height
                row(PD_IMAGEDATAwCtlWidth) = ctls.Width

                Dim wrate As Single = 1 / S_RATE

                'Format Table
                row(PD_IMAGEDATA_WIDTH) = ((ctls.Size.Width) * PD_PIXELSMM_X) * wrate
                ' Pixels are converted back to millimetres by undoing the zoom. For example, 96
                ' pixels at S_RATE 2 count as 48 unzoomed pixels before PD_PIXELSMM is applied.
                row(PD_IMAGEDATA_HEIGHT) = ((ctls.Size.Height) * PD_PIXELSMM_Y) * wrate

                If 11 = wType OrElse 12 = wType Then
                    row(PD_IMAGEDATA_TOP) = ctls.Top * PD_PIXELSMM_Y * wrate
                    row(PD_IMAGEDATA_LEFT) = ctls.Left * PD_PIXELSMM_X * wrate
                Else
                    ' The paper margins are subtracted so the stored position matches the margin
                    ' that SresizeControl adds.
                    row(PD_IMAGEDATA_TOP) = (ctls.Top * PD_PIXELSMM_Y * wrate) - S_PAPERMARGIN_TOP
                    row(PD_IMAGEDATA_LEFT) = (ctls.Left * PD_PIXELSMM_X * wrate) - S_PAPERMARGIN_LEFT
                End If

        End Select

        Finally
        ' This runs on every exit from the Try, including the early Exit Sub and an exception from
        ' parsing wSiki.
        g.Dispose()
        gg.Dispose()
        End Try
    End Sub

End Class
