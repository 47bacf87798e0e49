' Converts each layout row's stored position and size into pixel bounds for its PictureBox, and
' for text rows writes the measured result back into the row. Stored values become pixels by
' dividing by PD_PIXELSMM_X or PD_PIXELSMM_Y and multiplying by the zoom S_RATE. The write-back
' does the inverse, so the two directions must stay matched. S_RESIZECONTROL walks every row of
' S_DATATABLE_FORMAT and finds each control by name. S_TARGETRESIZE works on one row whose control
' object is stored in the row; it hands graphics to S_SIZEGRAPHIC and barcodes to S_SIZEBARCODE,
' and sizes text boxes to fit their content.
Option Explicit On
Option Strict Off
Imports VB = Microsoft.VisualBasic
Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    '****************************************************************
    'サイズ再設定
    '****************************************************************
    Private Sub S_RESIZECONTROL()

        Dim workRateH As Single
        Dim workRateV As Single

        Dim i As Integer
        Dim workCtl As PictureBox
        Dim workType As Integer

        Dim workTop As Single
        Dim workLeft As Single
        Dim workWidth As Single
        Dim workHeight As Single

        Dim workType2 As Byte
        Dim workSlope As Byte

        ' Per-axis factor that turns a stored coordinate into control pixels. With S_RATE 2 and
        ' PD_PIXELSMM_X 0.25, the factor is 8, so a left of 10 plus a margin of 5 becomes 120
        ' pixels.
        workRateH = S_RATE / PD_PIXELSMM_X
        workRateV = S_RATE / PD_PIXELSMM_Y

        For Each R_ROW_FORMAT As DataRow In S_DATATABLE_FORMAT.Rows
            ' Deleted rows keep their entry in the table, so they have to be skipped here rather
            ' than being absent from it.
            If CBool(R_ROW_FORMAT("CtlDelete")) = True Then Continue For

            ' Any failure in one row, such as a missing control name, a null column or a failed
            ' conversion, is swallowed by the empty Catch, so the remaining rows are still laid
            ' out.
            Try
                workTop = CSng(R_ROW_FORMAT(PD_IMAGEDATA_TOP))
                workLeft = CSng(R_ROW_FORMAT(PD_IMAGEDATA_LEFT))
                workWidth = CSng(R_ROW_FORMAT(PD_IMAGEDATA_WIDTH))
                workHeight = CSng(R_ROW_FORMAT(PD_IMAGEDATA_HEIGHT))

                ' The control is looked up by the row's CtlName among the children of
                ' S_MAINPICTUREBOX; the other methods instead take it from the row's
                ' control-object column.
                workCtl = S_MAINPICTUREBOX.Controls(R_ROW_FORMAT("CtlName").ToString)
                workType = CInt(R_ROW_FORMAT(PD_IMAGEDATA_TYPE))
                With workCtl
                    Select Case workType
                        Case 7 'グラフィック
                            workType2 = CByte(R_ROW_FORMAT(PD_IMAGEDATA_GRAPHICTYPE))
                            workSlope = CByte(R_ROW_FORMAT(PD_IMAGEDATA_GRAPHICSLOPE))
                            ' A plain line with slope code 2 is drawn horizontally. The stored
                            ' height is forced to 0 in the DataRow itself, so this pass also
                            ' changes the table data.
                            If workType2 = 0 AndAlso workSlope = 2 Then '傾き４５度から水平に変わる場合
                                R_ROW_FORMAT(PD_IMAGEDATA_HEIGHT) = 0
                                .Left = CInt((workLeft + S_PAPERMARGIN_LEFT) * workRateH)
                                ' Top is raised by half the line thickness so the drawn stroke is
                                ' centred on the stored top coordinate.
                                .Top = CInt((workTop + S_PAPERMARGIN_TOP - CSng(R_ROW_FORMAT(PD_IMAGEDATA_GRAPHICLINE)) * 0.5F) * workRateV)
                                .Width = CInt(workWidth * workRateH)
                                ' Lines thinner than 0.3 are drawn as if 1 unit thick, so a
                                ' hairline still gets a visible height.
                                If 0.3F > CSng(R_ROW_FORMAT(PD_IMAGEDATA_GRAPHICLINE)) Then
                                    .Height = CInt((1) * workRateV)
                                Else
                                    .Height = CInt((CSng(R_ROW_FORMAT(PD_IMAGEDATA_GRAPHICLINE))) * workRateV)
                                End If
                            ElseIf workType2 = 0 AndAlso workSlope = 3 Then '傾き４５度から垂直に変わる場合
                                ' Slope code 3 is the vertical counterpart of the horizontal case:
                                ' the stored width is zeroed in the row, and left is shifted by
                                ' half the line thickness.
                                R_ROW_FORMAT(PD_IMAGEDATA_WIDTH) = 0
                                .Left = CInt((workLeft + S_PAPERMARGIN_LEFT - CSng(R_ROW_FORMAT(PD_IMAGEDATA_GRAPHICLINE)) * 0.5F) * workRateH)
                                .Top = CInt((workTop + S_PAPERMARGIN_TOP) * workRateV)
                                If 0.3F > CSng(R_ROW_FORMAT(PD_IMAGEDATA_GRAPHICLINE)) Then
                                    ' For a thin vertical line the width is CInt(S_RATE), with no
                                    ' PD_PIXELSMM_X factor applied.
                                    .Width = CInt((1) * S_RATE)
                                Else
                                    .Width = CInt((CSng(R_ROW_FORMAT(PD_IMAGEDATA_GRAPHICLINE))) * workRateH)
                                End If
                                .Height = CInt(workHeight * workRateV)
                            ElseIf workType2 = 0 Then
                                .Left = CInt((workLeft + S_PAPERMARGIN_LEFT) * workRateH)
                                .Top = CInt((workTop + S_PAPERMARGIN_TOP) * workRateV)
                                .Width = CInt(workWidth * workRateH)
                                .Height = CInt(workHeight * workRateV)
                            Else '塗り潰し
                                ' Fills are inset by one pixel on the left and top and made two
                                ' pixels narrower; the height is not reduced.
                                .Left = CInt((workLeft + S_PAPERMARGIN_LEFT) * workRateH) + 1
                                .Top = CInt((workTop + S_PAPERMARGIN_TOP) * workRateV) + 1
                                .Width = CInt(workWidth * workRateH) - 2
                                .Height = CInt(workHeight * workRateV)
                            End If
                        ' Types 11 and 12 are positioned without the paper margins. Every other
                        ' type has S_PAPERMARGIN_LEFT and S_PAPERMARGIN_TOP added before scaling.
                        Case 11, 12
                            .Left = CInt(workLeft * workRateH)
                            .Top = CInt(workTop * workRateV)
                            .Width = CInt(workWidth * workRateH)
                            .Height = CInt(workHeight * workRateV)
                        Case Else
                            .Left = CInt((workLeft + S_PAPERMARGIN_LEFT) * workRateH)
                            .Top = CInt((workTop + S_PAPERMARGIN_TOP) * workRateV)
                            .Width = CInt(workWidth * workRateH)
                            .Height = CInt(workHeight * workRateV)
                    End Select
                End With

            Catch ex As Exception
            End Try
        Next R_ROW_FORMAT

    End Sub

    ''' <summary>
    ''' Sizes a graphic row's PictureBox, taken from the row's control-object column, from its
    ''' stored rectangle, line thickness, graphic type and slope.
    ''' </summary>
    Private Sub S_SIZEGRAPHIC(ByVal row As DataRow)

        Dim graphicRateY As Single 'Y方向比率(pixels/mm)
        Dim graphicRateX As Single 'X方向比率(pixels/mm)

        Dim g_graphicline As Single
        Dim g_Top As Single
        Dim g_Left As Single
        Dim g_Width As Single
        Dim g_Height As Single
        Dim g_graphic As PictureBox

        Dim g_type As Byte

        ' The Y-named rate is built from PD_PIXELSMM_X and the X-named rate from PD_PIXELSMM_Y. In
        ' the code below, graphicRateY scales left and width, and graphicRateX scales top and
        ' height.
        graphicRateY = 1 / PD_PIXELSMM_X
        graphicRateX = 1 / PD_PIXELSMM_Y

        '基本
        g_graphicline = CSng(row(PD_IMAGEDATA_GRAPHICLINE)) * graphicRateY * S_RATE
        g_Top = CSng(row(PD_IMAGEDATA_TOP))
        g_Left = CSng(row(PD_IMAGEDATA_LEFT))
        g_Width = CSng(row(PD_IMAGEDATA_WIDTH))
        g_Height = CSng(row(PD_IMAGEDATA_HEIGHT))
        ' The cast fails if the column does not hold a PictureBox; this method has no handler of
        ' its own.
        g_graphic = CType(row(PD_IMAGEDATAwCtlObj), Windows.Forms.PictureBox)

        g_type = CByte(row(PD_IMAGEDATA_GRAPHICTYPE))

        With g_graphic
            If g_type = 0 Then
                Select Case CByte(row(PD_IMAGEDATA_GRAPHICSLOPE)) '傾き
                    Case 2
                        .Left = CInt((g_Left + S_PAPERMARGIN_LEFT) * graphicRateY * S_RATE)
                        .Width = CInt(g_Width * graphicRateY * S_RATE)
                        ' g_graphicline is already in pixels here. A stroke under one pixel gets a
                        ' fixed 2-pixel height, with top raised by S_RATE pixels.
                        If g_graphicline < 1 Then
                            .Top = CInt(((g_Top + S_PAPERMARGIN_TOP) * graphicRateX - 1) * S_RATE)
                            .Height = 2
                        Else
                            ' A thicker horizontal line is centred on its top coordinate by
                            ' subtracting half the thickness, then padded by 2 pixels in height.
                            .Top = CInt((g_Top + S_PAPERMARGIN_TOP) * graphicRateX * S_RATE - g_graphicline * 0.5)
                            .Height = CInt(g_graphicline + 2)
                        End If
                    Case 3
                        .Top = CInt((g_Top + S_PAPERMARGIN_TOP) * graphicRateX * S_RATE)
                        .Height = CInt(g_Height * graphicRateX * S_RATE)
                        ' Vertical counterpart of the horizontal case: a thin stroke becomes 2
                        ' pixels wide, and a thick one is centred on left and padded by 2 pixels.
                        If g_graphicline < 1 Then
                            .Left = CInt(((g_Left + S_PAPERMARGIN_LEFT) * graphicRateY - 1) * S_RATE)
                            .Width = 2
                        Else
                            .Left = CInt((g_Left + S_PAPERMARGIN_LEFT) * graphicRateY * S_RATE - g_graphicline * 0.5)
                            .Width = CInt(g_graphicline + 2)
                        End If
                    Case Else
                        ' For other slopes, top is raised by half the line thickness and the
                        ' height is grown by the full thickness, so the stroke fits inside the
                        ' box. Both terms are then multiplied by S_RATE.
                        .Location = New System.Drawing.Point( _
                            CType(((g_Left + S_PAPERMARGIN_LEFT) * graphicRateY * S_RATE), Integer), _
                            CType(((g_Top + S_PAPERMARGIN_TOP) * graphicRateX - g_graphicline / 2) * S_RATE, Integer))
                        .Size = New System.Drawing.Size( _
                            CType((g_Width * graphicRateY * S_RATE), Integer), _
                            CType((g_Height * graphicRateX + g_graphicline) * S_RATE, Integer))
                End Select
            Else '塗り潰し
                ' A fill (graphic type not 0) uses the stored rectangle with the margins, with no
                ' line-thickness adjustment.
                .Location = New System.Drawing.Point( _
                    CType(((g_Left + S_PAPERMARGIN_LEFT) * graphicRateY * S_RATE), Integer), _
                    CType(((g_Top + S_PAPERMARGIN_TOP) * graphicRateX * S_RATE), Integer))
                .Size = New System.Drawing.Size( _
                    CType((g_Width * graphicRateY * S_RATE), Integer), _
                    CType((g_Height * graphicRateX * S_RATE), Integer))
            End If
        End With

    End Sub

    ''' <summary>
    ''' Places a barcode row's control. Its size comes from the dedicated barcode dimensions when
    ''' they are non-zero.
    ''' </summary>
    Private Sub S_SIZEBARCODE(ByVal row As DataRow) '20161017

        Dim workBarHeight As Single = 0
        Dim workBarWidth As Single = 0
        Dim workRateY As Single
        Dim workRateX As Single
        Dim wBarcode As PictureBox

        ' Unlike in S_SIZEGRAPHIC, these rates already include S_RATE, so the values below are
        ' multiplied only once.
        workRateX = 1 / PD_PIXELSMM_X * S_RATE
        workRateY = 1 / PD_PIXELSMM_Y * S_RATE
        wBarcode = CType(row(PD_IMAGEDATAwCtlObj), Windows.Forms.PictureBox)

        ' ImgBarHeight and ImgBarWidth override the row's general height and width only when
        ' non-zero; 0 means "use the row rectangle".
        If 0 <> CSng(row("ImgBarHeight")) Then
            workBarHeight = CSng(row("ImgBarHeight"))
        Else
            workBarHeight = CSng(row(PD_IMAGEDATA_HEIGHT))
        End If
        If 0 <> CSng(row("ImgBarWidth")) Then
            workBarWidth = CSng(row("ImgBarWidth"))
        Else
            workBarWidth = CSng(row(PD_IMAGEDATA_WIDTH))
        End If

        ' Point and Size take Integers, so under Option Strict Off these Single expressions are
        ' implicitly rounded to whole pixels.
        wBarcode.Location = _
                                New System.Drawing.Point( _
                                    (CSng(row(PD_IMAGEDATA_LEFT)) + S_PAPERMARGIN_LEFT) * workRateX, _
                                    (CSng(row(PD_IMAGEDATA_TOP)) + S_PAPERMARGIN_TOP) * workRateY)
        wBarcode.Size = _
                        New System.Drawing.Size( _
                            workBarWidth * workRateX, _
                            workBarHeight * workRateY)

    End Sub

    ''' <summary>
    ''' Resizes one row's control to fit its content and records the final pixel bounds back into
    ''' the row. It handles bars, images, graphics, barcodes and text.
    ''' </summary>
    Private Sub S_TARGETRESIZE(ByVal row As DataRow)
        '伸縮は中身に合わせてリサイズする

        Dim bmp As Bitmap = New Bitmap(S_MAINPICTUREBOX.Width, S_MAINPICTUREBOX.Height)
        ' An off-screen bitmap the size of the main picture box gives a Graphics used only for
        ' text measurement. Both are disposed in the Finally, including on the early Exit Sub
        ' paths.
        Dim g As Graphics = Graphics.FromImage(bmp)

        Dim workCtl As PictureBox
        Dim workType As Integer
        Dim wGr As Graphics

        Dim swData As Single = 0 '濃度
        Dim swAdjustWH As Single = 1 '濃度によるサイズ調整前・後比率
        Dim swAdjustHW As Single = 1
        Dim workX1 As Single = 0 '文字列全体の幅
        Dim iAutoCount As Integer = 0
        Dim stFormats As New System.Drawing.StringFormat()
        Dim sbBrush As System.Drawing.Brush
        Dim i As Integer
        Dim iAutoSetPos As Integer = 0
        Dim iLoopLine As Integer
        Dim workLineHeight As Single '表示縦寸法
        Dim iLoopMoji As Integer

        Dim MojiHeight As Integer
        Dim MojiWidth As Integer
        Dim GetSize As Size
        Dim workSize As Size
        Dim workHenkou As Single
        Dim wDigit As Integer
        Dim wText As String = ""
        Dim workBoxWidth As Single 'ボックスの横幅
        Dim workRate As Single
        Dim workControlType As Integer
        Dim workBarcode As String = ""

        Try
        ' The control object and the type code drive the whole dispatch. Type 6 is a filled bar,
        ' 11 and 12 are sized from the row alone, 7 is a graphic, and everything else is treated
        ' as text or barcode.
        workCtl = CType(row(PD_IMAGEDATAwCtlObj), Windows.Forms.PictureBox)
        workControlType = CInt(row(PD_IMAGEDATA_TYPE))
        Select Case workControlType
            Case 6
                ' The bar's height follows the row's font height. Its background is replaced with
                ' a black bitmap of the new size. The old image is disposed only after the swap,
                ' so the control never holds a disposed image.
                workCtl.Height = CType(row(PD_IMAGEDATAwFont), Font).Height
                Dim workOldImage As Image = workCtl.BackgroundImage
                workCtl.BackgroundImage = New Bitmap(workCtl.Width, workCtl.Height)
                If workOldImage IsNot Nothing Then workOldImage.Dispose()
                wGr = Graphics.FromImage(workCtl.BackgroundImage)
                sbBrush = New SolidBrush(Color.Black)
                wGr.FillRectangle(sbBrush, 0, 0, workCtl.Width, workCtl.Height)
                wGr.Dispose()
                sbBrush.Dispose()
                ' Only the height is written back for type 6, converted from pixels to stored
                ' units by the inverse of the forward scaling.
                row(PD_IMAGEDATA_HEIGHT) = _
                                workCtl.Size.Height * _
                                    PD_PIXELSMM_Y / S_RATE
            Case 11, 12
                ' Types 11 and 12 get only their size from the row here; their location is left as
                ' it is.
                workCtl.Height = _
                      CInt(CSng(row(PD_IMAGEDATA_HEIGHT)) / PD_PIXELSMM_Y * S_RATE)
                workCtl.Width = _
                      CInt(CSng(row(PD_IMAGEDATA_WIDTH)) / PD_PIXELSMM_X * S_RATE)
            Case 7
                S_SIZEGRAPHIC(row)
            Case Else
                '文字ボックスなら
                Select Case CByte(row(PD_IMAGEDATA_ALIGN))
                    ' Alignment codes 4 to 6 allow variable scaling only for control types 1 to 3.
                    ' Other types jump straight to the write-back with no text sizing.
                    Case 4, 5, 6 '変倍可
                        Select Case workControlType
                            Case 1, 2, 3
                            Case Else
                                GoTo Exit_FORMAT
                        End Select
                    Case Else
                        ' A non-empty, non-zero ImgBarType marks a barcode. After S_SIZEBARCODE
                        ' places it, control jumps to the write-back label.
                        If "" <> row("ImgBarType").ToString() AndAlso CByte(row("ImgBarType")) <> 0 Then S_SIZEBARCODE(row) : GoTo BarcodeExit
                End Select
                ' An empty or sub-1 ImgHenpei is normalised to 100 in the row, so the scale factor
                ' below is never zero or negative.
                If "" = row("ImgHenpei").ToString _
                OrElse CInt(row("ImgHenpei")) < 1 Then
                    row("ImgHenpei") = 100
                End If
                '濃度設定
                swData = CInt(row("ImgHenpei")) * 0.01F

                '描画
                sbBrush = New SolidBrush(CType(row(PD_IMAGEDATAwFontColor), Color))

                'Autoによる行数・桁数設定
                iLoopMoji = 0
                Dim workAutoMojisu As String = "00"
                Dim workAutoBegin As String = Nothing
                Dim workAutoEnd As String = Nothing
                ' Each non-empty begin or end string adds its byte count minus one to the digit
                ' count. A two-byte begin string adds one digit. Its text after the first
                ' character is kept for the wrap calculation.
                If Nothing <> row(PD_IMAGEDATAwStringBegin).ToString() Then
                    iLoopMoji = P_SJis.GetByteCount(row(PD_IMAGEDATAwStringBegin).ToString) - 1
                    workAutoBegin = row(PD_IMAGEDATAwStringBegin).ToString.Substring(1) '１文字目以外
                    workAutoMojisu = row(PD_IMAGEDATAwStringBegin).ToString.Substring(0, 1) & workAutoMojisu.Substring(1, 1) '１文字目はスタート設定の１文字目入れる 
                End If
                If Nothing <> row(PD_IMAGEDATAwStringEnd).ToString() Then
                    iLoopMoji = iLoopMoji + P_SJis.GetByteCount(row(PD_IMAGEDATAwStringEnd).ToString) - 1
                    workAutoEnd = row(PD_IMAGEDATAwStringEnd).ToString.Substring(1) '１文字目以外
                    workAutoMojisu = workAutoMojisu.Substring(0, 1) & row(PD_IMAGEDATAwStringEnd).ToString.Substring(0, 1) '２文字目はエンド設定の１文字目入れる
                End If


                Dim workField As Integer = 0 'TAG項目自動対応
                Dim swWidthMoji As String = row("ImgFormat").ToString '文字列書式 TAG項目自動対応
                ' workField is the extra width a format string adds beyond the stored digit count.
                ' The four-character prefix check switches to measuring PF_NUMERICFRAMING's result
                ' for the rest of the format.
                If Nothing <> swWidthMoji Then
                    If swWidthMoji.PadRight(4).Substring(0, 4) = "数値枠入" Then
                        workField = P_SJis.GetByteCount(PF_NUMERICFRAMING(swWidthMoji.Substring(4)))
                        ' A framing result with zero bytes leaves workField at 0 instead of going
                        ' negative by the digit count.
                        If workField <> 0 Then workField = workField - CInt(row(PD_IMAGEDATAwDigit))
                    Else
                        workField = P_SJis.GetByteCount(swWidthMoji)
                        workField = workField - CInt(row(PD_IMAGEDATAwDigit))
                    End If
                End If

                swWidthMoji = row(PD_IMAGEDATA_SIKI).ToString
                ' With no expression, the digit count is the stored digits plus the begin/end and
                ' format extras. For a row with 5 digits, a two-byte begin string and no format,
                ' that gives 6.
                If Nothing = swWidthMoji Then '設定なしなら
                    '桁数は設定された文字数
                    wDigit = CInt(row(PD_IMAGEDATAwDigit)) + iLoopMoji + workField
                Else '「空白」「漢数字」は2012/05/09現在は対応せず設定された文字数
                    If -1 = swWidthMoji.IndexOf("空白") AndAlso
                       -1 = swWidthMoji.IndexOf("漢数字") Then '数値処理
                        ' Numeric expressions carry the digit count as three characters starting
                        ' at index 4, so the string must be at least seven characters long. A
                        ' value of 0 falls back to the computed count.
                        wDigit = CInt(swWidthMoji.Substring(4, 3))
                        If 0 = wDigit Then
                            wDigit = CInt(row(PD_IMAGEDATAwDigit)) + iLoopMoji + workField
                        End If
                    Else
                        wDigit = CInt(row(PD_IMAGEDATAwDigit)) + iLoopMoji + workField
                    End If
                End If
                ' The effective digit count is stored on the row as WorkDigit for use outside this
                ' method.
                row("WorkDigit") = wDigit

                If CType(row(PD_IMAGEDATAwFont), Font) Is Nothing Then
                    stFormats.FormatFlags = 0
                Else
                    If CType(row(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then '縦書フォント
                        stFormats.FormatFlags = System.Drawing.StringFormatFlags.DirectionRightToLeft Or _
                            System.Drawing.StringFormatFlags.DirectionVertical
                    Else
                        stFormats.FormatFlags = 0
                    End If
                End If

                Try
                    Select Case workControlType
                        Case 0, 4, 5
                            If wDigit = P_SJis.GetByteCount(row(PD_IMAGEDATA_TEXT).ToString) Then
                                GetSize = TextRenderer.MeasureText(g, row(PD_IMAGEDATA_TEXT).ToString, CType(row(PD_IMAGEDATAwFont), Font))
                            Else
                                GetSize = TextRenderer.MeasureText(g, StrDup(wDigit, "0"c), CType(row(PD_IMAGEDATAwFont), Font))
                            End If
                        Case Else
                            ' Alignment below 4 means no scaling, so the box must hold wDigit
                            ' characters at the font's natural size. Scalable boxes keep their
                            ' stored size instead.
                            If 4 > CByte(row(PD_IMAGEDATA_ALIGN)) Then '変倍しない文字サイズで桁数を入れられるか
                                GetSize = TextRenderer.MeasureText(g, StrDup(wDigit, "0"c), CType(row(PD_IMAGEDATAwFont), Font))
                            Else '変倍可
                                GetSize = New System.Drawing.Size( _
                                    CInt(CSng(row(PD_IMAGEDATA_WIDTH)) / PD_PIXELSMM_X), _
                                             CInt(CSng(row(PD_IMAGEDATA_HEIGHT)) / PD_PIXELSMM_Y))
                            End If
                    End Select
                Catch ex As Exception
                    ' If measurement fails, for example on a null font, the error is only written
                    ' to the console and the stored rectangle is used as the size.
                    Console.WriteLine(Me.Name + "/S_TARGETRESIZE" + vbCrLf + ex.Message)
                    GetSize = New System.Drawing.Size( _
                        CInt(CSng(row(PD_IMAGEDATA_WIDTH)) / PD_PIXELSMM_X), _
                                 CInt(CSng(row(PD_IMAGEDATA_HEIGHT)) / PD_PIXELSMM_Y))
                End Try

                stFormats.FormatFlags = 0 'スペースを前後に含めない（含める場合は定数)

                ' A zero digit count would divide by zero, so the whole measured width is taken as
                ' the per-character width.
                If wDigit = 0 Then '文字列なしのとき
                    MojiWidth = GetSize.Width * 1
                Else
                    MojiWidth = CInt(GetSize.Width / wDigit)
                End If
                ' MojiHeight is the single-line height, used later to size multi-line wrapped
                ' boxes.
                MojiHeight = GetSize.Height

                ' Without auto-setting, the width comes from one of three sources. With no pitch
                ' or auto width, it is the measured width times swData. With an auto width, it is
                ' that width. With a pitch, it is pitch times digits: 5 digits at pitch 2 with
                ' PD_PIXELSMM_X 0.25 gives 40.
                If CByte(row(PD_IMAGEDATA_AUTOSET)) = 0 Then '自動設定なし
                    If "" = row(PD_IMAGEDATA_PICH).ToString _
                    OrElse 0 = CSng(row(PD_IMAGEDATA_PICH)) Then '配置が設定されていない場合
                        If "" = row(PD_IMAGEDATA_AUTOWIDTH).ToString _
                        OrElse 0 = CSng(row(PD_IMAGEDATA_AUTOWIDTH)) Then
                            GetSize = New System.Drawing.Size(CInt(GetSize.Width * swData), GetSize.Height)
                        Else
                            GetSize = New System.Drawing.Size(CInt(CSng(row(PD_IMAGEDATA_AUTOWIDTH)) / PD_PIXELSMM_X), GetSize.Height)
                        End If
                    Else
                        GetSize = New System.Drawing.Size(CInt(wDigit * (CSng(row(PD_IMAGEDATA_PICH)) / PD_PIXELSMM_X)), GetSize.Height)
                    End If
                Else
                    ' With auto-setting, the auto width becomes the box width, and the
                    ' measurements below decide how the content fits into it.
                    GetSize = New System.Drawing.Size(CInt(CSng(row(PD_IMAGEDATA_AUTOWIDTH)) / PD_PIXELSMM_X), GetSize.Height)

                    ' PageUnit is switched only around these measurements and restored afterwards,
                    ' so later use of g works in pixels again.
                    g.PageUnit = System.Drawing.GraphicsUnit.Millimeter '単位をミリに設定
                    Select Case workControlType
                        Case 0
                            If 0 = CSng(row(PD_IMAGEDATA_PICH)) Then
                                workSize = TextRenderer.MeasureText(g, StrDup(wDigit, "0"c), _
                                                                 CType(row(PD_IMAGEDATAwFont), Font))
                                workX1 = workSize.Width
                            Else
                                ' For type 0 the total width uses the real text's byte count times
                                ' the pitch; other types use the digit count.
                                workX1 = CSng(row(PD_IMAGEDATA_PICH)) * _
                                                    P_SJis.GetByteCount(row(PD_IMAGEDATA_TEXT).ToString)
                            End If
                        Case Else
                            If 0 = CSng(row(PD_IMAGEDATA_PICH)) Then
                                workSize = TextRenderer.MeasureText(g, StrDup(wDigit, "0"c), _
                                                                 CType(row(PD_IMAGEDATAwFont), Font))
                                workX1 = workSize.Width
                            Else
                                workX1 = CSng(row(PD_IMAGEDATA_PICH)) * wDigit
                            End If
                    End Select
                    g.PageUnit = System.Drawing.GraphicsUnit.Pixel '単位を元に戻す

                    ' iAutoCount estimates how many box widths the scaled content spans, rounded
                    ' up. Autoset mode 2 replaces it with its own line count, and modes 0 and 1
                    ' never read it.
                    If workX1 = 0 Then ' 高さ・幅指定なし時の処理
                        If 0 = workCtl.Size.Width Then
                            iAutoCount = CInt(swData) '濃度だけ計算
                        Else
                            iAutoCount = CInt(System.Math.Ceiling(swData / GetSize.Width))
                        End If
                    Else
                        If 0 = workCtl.Size.Width Then '幅なしなら
                            iAutoCount = CInt(System.Math.Ceiling(workX1 * swData)) '間隔だけ計算
                        Else
                            If CSng(row(PD_IMAGEDATA_PICH)) = 0 Then
                                iAutoCount = CInt(System.Math.Ceiling(workX1 * swData / GetSize.Width))
                            Else
                                iAutoCount = CInt(System.Math.Ceiling(workX1 / GetSize.Width))
                            End If
                        End If
                    End If

                    '自動設定
                    Select Case CByte(row(PD_IMAGEDATA_AUTOSET))
                        Case 1 '設定内容の幅に固定
                            workBoxWidth = CSng(row(PD_IMAGEDATA_AUTOWIDTH)) 'ボックスの横幅
                            ' Mode 1 keeps the box width fixed. If the scaled text is wider,
                            ' swData shrinks to fit. With a text width of 40, a factor of 1.5 and
                            ' a box of 50, the scaled width of 60 is too wide, so the factor
                            ' becomes 1.25.
                            If (workX1 * swData) > workBoxWidth Then
                                swData = workBoxWidth / workX1
                                '横幅をボックスの横幅に変更
                                GetSize = New System.Drawing.Size(CInt(workBoxWidth / PD_PIXELSMM_X), GetSize.Height)
                            End If

                        Case 2
                            '設定内容の文字数で改行
                            If "" <> row("ImgAutoBegin").ToString() Then
                                wText = row(PD_IMAGEDATA_TEXT).ToString

                                'もともと文字列数の文字数ないときは0でマスキング（拡張子等）
                                If P_SJis.GetByteCount(wText + workAutoBegin + workAutoEnd) < wDigit Then
                                    workBarcode = New String("0"c, wDigit)
                                Else
                                    workBarcode = wText + workAutoBegin + workAutoEnd
                                End If

                                If 0 = CSng(row(PD_IMAGEDATA_PICH)) Then '配置を設定しなければ
                                    iAutoCount = 1
                                    wText = Nothing
                                    ' Without a pitch, each character is appended and the growing
                                    ' line is measured with PF_STRINGWIDTH times swData. Passing
                                    ' the limit starts a new line seeded with the ImgAutoBegin
                                    ' prefix.
                                    Dim workLimit As Integer = CInt(CSng(row(PD_IMAGEDATA_AUTOWIDTH)) / PD_PIXELSMM_X) '改行する幅
                                    For i = 0 To workBarcode.Length - 1 '一文字ずつ改行位置を取得
                                        iAutoSetPos = _
                                            CInt(PF_STRINGWIDTH(CType(row(PD_IMAGEDATAwFont), Font), _
                                                                wText + workBarcode.Substring(i, 1), 0) * swData)
                                        If iAutoSetPos > workLimit Then '改行
                                            iAutoCount = iAutoCount + 1
                                            wText = row("ImgAutoBegin").ToString()
                                        End If
                                        wText = wText + workBarcode.Substring(i, 1)
                                    Next i
                                Else
                                    '配置設定あり
                                    iAutoCount = 1
                                    iLoopLine = 0
                                    Dim workOneMoji As Single = 0.0 '１文字の幅
                                    Dim workAccumulate As Single = 0.0 '文字の積算
                                    Dim workMarginOneLine As Single = 0.0  '改行したときの先頭行の設定サイズ
                                    ' With a pitch, width is byte count times pitch. A new line
                                    ' starts with the prefix's width plus the character that
                                    ' overflowed. At pitch 2, width 10 and a one-byte prefix, the
                                    ' sixth one-byte character reaches 12 and wraps, restarting at
                                    ' 4.
                                    workMarginOneLine = P_SJis.GetByteCount(row("ImgAutoBegin").ToString()) * CSng(row(PD_IMAGEDATA_PICH))
                                    For i = 0 To workBarcode.Length - 1 '一文字ずつ改行位置を取得
                                        workOneMoji = P_SJis.GetByteCount(workBarcode.Substring(i, 1)) * (CSng(row(PD_IMAGEDATA_PICH)))
                                        workAccumulate = workAccumulate + workOneMoji
                                        If workAccumulate > CSng(row(PD_IMAGEDATA_AUTOWIDTH)) Then '改行
                                            iAutoCount = iAutoCount + 1
                                            workAccumulate = workMarginOneLine + workOneMoji
                                        End If
                                    Next i
                                End If
                            Else
                                ' Without a prefix, the line count is the total width divided by
                                ' the auto width, rounded up. 12 digits at pitch 2 over a width of
                                ' 10 gives ceiling(2.4), which is 3 lines.
                                If 0 = CSng(row(PD_IMAGEDATA_PICH)) Then '配置を設定しなければ(workAutoBegin無し) 
                                    workBarcode = New String("0"c, wDigit)
                                    iAutoCount = CInt(System.Math.Ceiling(PF_GETWIDTHMM_STRING(CType(row(PD_IMAGEDATAwFont), Font), _
                                        workBarcode, 0) * swData / CSng(row(PD_IMAGEDATA_AUTOWIDTH))))
                                Else
                                    iAutoCount = CInt(System.Math.Ceiling(wDigit * CSng(row(PD_IMAGEDATA_PICH)) / CSng(row(PD_IMAGEDATA_AUTOWIDTH))))
                                End If
                            End If
                            ' With no line height set, the measured single-line height is
                            ' multiplied by the line count. Otherwise the lines after the first
                            ' use the given spacing and the first uses MojiHeight. 3 lines at 4 /
                            ' 0.25 gives 32 plus MojiHeight.
                            workLineHeight = CSng(row(PD_IMAGEDATA_AUTOLINES)) '表示縦寸法指定(単位㎜)
                            If 0 = workLineHeight Then '行の指定なしなら自動高さ調整用に変数へデータを入れる
                                workLineHeight = CSng(workCtl.Size.Height)
                                GetSize = _
                                    New System.Drawing.Size(GetSize.Width, GetSize.Height * iAutoCount)
                            Else
                                GetSize = _
                                    New System.Drawing.Size(GetSize.Width, CInt(workLineHeight / PD_PIXELSMM_Y * (iAutoCount - 1)) + MojiHeight) '１行高さ×変更後行数
                            End If
                    End Select
                End If

                Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                    ' Rotations of 90 and 270 swap the box's width and height. The two adjust
                    ' values record which axis the scale factor swData applies to.
                    Case 90, 270 '高さと幅入れ替え
                        GetSize = _
                            New System.Drawing.Size(GetSize.Height, GetSize.Width)
                        swAdjustWH = 1
                        swAdjustHW = swData
                    Case Else '濃度による拡大率設定
                        swAdjustWH = swData
                        swAdjustHW = 1
                End Select

                ' A degenerate size leaves the method at once. The control and the row keep their
                ' previous values, and the Finally still disposes the measuring surface.
                If 1 > GetSize.Width OrElse 1 > GetSize.Height Then Exit Sub

                Dim tabsize As Integer = 0

                ' Alignment offsets apply only when the row has a positive stored height and
                ' width. The offset compares that stored size with the new size along the rotated
                ' text's run direction.
                If 0 < CSng(row(PD_IMAGEDATA_HEIGHT)) _
                AndAlso 0 < CSng(row(PD_IMAGEDATA_WIDTH)) Then '数値設定されていればその設定サイズで表示

                    Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                        Case 90
                            '回転方向によって変更
                            Select Case CByte(row(PD_IMAGEDATA_ALIGN))
                                ' At 90 degrees, code 1 moves the control down by the whole unused
                                ' height and code 2 by half of it, which centres the text.
                                Case 1
                                    tabsize _
                                        = CInt(((CSng(row(PD_IMAGEDATA_HEIGHT)) / PD_PIXELSMM_X - GetSize.Height) * S_RATE))
                                Case 2
                                    tabsize _
                                        = CInt(((CSng(row(PD_IMAGEDATA_HEIGHT)) / PD_PIXELSMM_X - GetSize.Height) * S_RATE * 0.5))
                            End Select
                            workCtl.Top = workCtl.Top + tabsize
                        Case 180
                            '回転方向によって変更
                            Select Case CByte(row(PD_IMAGEDATA_ALIGN))
                                ' At 180 the text runs backwards, so codes 0 and 2 shift left by
                                ' the amount the new width exceeds the stored width.
                                Case 0
                                    tabsize _
                                        = CInt(((GetSize.Width - CSng(row(PD_IMAGEDATA_WIDTH)) / PD_PIXELSMM_X) * S_RATE))
                                Case 2
                                    tabsize _
                                        = CInt(((GetSize.Width - CSng(row(PD_IMAGEDATA_WIDTH)) / PD_PIXELSMM_X) * S_RATE * 0.5))
                            End Select
                            workCtl.Left = workCtl.Left + tabsize
                        Case 270
                            '回転方向によって変更
                            Select Case CByte(row(PD_IMAGEDATA_ALIGN))
                                Case 0
                                    tabsize _
                                        = CInt(((GetSize.Height - CSng(row(PD_IMAGEDATA_HEIGHT)) / PD_PIXELSMM_X) * S_RATE))
                                Case 2
                                    tabsize _
                                        = CInt(((GetSize.Height - CSng(row(PD_IMAGEDATA_HEIGHT)) / PD_PIXELSMM_X) * S_RATE * 0.5))
                            End Select
                            ' At 270 the offset is subtracted from top, mirroring the 90-degree
                            ' case for codes 0 and 2.
                            workCtl.Top = workCtl.Top - tabsize
                        Case Else '回転指定なしの処理(90・180・270度処理済み)
                            '回転方向によって変更
                            Select Case CByte(row(PD_IMAGEDATA_ALIGN))
                                ' Unrotated text: code 1 right-aligns and code 2 centres. With a
                                ' stored width of 40 at 0.25 (160), a new width of 100 and S_RATE
                                ' 2, centring shifts the control 60 pixels.
                                Case 1
                                    tabsize _
                                        = CInt(((CSng(row(PD_IMAGEDATA_WIDTH)) / PD_PIXELSMM_X - GetSize.Width) * S_RATE))
                                Case 2
                                    tabsize _
                                        = CInt(((CSng(row(PD_IMAGEDATA_WIDTH)) / PD_PIXELSMM_X - GetSize.Width) * S_RATE * 0.5))
                            End Select
                            workCtl.Left = workCtl.Left + tabsize
                    End Select
                End If

                ' GetSize is still unzoomed, so S_RATE is applied only here when it becomes the
                ' control's pixel size.
                workCtl.Size = _
                    New System.Drawing.Size( _
                        CInt(GetSize.Width * S_RATE), _
                        CInt(GetSize.Height * S_RATE))

BarcodeExit:

Exit_FORMAT:

                ' The text, barcode and non-scalable paths all reach this write-back. It records
                ' the control's pixel size and converts its bounds back into stored units.
                row(PD_IMAGEDATAwCtlHeight) = workCtl.Height
                row(PD_IMAGEDATAwCtlWidth) = workCtl.Width

                workRate = 1 / S_RATE
                ' Inverse of the forward conversion: pixels times PD_PIXELSMM over S_RATE. Margins
                ' are subtracted for every type except 11 and 12, matching how they were added.
                row(PD_IMAGEDATA_WIDTH) = workCtl.Size.Width * PD_PIXELSMM_X * workRate
                row(PD_IMAGEDATA_HEIGHT) = workCtl.Size.Height * PD_PIXELSMM_Y * workRate
                If workControlType = 11 OrElse workControlType = 12 Then
                    row(PD_IMAGEDATA_TOP) = workCtl.Top * PD_PIXELSMM_Y * workRate
                    row(PD_IMAGEDATA_LEFT) = workCtl.Left * PD_PIXELSMM_X * workRate
                Else
                    row(PD_IMAGEDATA_TOP) = workCtl.Top * PD_PIXELSMM_Y * workRate - S_PAPERMARGIN_TOP
                    row(PD_IMAGEDATA_LEFT) = workCtl.Left * PD_PIXELSMM_X * workRate - S_PAPERMARGIN_LEFT
                End If

        End Select

        Finally
            g.Dispose()
            bmp.Dispose()
        End Try

    End Sub

End Class
