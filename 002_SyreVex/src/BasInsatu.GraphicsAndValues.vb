' Renders layout items onto a GDI+ surface in millimetres and computes the text values printed for
' them. PS_PRINTGRAPHIC draws a line, rectangle, ellipse or black slit from the fields of one
' layout DataRow. PS_PRINTIMAGE loads a bitmap, moves the origin according to the rotation angle,
' rotates, and draws the image in one of three sizing modes. Both reset the world transform at the
' end, so each item starts from the identity. PF_TEISU formats today's date, PF_GETSERIALNO reads
' and advances counters in two database tables, and PF_PRINTCALCU rewrites a value by a formula
' string and can append to the shared PD_PRINTAdd1 list.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

Partial Module BasInsatu

    '    '印刷項目ごとに印刷処理（罫線）をおこなう

    ''' <summary>
    ''' 印刷項目ごとに印刷処理（罫線）をおこなう
    ''' </summary>
    ''' <param name="grpwrk">描画対象インスタンス</param>
    ''' <param name="layoutRow">レイアウト情報（印刷設定項目を示すデータ行）</param>
    ''' <param name="sText">印刷情報</param>
    ''' <param name="sngLEFT">開始位置（論理座標X）</param>
    ''' <param name="sngTOP">開始位置（論理座標Y）</param>
    ''' <param name="sngWIDTH">幅</param>
    ''' <param name="sngHEIGHT">高さ</param>
    ''' <param name="grpDot">印刷履歴描画対象インスタンス</param>
    ''' <remarks></remarks>
    Public Sub PS_PRINTGRAPHIC(ByRef grpwrk As Graphics, _
                               ByVal layoutRow As DataRow, _
                               ByVal sText As String, _
                               ByVal sngLEFT As Single, _
                               ByVal sngTOP As Single, _
                               ByVal sngWIDTH As Single, _
                               ByVal sngHEIGHT As Single, _
                               Optional ByVal grpDot As Graphics = Nothing, _
                               Optional ByVal bolDotChk As Boolean = False)

        ' If the GRAPHICLINE column is empty the width stays 0, and a GDI+ pen of width 0 draws
        ' the thinnest line the device allows.
        Dim sngPenWidth As Single = 0
        ' If the slope column is empty this stays 0, which reaches the Case Else diagonal from
        ' top-left to bottom-right.
        Dim bytGraphicSlope As Byte = 0
        Dim goPen As Pen
        Dim goBlush As SolidBrush

        ' From here on, coordinates and pen widths are millimetres. PageUnit stays set on grpwrk
        ' after return, because ResetTransform below does not touch it.
        grpwrk.PageUnit = GraphicsUnit.Millimeter       'mm単位にセット

        '線幅のセット
        If layoutRow(PD_IMAGEDATA_GRAPHICLINE).ToString <> "" Then
            sngPenWidth = layoutRow(PD_IMAGEDATA_GRAPHICLINE)
        End If

        goPen = New Pen(Color.Black, sngPenWidth)

        '線色
        If layoutRow(PD_IMAGEDATA_GRAPHICCOLOR).ToString <> "" Then
            goPen.Dispose()
            ' The colour column holds a packed ARGB integer, whose top byte is alpha, so a stored
            ' value with a zero top byte draws fully transparent.
            goPen = New Pen(Color.FromArgb(layoutRow(PD_IMAGEDATA_GRAPHICCOLOR)), sngPenWidth)
        End If

        '線色
        goBlush = New SolidBrush(Color.Black)
        ' The brush is used only by the rectangle and ellipse fills. It defaults to black when the
        ' COLOR column is empty.
        If layoutRow(PD_IMAGEDATA_COLOR).ToString <> "" Then
            goBlush.Dispose()
            goBlush = New SolidBrush(Color.FromArgb(layoutRow(PD_IMAGEDATA_COLOR)))
        End If

        '角度
        If "" <> layoutRow(PD_IMAGEDATA_GRAPHICSLOPE).ToString Then
            bytGraphicSlope = layoutRow(PD_IMAGEDATA_GRAPHICSLOPE)
        End If

        '描画
        Select Case layoutRow(PD_IMAGEDATA_TYPE).ToString

            ' Type 6 ignores the shape, slope, fill flag and stored brush colour, and always fills
            ' the whole box in black.
            Case "6"    '文字スリット

                goBlush.Dispose()
                goBlush = New SolidBrush(Color.Black)
                grpwrk.FillRectangle(goBlush, sngLEFT, sngTOP, sngWIDTH, sngHEIGHT)

            Case Else

                'グラフィック
                Select Case CByte(layoutRow(PD_IMAGEDATA_GRAPHICTYPE))
                    Case 0  '直線

                        Select Case bytGraphicSlope
                            Case 2 '横
                                ' A stroke is centred on its line, so moving it down by half the
                                ' pen width keeps it inside the box: with top 10 and width 0.4, y
                                ' becomes 10.2 and the stroke covers 10.0 to 10.4.
                                grpwrk.DrawLine(goPen, sngLEFT, sngTOP + sngPenWidth * 0.5F, sngLEFT + sngWIDTH, sngTOP + sngPenWidth * 0.5F)
                            Case 3 '縦
                                ' Same half-width offset along the left edge, so a vertical stroke
                                ' lies inside the box.
                                grpwrk.DrawLine(goPen, sngLEFT + sngPenWidth * 0.5F, sngTOP, sngLEFT + sngPenWidth * 0.5F, sngTOP + sngHEIGHT)

                            Case Else
                                ' Slope 1 draws bottom-left to top-right; 0 and any value above 3
                                ' draw top-left to bottom-right.
                                If bytGraphicSlope = 1 Then
                                    grpwrk.DrawLine(goPen, sngLEFT, sngTOP + sngHEIGHT, sngLEFT + sngWIDTH, sngTOP)
                                Else
                                    grpwrk.DrawLine(goPen, sngLEFT, sngTOP, sngLEFT + sngWIDTH, sngTOP + sngHEIGHT)
                                End If

                        End Select

                    Case 1  '四角

                        ' The outline is inset by half the pen width and shrunk by a full width so
                        ' the outer edge of the stroke meets the box: a box of 10,10,50,20 with
                        ' pen 1 gives 10.5,10.5,49,19, and the stroke then spans 10 to 60 by 10 to
                        ' 30.
                        grpwrk.DrawRectangle(goPen, sngLEFT + sngPenWidth * 0.5F, sngTOP + sngPenWidth * 0.5F, sngWIDTH - sngPenWidth, sngHEIGHT - sngPenWidth)

                        '塗りつぶし有の場合
                        If CByte(layoutRow(PD_IMAGEDATA_GRAPHICFILL)) = 1 Then
                            ' The fill starts where the stroke's inner edge ends, inset by one
                            ' full pen width: the same example fills 11,11,48,18, so it never
                            ' paints over the outline.
                            grpwrk.FillRectangle(goBlush, sngLEFT + sngPenWidth, sngTOP + sngPenWidth, sngWIDTH - sngPenWidth * 2, sngHEIGHT - sngPenWidth * 2)
                        End If

                    Case 2  '楕円

                        ' Same half-width inset as the rectangle, so the ellipse stroke stays
                        ' within the box.
                        grpwrk.DrawEllipse(goPen, sngLEFT + sngPenWidth * 0.5F, sngTOP + sngPenWidth * 0.5F, sngWIDTH - sngPenWidth, sngHEIGHT - sngPenWidth)

                        '塗りつぶし有の場合
                        If CByte(layoutRow(PD_IMAGEDATA_GRAPHICFILL)) = 1 Then
                            ' Inset by a full pen width, as in the rectangle fill, so the fill
                            ' meets the inner edge of the ellipse stroke.
                            grpwrk.FillEllipse(goBlush, sngLEFT + sngPenWidth, sngTOP + sngPenWidth, sngWIDTH - sngPenWidth * 2, sngHEIGHT - sngPenWidth * 2)
                        End If

                End Select

        End Select

        ' The message reports any failure here as a memory shortage and shows the W_No field of
        ' PD_DATAROW_PRINT so the failing job can be found.
        Try
            goPen.Dispose()
            goBlush.Dispose()

            ' RotateTransform(0) leaves the matrix as it is; ResetTransform then returns it to the
            ' identity so no earlier translation or rotation leaks into the next item.
            grpwrk.RotateTransform(0)                           '角度戻す
            grpwrk.ResetTransform()                             '回転を元に戻す

        Catch objException As Exception
            MsgBox("印刷データ生成時にメモリ不足によるエラーが発生しました。" & vbCrLf & "印刷出力をキャンセル後、システムを再起動して再度実行ください。" & vbCrLf & vbCrLf & "エラー内容:" & "PS_PRINTGRAPHIC:" & VB.Err.Description & vbCrLf & "エラー発生作業連番:" & PD_DATAROW_PRINT("W_No").ToString)
        End Try

    End Sub

    '画像印刷処理
    '変更履歴
    '2016.12.15　サイズ計算処理追加

    ''' <summary>
    ''' 画像印刷処理を行う
    ''' </summary>
    ''' <param name="grpwrk">描画対象インスタンス</param>
    ''' <param name="layoutRow">レイアウト情報（印刷設定項目を示すデータ行）</param>
    ''' <param name="sText">印刷情報</param>
    ''' <param name="sngLEFT">開始位置（論理座標X）</param>
    ''' <param name="sngTOP">開始位置（論理座標Y）</param>
    ''' <param name="bolPrint">印刷実行フラグ(True:印刷,False:印刷履歴作成)</param>
    ''' <param name="grpDot">印刷履歴描画対象インスタンス</param>
    ''' <remarks></remarks>

    Public Sub PS_PRINTIMAGE(ByRef grpwrk As Graphics, _
                               ByVal layoutRow As DataRow, _
                               ByVal sText As String, _
                               ByVal sngLEFT As Single, _
                               ByVal sngTOP As Single, _
                               Optional ByVal bolPrint As Boolean = True, _
                               Optional ByVal grpDot As Graphics = Nothing, _
                               Optional ByVal sngMarginLeft As Single = 0, _
                               Optional ByVal sngMarginTop As Single = 0, _
                               Optional ByVal bolDotChk As Boolean = False, _
                               Optional ByVal bLIST As Boolean = True, _
                               Optional ByVal bPRINT As Boolean = True)

        ' cpImage is set only when a preview is built; cpBmp is the bitmap that is actually drawn.
        Dim cpImage As Image
        Dim cpBmp As Bitmap
        Dim sngScale As Single = 1
        ' The R sizes are the target box in mm from the layout; the P sizes below are the source
        ' image's own size in mm.
        Dim sngimgWidthR As Single = 0                              '画像幅（実寸サイズ）mm
        Dim sngimgHeightR As Single = 0                             '画像高さ（実寸サイズ）mm
        Dim sngimgWidthP As Single                                  '画像幅（印刷時Bitmap）mm
        Dim sngimgHeightP As Single                                 '画像高さ（印刷時Bitmap）mm

        Dim IimgSize As Size

        Dim iAngle As Integer

        '画像情報取得
        If layoutRow(PD_IMAGEDATA_WIDTH).ToString <> "" Then
            sngimgWidthR = layoutRow(PD_IMAGEDATA_WIDTH)
        End If
        If layoutRow(PD_IMAGEDATA_HEIGHT).ToString <> "" Then
            sngimgHeightR = layoutRow(PD_IMAGEDATA_HEIGHT)
        End If

        '画像コントロール初期化
        cpImage = Nothing

        '画像サイズ初期設定（mmベースに得変換）
        sngimgWidthP = 10 * 1
        ' These 10 mm defaults are always overwritten once a bitmap is loaded in either branch
        ' below.
        sngimgHeightP = 10 * 1

        '画面で印刷サイズ計算
        IimgSize = New Size(sngimgWidthR / PD_PIXELSMM_X, sngimgHeightR / PD_PIXELSMM_Y)

        ' Size takes integers, so dividing mm by the mm-per-pixel ratio and rounding gives the
        ' pixel size: with a ratio of 0.25, a 40 by 30 mm box gives 160 by 120. A zero-sized box
        ' returns here, before any transform is changed.
        If IimgSize.Height <= 0 Then Exit Sub
        If IimgSize.Width <= 0 Then Exit Sub

        '指定された角度を取得
        iAngle = layoutRow(PD_IMAGEDATA_KAKUDO)

        ' When printing, the full-resolution file is drawn. For a preview the image is resampled
        ' to the box's pixel size to keep it small, but the P sizes still come from the original
        ' pixel dimensions, so the scaling below gives the same result in both branches.
        If bolPrint = True Then
            '印刷実行時（画像コントロール作成不要）
            If "FileNothing" = sText Then
                '基本画像がない場合
                cpBmp = New Bitmap(My.Resources.ImageFileNothing)
            Else
                ' A Bitmap built from a path keeps that file open until the bitmap is disposed,
                ' which happens near the end of this method.
                cpBmp = New Bitmap(sText)       '画像コントロール作成
            End If
            sngimgWidthP = cpBmp.Width * PD_PIXELSMM_X
            sngimgHeightP = cpBmp.Height * PD_PIXELSMM_Y

        Else
            '印刷イメージ作成時（画像コントロール作成）

            If "FileNothing" = sText Then
                '基本画像がない場合
                cpImage = New Bitmap(My.Resources.ImageFileNothing)
                cpBmp = New Bitmap(cpImage, IimgSize)
            Else
                ' Image.FromFile also holds the file open; it is disposed as soon as its size has
                ' been read, because cpBmp is a separate resampled copy.
                cpImage = Image.FromFile(sText)
                cpBmp = New Bitmap(cpImage, IimgSize)
            End If

            sngimgWidthP = cpImage.Width * PD_PIXELSMM_X
            sngimgHeightP = cpImage.Height * PD_PIXELSMM_Y
            cpImage.Dispose()

        End If

        ' When AUTOSET is 1, pure white pixels become transparent so that the image's background
        ' does not cover what is already drawn.
        If CInt(layoutRow(PD_IMAGEDATA_AUTOSET)) = 1 Then
            cpBmp.MakeTransparent(Color.White)
        End If

        ' Types 11 and 12 subtract the margins from the origin and others do not. GDI+ rotates
        ' clockwise about the origin, so at 90 degrees the image falls left of the origin, and
        ' moving the origin right by the box width puts it back inside: a box at 20,30 with width
        ' 40 gets its origin at 60,30. At 180 the origin moves by width and height, and at 270 by
        ' height only.
        Select Case layoutRow(PD_IMAGEDATA_TYPE).ToString

            Case "11", "12"     '罫線

                Select Case iAngle
                    Case 90
                        grpwrk.TranslateTransform(sngLEFT + sngimgWidthR - sngMarginLeft, sngTOP - sngMarginTop)                    '座標移動
                    Case 180
                        grpwrk.TranslateTransform(sngLEFT + sngimgWidthR - sngMarginLeft, sngTOP + sngimgHeightR - sngMarginTop)    '座標移動
                    Case 270
                        grpwrk.TranslateTransform(sngLEFT - sngMarginLeft, sngTOP + sngimgHeightR - sngMarginTop)                    '座標移動
                    Case Else
                        grpwrk.TranslateTransform(sngLEFT - sngMarginLeft, sngTOP - sngMarginTop)                                    '座標移動
                End Select

            Case Else
                Select Case iAngle
                    Case 90
                        grpwrk.TranslateTransform(sngLEFT + sngimgWidthR, sngTOP)                    '座標移動
                    Case 180
                        grpwrk.TranslateTransform(sngLEFT + sngimgWidthR, sngTOP + sngimgHeightR)    '座標移動
                    Case 270
                        grpwrk.TranslateTransform(sngLEFT, sngTOP + sngimgHeightR)                   '座標移動
                    Case Else
                        grpwrk.TranslateTransform(sngLEFT, sngTOP)                                   '座標移動
                End Select

        End Select

        ' Angles other than 90, 180 and 270 still rotate, but about the box's top-left corner with
        ' no corrective shift.
        grpwrk.RotateTransform(iAngle)

        ' Any drawing error is swallowed, so the item is simply missing; the disposal and
        ' transform reset after the block still run.
        Try

            ' Mode 4 draws the image at its natural mm size, mode 5 fits it inside the box keeping
            ' its aspect, and mode 6 stretches it to the box; any other mode draws nothing.
            Select Case CByte(layoutRow(PD_IMAGEDATA_ALIGN))
                Case 4  '拡大・縮小（サイズ指定）
                    Select Case iAngle
                        ' The rotation already turns the image, so the size arguments keep
                        ' their order.
                        Case 90, 270
                            grpwrk.DrawImage(cpBmp, 0, 0, sngimgWidthP, sngimgHeightP)
                        Case Else
                            grpwrk.DrawImage(cpBmp, 0, 0, sngimgWidthP, sngimgHeightP)
                    End Select


                Case 5  '拡大・縮小
                    Select Case iAngle
                        Case 90, 270
                            ' At 90 and 270 the image's width lies along the box's height, so the
                            ' ratios pair across. The smaller ratio keeps both sides inside: a 40
                            ' by 20 box and an 80 by 20 image at angle 0 give 1 and 0.5, so the
                            ' scale is 0.5 and the image is drawn 40 by 10.
                            If sngimgHeightR / sngimgWidthP <= sngimgWidthR / sngimgHeightP Then
                                sngScale = sngimgHeightR / sngimgWidthP
                            Else
                                sngScale = sngimgWidthR / sngimgHeightP
                            End If
                        Case Else
                            If sngimgHeightR / sngimgHeightP <= sngimgWidthR / sngimgWidthP Then
                                sngScale = sngimgHeightR / sngimgHeightP
                            Else
                                sngScale = sngimgWidthR / sngimgWidthP
                            End If
                    End Select

                    Dim sngSize1 As Single = sngimgWidthP * sngScale
                    Dim sngSize2 As Single = sngimgHeightP * sngScale
                    Select Case iAngle
                        Case 90, 270
                            ' TranslateTransform prepends, so this offset is in the rotated frame
                            ' and centres the scaled image in the leftover space. In the example,
                            ' (40-40)/2 = 0 and (20-10)/2 = 5, which centres it vertically.
                            grpwrk.TranslateTransform((sngimgHeightR - sngSize1) * 0.5, (sngimgWidthR - sngSize2) * 0.5)                    '座標移動
                        Case Else
                            grpwrk.TranslateTransform((sngimgWidthR - sngSize1) * 0.5, (sngimgHeightR - sngSize2) * 0.5)                    '座標移動
                    End Select
                    grpwrk.DrawImage(cpBmp, 0, 0, sngimgWidthP * sngScale, sngimgHeightP * sngScale)

                Case 6
                    '拡大・縮小（縦横にあわせる）

                    Select Case iAngle
                        Case 90, 270
                            ' At 90 and 270, width and height are swapped so that, once rotated,
                            ' the image fills the box exactly.
                            grpwrk.DrawImage(cpBmp, 0, 0, sngimgHeightR, sngimgWidthR)
                        Case Else
                            grpwrk.DrawImage(cpBmp, 0, 0, sngimgWidthR, sngimgHeightR)
                    End Select

            End Select

        Catch ex As Exception
        End Try

        ' Both bitmaps are released before the transform reset, which closes any file a bitmap
        ' still holds.
        If cpImage Is Nothing = False Then
            cpImage.Dispose()
        End If

        If cpBmp Is Nothing = False Then
            cpBmp.Dispose()
        End If

        Try
            grpwrk.RotateTransform(0)                           '角度戻す
            grpwrk.ResetTransform()                             '回転を元に戻す
        Catch objException As Exception
            MsgBox("印刷データ生成時にメモリ不足によるエラーが発生しました。" & vbCrLf & "印刷出力をキャンセル後、システムを再起動して再度実行ください。" & vbCrLf & vbCrLf & "エラー内容:" & "PS_PRINTIMAGE:" & VB.Err.Description & vbCrLf & "エラー発生作業連番:" & PD_DATAROW_PRINT("W_No").ToString)
        End Try

    End Sub

    '定数設定を取得する

    ''' <summary>
    ''' 定数設定を取得する
    ''' </summary>
    ''' <param name="KotNo">定数項目コード</param>
    ''' <returns>定数文字列</returns>
    ''' <remarks></remarks>
    Public Function PF_TEISU(ByVal KotNo As Integer) As String

        ' Any formatting error jumps to Err_, so the caller gets Nothing rather than an exception.
        On Error GoTo Err_

        PF_TEISU = Nothing

        Dim wpBefore As System.Globalization.CultureInfo

        ' Only codes 1 to 8 and 10 are handled; 9 and any other code fall out of the Select and
        ' return Nothing.
        Select Case KotNo

            Case 1          '西暦/の付き
                Return (Format(Date.Today, "yyyy/MM/dd"))

            Case 2          '西暦年月日
                Return (Format(Date.Today, "yyyy年MM月dd日"))

            Case 3          '和暦年月日

                ' A ja-JP culture with user overrides off and the Japanese calendar makes "g" give
                ' the era name and "y" the year within the era, unpadded here.
                wpBefore = New System.Globalization.CultureInfo("ja-JP", False)
                wpBefore.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                Return (Date.Today.ToString("gy年MM月dd日", wpBefore))

            Case 4          '日
                Return (Format(Date.Today, "dd"))

            Case 5          '月
                Return (Format(Date.Today, "MM"))

            Case 6          '西暦
                Return (Format(Date.Today, "yyyy"))

            Case 7          '和暦

                wpBefore = New System.Globalization.CultureInfo("ja-JP", False)
                wpBefore.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                ' "yy" gives the era year as two digits, so year 5 of an era prints as 05.
                Return (Date.Today.ToString("yy", wpBefore))

            Case 8          '年号

                wpBefore = New System.Globalization.CultureInfo("ja-JP", False)
                wpBefore.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                ' "gg" gives only the era name, with no year.
                Return (Date.Today.ToString("gg", wpBefore))

            ' Two-digit Gregorian year taken from the current date.
            Case 10         '西暦２桁
                Return (Format(Date.Today, "yy"))

        End Select

        Exit Function

Err_:
        PF_TEISU = Nothing

    End Function


    '数字項目の番号を取得する
    '変更履歴
    '2015.8.18 constからの取得に変更
    '           2/3単票の場合に印刷毎に+１するように変更

    ''' <summary>
    ''' 数字項目の番号を取得する
    ''' </summary>
    ''' <param name="SetNo">数字番号コード</param>
    ''' <param name="setupdate">数字税連番更新フラグ</param>
    ''' <returns>文字列連番</returns>
    ''' <remarks></remarks>
    Public Function PF_GETSERIALNO(ByVal SetNo As Integer, Optional ByVal setupdate As Boolean = True) As String

        PF_GETSERIALNO = Nothing

        Dim dt_Dt As New DataTable
        Dim sSQL As String
        Dim da As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder
        Dim iNo As Integer

        ' Codes 301 to 400 map to DtNo 1 to 100 in SMDtCnt on PD_connection_DATA, and codes 401 to
        ' 500 map to FdNo 1 to 100 in SHFdCnt on PDCONNECTION_HOJYO. Every other code returns "0".
        Select Case SetNo

            Case 301 To 400

                '全体領域(SetNoより300減算することでDtNoとなります。)
                '達成カウントの作成
                Try
                    ' Only an integer is concatenated into the query, so nothing but digits enters
                    ' the SQL text.
                    sSQL = "select * from SMDtCnt Where DtNo=" & SetNo - 300
                    da = New OleDbDataAdapter(sSQL, PD_connection_DATA)
                    da.Fill(dt_Dt)

                    ' With no matching row the method returns "0" and inserts nothing.
                    If dt_Dt.Rows.Count = 0 Then
                        iNo = 0
                    Else

                        ' The value returned is the count before it is advanced; Return converts
                        ' the integer to a string.
                        iNo = dt_Dt.Rows(0)("DtCnt").ToString

                        If setupdate = True Then

                            ' A maximum of 0 means no limit. Otherwise a count equal to the
                            ' maximum wraps to the minimum: with a minimum of 1, a maximum of 3
                            ' and a count of 3, the call returns "3" and stores 1. Only equality
                            ' with the maximum triggers the wrap.
                            If CInt(dt_Dt.Rows(0)("DtMax").ToString) = 0 Then
                                dt_Dt.Rows(0)("DtCnt") = iNo + 1
                            Else

                                If iNo = CInt(dt_Dt.Rows(0)("DtMax").ToString) Then
                                    dt_Dt.Rows(0)("DtCnt") = dt_Dt.Rows(0)("DtMin")
                                Else
                                    dt_Dt.Rows(0)("DtCnt") = iNo + 1
                                End If
                            End If

                            ' OleDbCommandBuilder builds the UPDATE from the SELECT, which needs
                            ' the table to return a primary key or unique column. Passing
                            ' setupdate False only reads the count.
                            dt_Dt.Rows(0).EndEdit()
                            cb = New OleDbCommandBuilder(da)
                            da.Update(dt_Dt)
                            cb.Dispose()
                        End If

                    End If

                    da.Dispose()
                    Return (iNo)

                Catch ex As Exception
                    ' On any failure the shared connection is closed if open and "0" is returned,
                    ' so the stored count may not have advanced.
                    If PD_connection_DATA.State = ConnectionState.Open Then
                        PD_connection_DATA.Close()
                    End If
                    Return ("0")
                End Try

            ' Same read, wrap and advance steps as above, using the Fd columns of SHFdCnt on the
            ' second connection.
            Case 401 To 500

                '全体領域(SetNoより400減算することでFdNoとなります。)
                '測定値達成カウントの作成
                Try
                    sSQL = "select * from SHFdCnt Where FdNo=" & SetNo - 400
                    da = New OleDbDataAdapter(sSQL, PDCONNECTION_HOJYO)
                    da.Fill(dt_Dt)

                    If dt_Dt.Rows.Count = 0 Then
                        iNo = 0
                    Else

                        iNo = dt_Dt.Rows(0)("FdCnt").ToString

                        If setupdate = True Then

                            If CInt(dt_Dt.Rows(0)("FdMax").ToString) = 0 Then
                                dt_Dt.Rows(0)("FdCnt") = iNo + 1
                            Else
                                If iNo = CInt(dt_Dt.Rows(0)("FdMax").ToString) Then
                                    dt_Dt.Rows(0)("FdCnt") = dt_Dt.Rows(0)("FdMin")
                                Else
                                    dt_Dt.Rows(0)("FdCnt") = iNo + 1
                                End If
                            End If

                            dt_Dt.Rows(0).EndEdit()
                            cb = New OleDbCommandBuilder(da)
                            da.Update(dt_Dt)
                            cb.Dispose()
                        End If

                    End If

                    Return (iNo)

                Catch ex As Exception
                    If PDCONNECTION_HOJYO.State = ConnectionState.Open Then
                        PDCONNECTION_HOJYO.Close()
                    End If
                    Return ("0")
                End Try

            Case Else

                'それ以外
                Return ("0")

        End Select


    End Function


    '印刷時演算実行
    Public Function PF_PRINTCALCU(ByVal strinpTxt As String, ByVal strinpSiki As String, Optional ByVal intSyub As String = Nothing, Optional ByVal intPcnt As Integer = 1,
                                  Optional ByVal bytType As Byte = 0, Optional ByVal sLineNo As Integer = 0, Optional ByVal sDataNo As Integer = 0) As String

        Dim strTmp As String
        Dim strVal As String
        Dim strrtnPRINTCALCU As String

        ' The formula string is read by position: character 0 is the full-width flag, characters 1
        ' to 3 and 4 to 6 are a start and a length, and the function name starts at character 7.
        PF_PRINTCALCU = ""

        '数値
        Dim strNum As Double = 0

        '日時
        Dim dtmDate As Date = Date.Now

        ' Any exception, such as a formula shorter than 8 characters or digits that cannot be
        ' parsed, returns the input unchanged; the full-width step at the end still applies to it.
        Try
            '2014.3.12
            '関数名を抽出し、個々に精査(8文字目から先頭に抽出)
            strTmp = strinpSiki.Substring(7)
            Select Case strTmp
                ' Comparing a string with Nothing in VB is also true for "", so empty input
                ' returns Nothing. Commas are removed before parsing: "1,000" is non-zero and is
                ' returned as "1,000", while "0" or "0.00" returns Nothing.
                Case "０=空白"   '０の場合空白
                    strrtnPRINTCALCU = strinpTxt        'strinpTxtの初期設定

                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If

                    strVal = strinpTxt.Replace(",", Nothing)
                    If Double.TryParse(strVal, strNum) = False Then
                        Return Nothing
                    End If
                    If 0 = Double.Parse(strVal) Then
                        Return Nothing
                    End If

                Case "部分列"    '部分列抽出
                    strrtnPRINTCALCU = strinpTxt        'strinpTxtの初期設定

                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If

                    ' For the formula "0005003部分列", start 5 and length 3 are passed to
                    ' PF_STRINGMID.
                    strrtnPRINTCALCU = PF_STRINGMID(strinpTxt, Integer.Parse(strinpSiki.Substring(1, 3)), Integer.Parse(strinpSiki.Substring(4, 3)))

                ' Dates are parsed with the current culture. "%d" gives the day with no padding,
                ' so day 5 prints as "5"; "%" lets a single-letter custom format stand alone.
                Case "日"
                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If
                    If Date.TryParse(strinpTxt, dtmDate) = False Then
                        Return Nothing
                    End If
                    strrtnPRINTCALCU = dtmDate.ToString("%d")

                ' "dd" pads to two digits, so day 5 prints as "05".
                Case "日固定"
                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If
                    If Date.TryParse(strinpTxt, dtmDate) = False Then
                        Return Nothing
                    End If
                    strrtnPRINTCALCU = dtmDate.ToString("dd")

                ' "%M" gives the month unpadded, so month 3 prints as "3"; the fixed variant below
                ' gives "03".
                Case "月"
                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If
                    If Date.TryParse(strinpTxt, dtmDate) = False Then
                        Return Nothing
                    End If
                    strrtnPRINTCALCU = dtmDate.ToString("%M")

                Case "月固定"
                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If
                    If Date.TryParse(strinpTxt, dtmDate) = False Then
                        Return Nothing
                    End If
                    strrtnPRINTCALCU = dtmDate.ToString("MM")

                ' Uses the Japanese calendar with "%y", so the era year prints unpadded; the fixed
                ' variant below pads it to two digits.
                Case "和暦"

                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If
                    If Date.TryParse(strinpTxt, dtmDate) = False Then
                        Return Nothing
                    End If

                    Dim wpBefore = New System.Globalization.CultureInfo("ja-JP")
                    wpBefore.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                    strrtnPRINTCALCU = dtmDate.ToString("%y", wpBefore)

                Case "和暦固定"

                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If
                    If Date.TryParse(strinpTxt, dtmDate) = False Then
                        Return Nothing
                    End If
                    Dim wpBefore = New System.Globalization.CultureInfo("ja-JP")
                    wpBefore.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar
                    strrtnPRINTCALCU = dtmDate.ToString("yy", wpBefore)

                ' Both the full-width and half-width digit spellings of the name are accepted.
                Case "西暦２桁", "西暦2桁"
                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If
                    If Date.TryParse(strinpTxt, dtmDate) = False Then
                        Return Nothing
                    End If
                    strrtnPRINTCALCU = dtmDate.ToString("yy")

                Case "西暦４桁", "西暦4桁"
                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If
                    If Date.TryParse(strinpTxt, dtmDate) = False Then
                        Return Nothing
                    End If
                    strrtnPRINTCALCU = dtmDate.ToString("yyyy")

                Case "漢数字"     '漢数字
                    If Nothing = strinpTxt Then
                        Return Nothing
                    End If
                    strrtnPRINTCALCU = PF_NUMERICTOKANJI(strinpTxt)

                ' Empty input counts as 0, and intPcnt is added: "12" with intPcnt 1 gives "13".
                ' The data number is then recorded in PD_PRINTAdd1 once, for example ",F007" for
                ' sDataNo 7, unless that text is already present.
                Case "印刷+1"     '開封印刷+1

                    strVal = strinpTxt
                    If Nothing = strVal Then
                        strVal = "0"
                    End If

                    If Double.TryParse(strVal, strNum) = False Then
                        Return Nothing
                    End If
                    strrtnPRINTCALCU = CStr(strNum + intPcnt)

                    If PD_PRINTAdd1.IndexOf("F" & sDataNo.ToString("000")) = -1 Then
                        PD_PRINTAdd1 = PD_PRINTAdd1 & ",F" & sDataNo.ToString("000")
                    End If

                ' Returns before the full-width step, so the input always comes back exactly as
                ' given.
                Case "ダミー印刷"
                    'ダミー印刷の場合
                    Return strinpTxt

                Case Else
                    ' A name starting with "特殊" passes the rest of the formula from character 9 to
                    ' PF_PRINTOPTIONCALCU; sDataNo is not passed on. Any other unknown name
                    ' returns the input unchanged.
                    If strinpSiki.Substring(7, 2) = "特殊" Then
                        '特殊
                        strrtnPRINTCALCU = PF_PRINTOPTIONCALCU(strinpTxt, strinpSiki.Substring(9), intSyub, intPcnt, bytType, sLineNo)
                    Else
                        strrtnPRINTCALCU = strinpTxt
                    End If
            End Select
        Catch
            strrtnPRINTCALCU = strinpTxt
        End Try

        ' When the formula's first character is "1", the result is widened with StrConv, so "13"
        ' becomes "１３"; empty and Nothing results are left as they are.
        If Nothing <> strrtnPRINTCALCU Then
            If "1" = strinpSiki.Substring(0, 1) Then
                strrtnPRINTCALCU = StrConv(strrtnPRINTCALCU, VbStrConv.Wide)
            End If
        End If

        Return strrtnPRINTCALCU

    End Function

End Module
