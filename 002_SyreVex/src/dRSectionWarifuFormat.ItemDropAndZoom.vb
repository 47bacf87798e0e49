' Handles the mouse release that ends a drag on the layout canvas, the zoom steps, and the redraw
' of the rulers. On a left release, every selected, unlocked, undeleted row in S_DATATABLE_FORMAT
' is moved by the cursor's offset from S_ORIGINALPOINT. The move is clamped, written back to the
' row in pixels and millimetres, and applied to controls named after the moved box. Zoom steps
' S_RATE by 0.2 and redraws the paper, strings and controls. The Move handler redraws both rulers
' shifted by the main picture box's position, so they follow it when it scrolls.
Imports SyreVex.BasConst
Imports SyreVex.BasDeclare
Imports SyreVex.BasVariable
Imports SyreVex.BasCommon

Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

#Region "モジュール変数"
#End Region

#Region "フォーム処理"
    ''' <summary>
    ''' 画像のMouseUp処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CSFormatPictureBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim PtMain As New Point
        Dim PtCursor As Point
        Dim PtPicMain As Point
        Dim PtPicSave As Point
        Dim PtBase As Point
        Dim ctlImg As PictureBox

        Dim StImgName As String
        Dim IntMainLeft As Integer
        Dim IntMainTop As Integer

        ' The cursor position is read once, in screen coordinates, and used both for the pop-up
        ' menu and for the move offset.
        PtCursor = Windows.Forms.Cursor.Position
        IntMainLeft = 0
        IntMainTop = 0
        StImgName = Nothing

        ctlImg = sender
        Select Case e.Button
            Case MouseButtons.Right
                ' A right release only opens the menu; nothing is moved and no drag state is
                ' touched.
                popMenu.Show(PtCursor)
                Exit Sub
            Case MouseButtons.Left
                '再更新の後が最後に入力のものになるように一旦全ロック
                If S_ORIGINALNAME <> ctlImg.Name Then

                    ' Looks for the box recorded in S_ORIGINALNAME, detaches its MouseMove handler
                    ' and clears the name, so an earlier drag target stops following the mouse.
                    For Each ctl As Control In S_MAINPICTUREBOX.Controls
                        If TypeOf ctl Is PictureBox Then
                            ' Names shorter than six characters are padded before the prefix
                            ' test.
                            If "picImg" = ctl.Name.PadRight(6).Substring(0, 6) Then
                                Dim picImg As PictureBox
                                picImg = ctl
                                If picImg.Name = S_ORIGINALNAME Then
                                    RemoveHandler picImg.MouseMove, AddressOf CSFormatPictureBox_MouseMove
                                    S_ORIGINALNAME = ""

                                End If
                                picImg = Nothing
                            End If
                        End If
                    Next

                End If

                ' A move happens only when a drag origin is recorded; it is cleared after the
                ' move, so a second release with no new drag moves nothing.
                If S_ORIGINALPOINT.IsEmpty = False Then
                    Dim IntDiffTop As Integer
                    Dim IntDiffLeft As Integer

                    IntDiffLeft = 0
                    IntDiffTop = 0

                    '元々の座標とコントロールとの差を考慮
                    PtBase = S_MAINPICTUREBOX.PointToScreen(S_MAINPICTUREBOX.ClientRectangle.Location)
                    ' PtBase becomes the drag origin in the canvas's client coordinates, e.g.
                    ' origin at screen (500,300) with the client area at screen (200,100) gives
                    ' (300,200).
                    PtBase.X = S_ORIGINALPOINT.X - PtBase.X
                    PtBase.Y = S_ORIGINALPOINT.Y - PtBase.Y

                    Dim drMove() As System.Data.DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
                    ' With no selected rows the method returns before the undo record is taken,
                    ' leaving S_ORIGINALPOINT as it was.
                    If drMove.Length = 0 Then Exit Sub
                    '取消バッファへ追加
                    S_REC_UNDOREDO()
                    Dim ctlMove As PictureBox
                    For Each dClass As DataRow In drMove
                        '移動処理
                        '枠オブジェクト
                        ctlMove = dClass.Item(PD_IMAGEDATAwCtlObj)
                        ctlMove.Visible = False        '非表示にしないとPictureBoxから外される

                        StImgName = ctlMove.Name

                        'コマンドボタンだとおかしくなるみたい
                        PtMain = New Point(ctlMove.Left + S_MAINPICTUREBOX.PointToClient(PtCursor).X - PtBase.X, ctlMove.Top + S_MAINPICTUREBOX.PointToClient(PtCursor).Y - PtBase.Y)

                        ' The new location is the control position plus the cursor's client point
                        ' minus PtBase, e.g. a control at (120,80), cursor at client (350,230) and
                        ' PtBase (300,200) gives (170,110). Types 11 and 12 are clamped only at
                        ' zero; all other types are clamped at the pixel margins.
                        If CInt(dClass.Item(PD_IMAGEDATA_TYPE)) = 11 OrElse CInt(dClass.Item(PD_IMAGEDATA_TYPE)) = 12 Then
                            If PtMain.X < 0 Then PtMain.X = 0
                            If PtMain.Y < 0 Then PtMain.Y = 0
                        Else
                            If PtMain.X < S_PAPERMARGIN_LEFT_P Then PtMain.X = S_PAPERMARGIN_LEFT_P   '余白幅以内には移動できないように
                            If PtMain.Y < S_PAPERMARGIN_TOP_P Then PtMain.Y = S_PAPERMARGIN_TOP_P   '余白幅以内には移動できないように
                        End If

                        '線の場合用
                        IntDiffLeft = PtMain.X - ctlMove.Left       'コントロールの移動分を保存
                        ' Both deltas are taken after clamping, so the grouped controls below move
                        ' exactly as far as the clamped box.
                        IntDiffTop = PtMain.Y - ctlMove.Top         'コントロールの移動分を保存

                        ctlMove.Location = PtMain

                        ' The row keeps the on-screen pixel position as well as the millimetre
                        ' position computed below.
                        dClass.Item(PD_IMAGEDATAwCtlTop) = ctlMove.Top                                                          '座標設定
                        dClass.Item(PD_IMAGEDATAwCtlLeft) = ctlMove.Left                                                        '座標設定
                        ' Pixels become millimetres as pixel * PD_PIXELSMM / S_RATE minus the
                        ' paper margin. For type 7 with graphic type 0, slope 2 adds half the line
                        ' width to the top and slope 3 adds it to the left, e.g. a 2 mm line moves
                        ' 1 mm. Other type 7 shapes subtract one pixel first.
                        If CInt(dClass.Item(PD_IMAGEDATA_TYPE)) = 7 Then
                            '平線
                            If CByte(dClass.Item(PD_IMAGEDATA_GRAPHICTYPE)) = 0 AndAlso CByte(dClass.Item(PD_IMAGEDATA_GRAPHICSLOPE)) = 2 Then
                                '平線でも左上起点だと大体であってない
                                dClass.Item(PD_IMAGEDATA_LEFT) = ((ctlMove.Left) * PD_PIXELSMM_X / S_RATE) - S_PAPERMARGIN_LEFT '用紙上の座標（単位:mm）を左上起点に
                                dClass.Item(PD_IMAGEDATA_TOP) = ((ctlMove.Top) * PD_PIXELSMM_Y / S_RATE) + (CSng(dClass.Item(PD_IMAGEDATA_GRAPHICLINE)) / 2) - S_PAPERMARGIN_TOP '用紙上の座標（単位:mm）を左上起点に

                            ElseIf CByte(dClass.Item(PD_IMAGEDATA_GRAPHICTYPE)) = 0 AndAlso CByte(dClass.Item(PD_IMAGEDATA_GRAPHICSLOPE)) = 3 Then
                                '平線
                                dClass.Item(PD_IMAGEDATA_LEFT) = ((ctlMove.Left) * PD_PIXELSMM_X / S_RATE) + (CSng(dClass.Item(PD_IMAGEDATA_GRAPHICLINE)) / 2) - S_PAPERMARGIN_LEFT '用紙上の座標（単位:mm）を左上起点に
                                dClass.Item(PD_IMAGEDATA_TOP) = ((ctlMove.Top) * PD_PIXELSMM_Y / S_RATE) - S_PAPERMARGIN_TOP '用紙上の座標（単位:mm）を左上起点に
                            Else
                                dClass.Item(PD_IMAGEDATA_LEFT) = ((ctlMove.Left - 1) * PD_PIXELSMM_X / S_RATE) - S_PAPERMARGIN_LEFT '用紙上の座標（単位:mm）を左上起点に
                                dClass.Item(PD_IMAGEDATA_TOP) = ((ctlMove.Top - 1) * PD_PIXELSMM_Y / S_RATE) - S_PAPERMARGIN_TOP '用紙上の座標（単位:mm）を左上起点に
                            End If
                        ElseIf CInt(dClass.Item(PD_IMAGEDATA_TYPE)) = 11 OrElse CInt(dClass.Item(PD_IMAGEDATA_TYPE)) = 12 Then
                            '日付
                            dClass.Item(PD_IMAGEDATA_LEFT) = ((ctlMove.Left) * PD_PIXELSMM_X / S_RATE) '用紙上の座標（単位:mm）を左上起点に
                            dClass.Item(PD_IMAGEDATA_TOP) = ((ctlMove.Top) * PD_PIXELSMM_Y / S_RATE) '用紙上の座標（単位:mm）を左上起点に
                        Else
                            ' Types 11 and 12 skip the margin subtraction, just as their clamp
                            ' ignores the margins; every other type subtracts it.
                            dClass.Item(PD_IMAGEDATA_LEFT) = ((ctlMove.Left) * PD_PIXELSMM_X / S_RATE) - S_PAPERMARGIN_LEFT '用紙上の座標（単位:mm）を左上起点に
                            dClass.Item(PD_IMAGEDATA_TOP) = ((ctlMove.Top) * PD_PIXELSMM_Y / S_RATE) - S_PAPERMARGIN_TOP '用紙上の座標（単位:mm）を左上起点に
                        End If

                        '########################################################
                        Try
                            ' Every control named with a six-letter marker prefix and the moved
                            ' control's name is shifted by the same clamped delta.
                            For Each ctl As Control In S_MAINPICTUREBOX.Controls
                                '2010/05/31 タグ設定している。
                                If ctl.Name.ToString = vbNullString Then
                                    '処理なし
                                ElseIf ctl.Name = StImgName Then
                                    '処理なし
                                ElseIf ctl.Name.PadRight(6).Substring(6) <> StImgName Then
                                    '処理なし

                                Else
                                    '2010/05/31
                                    '同一番号グループで動かす。
                                    ctl.Left = ctl.Left + IntDiffLeft
                                    ctl.Top = ctl.Top + IntDiffTop

                                End If
                            Next

                        Catch ex As Exception
                            '2010/05/31以降
                            'ctl自体が認識できていない場合に出たCatch

                        End Try
                        '########################################################

                        '再描画
                        ctlMove.Refresh()
                        ' The box is shown again only after its row, its grouped controls and its
                        ' repaint are done.
                        ctlMove.Visible = True

                        ctlMove = Nothing
                    Next
                    ' Resetting origin and size to empty ends this drag.
                    S_ORIGINALPOINT = New Point
                    S_ORIGINALSIZE = New Size


                    '######################################################
                    Dim KeyStartCharctor As String

                    ' In a second pass, boxes whose names start with PtSt, PtLn, PtBx or PtBc are
                    ' raised to the top of the z-order, so these markers stay above any control
                    ' that has just moved.
                    For Each ctl As Control In S_MAINPICTUREBOX.Controls
                        If TypeOf ctl Is PictureBox Then

                            Dim picImg As PictureBox     'PictureBox型への変換
                            '2010/06/03 ボーダー

                            picImg = ctl     'PictureBox型に変換

                            ' Boxes with an empty name, and below those with any other prefix,
                            ' jump to NextLoop, which is the loop's Next.
                            If picImg.Name.ToString = vbNullString Then
                                GoTo NextLoop
                            End If

                            KeyStartCharctor = picImg.Name.PadRight(4).Substring(0, 4)
                            '.PadRight(4)は指定された長さの文字列の末尾にスペースを追加します
                            '.Substring(0, 4)は先頭から4文字だけ切り取る

                            '線のstart点とEND点を最後に動かすのが目的
                            Select Case KeyStartCharctor
                                Case "PtSt", "PtLn", "PtBx", "PtBc"
                                    picImg.BringToFront()
                                Case Else
                                    GoTo NextLoop
                            End Select
                            picImg = Nothing

                        End If

NextLoop:
                    Next


                    '###############################################################
                    '            '####...コントロールの配置を変更したことの通知...#####
                    S_PICTURE_STRING()
                    ' The strings are redrawn before the canvas is refreshed, so the refresh shows
                    ' the new positions.
                    S_MAINPICTUREBOX.Refresh()

                    '範囲制限解除
                    Windows.Forms.Cursor.Clip = New System.Drawing.Rectangle(0, 0, 0, 0)

                    ' Removing before adding keeps the handler added here from stacking on top of
                    ' one already attached to this box.
                    S_EDITCHECK = True
                    RemoveHandler ctlImg.MouseMove, AddressOf CSFormatPictureBox_MouseMove
                    AddHandler ctlImg.MouseMove, AddressOf CSFormatPictureBox_MouseMove

                End If

        End Select

    End Sub

    ''' <summary>
    ''' 特殊計算対応
    ''' </summary>
    ''' <param name="prmTxt"></param>
    ''' <param name="prmSik"></param>
    Private Function S_CULCUDSP(ByVal prmTxt As String, ByVal prmSik As String) As String
        ' Returns prmTxt unchanged when prmSik is empty. Otherwise it prefixes "#", and when the
        ' text contains 特殊 it appends prmSik from its tenth character in braces, e.g. "特殊A" with
        ' "123456789X" gives "#特殊A {X}". In that case prmSik needs at least nine characters.
        Dim wkstr As String

        If prmSik = "" Then
            Return prmTxt

        Else
            wkstr = "#" & prmTxt
            If prmTxt.IndexOf("特殊") = -1 Then
                Return wkstr
            Else
                Return wkstr & " " & "{" & prmSik.Substring(9) & "}"
            End If

        End If

    End Function

    ''' <summary>
    ''' 伸縮処理(拡大）
    ''' </summary>
    Private Sub S_RET_EXPANSION()

        ' The limit is checked before the step, so a rate just under 2 still gains a full 0.2.
        If S_RATE < 2 Then

            S_RATE += CSng(0.2)
            S_PAPERDISPLAY()  '紙の再表示
            S_PICTURE_STRING()
            S_RESIZECONTROL()   'ｺﾝﾄﾛｰﾙの再配置
        End If

    End Sub

    ''' <summary>
    ''' 伸縮処理(縮小）
    ''' </summary>
    Private Sub S_RET_SHRINKING()

        ' Likewise checked before subtracting; the rulers and controls are redrawn at the new
        ' rate.
        If S_RATE > 0.2 Then
            S_RATE -= CSng(0.2)
            S_PAPERDISPLAY()  '紙の再表示
            S_RESIZECONTROL()   'ｺﾝﾄﾛｰﾙの再配置
            S_PICTURE_STRING()
        End If
    End Sub

    ''' <summary>
    ''' Mainの動きと定規の動き
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub S_MAINPICTUREBOX_Move(ByVal sender As Object, ByVal e As EventArgs)
        ' Any exception while drawing is caught and ignored; a ruler not yet replaced keeps its
        ' previous image.
        Try

            Dim intTop As Integer
            Dim intLeft As Integer

            ' The canvas position is zero or negative when it is scrolled. The rulers use it to
            ' widen the scale bitmap and clip the visible window from it.
            intTop = S_MAINPICTUREBOX.Top
            intLeft = S_MAINPICTUREBOX.Left

            Dim tBmp As Bitmap
            Dim tGrp As S_PAGEGRAPHICS = Nothing
            Dim tFnt As Font = New Font("メイリオ", 7)
            '用紙情報
            Dim singPaperMarginLeft As Single = 0
            Dim singPaperMarginTop As Single = 0
            Dim singPaperSizeWidth As Single = 0
            Dim singPaperSizeHeight As Single = 0

            '単位はmm
            singPaperMarginLeft = S_PAPERMARGIN_LEFT
            singPaperMarginTop = S_PAPERMARGIN_TOP
            singPaperSizeWidth = S_PAPERSIZE_WIDTH
            singPaperSizeHeight = S_PAPERSIZE_HEIGHT

            'フォント指定の再設定（変更しないと行っていない）
            tFnt.Dispose()
            tFnt = New Font("メイリオ", 8)

            'おいている場所にXとYコントロールに描画
            With picGuideX
                ' The bitmap is wider by -intLeft and cloned from x = -intLeft, e.g. with Left =
                ' -150 and a ruler 800 wide the bitmap is 950 wide, and the clone shows scale
                ' positions 150 to 950.
                tBmp = New Bitmap(.Width - intLeft, .Height)
                tGrp = Graphics.FromImage(tBmp)
                tGrp.PageUnit = GraphicsUnit.Millimeter
                tGrp.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                Dim LocalSizeX As Integer

                ' The number of labels covers the paper plus 50 mm, e.g. a width of 210 gives 26
                ' labels.
                LocalSizeX = (singPaperSizeWidth + 50) * 0.1

                For I As Integer = 1 To LocalSizeX
                    ' Single-digit labels are shifted 1 mm left and two-digit labels 2 mm, so each
                    ' label sits roughly centred on its mark.
                    If I < 10 Then
                        tGrp.DrawString(I.ToString, tFnt, Brushes.Black, I * 10 * S_RATE - 1, 0)
                    Else
                        tGrp.DrawString(I.ToString, tFnt, Brushes.Black, I * 10 * S_RATE - 2, 0)
                    End If
                Next
                tGrp.Dispose()
                ' The old image is held and disposed only after the new clone has been assigned,
                ' so the ruler never shows a disposed image.
                Dim oldImgX As Image = .Image
                .Image = tBmp.Clone(New Rectangle(intLeft * -1, 0, .Width, .Height), tBmp.PixelFormat)
                tBmp.Dispose()
                If oldImgX IsNot Nothing Then oldImgX.Dispose()
            End With
            With picGuideY
                ' Mirrors the X ruler vertically: the bitmap is taller by -intTop and cloned from
                ' y = -intTop.
                tBmp = New Bitmap(.Width, .Height - intTop)
                tGrp = Graphics.FromImage(tBmp)
                tGrp.PageUnit = GraphicsUnit.Millimeter
                tGrp.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                Dim LocalSizeY As Integer
                LocalSizeY = (singPaperSizeHeight + 50) * 0.1

                For I As Integer = 1 To LocalSizeY
                    If I < 10 Then
                        ' Single-digit labels are indented 1 mm, and all labels are lifted 1.5 mm
                        ' to line up with their marks.
                        tGrp.DrawString(I.ToString, tFnt, Brushes.Black, 1, I * 10 * S_RATE - 1.5)
                    Else
                        tGrp.DrawString(I.ToString, tFnt, Brushes.Black, 0, I * 10 * S_RATE - 1.5)
                    End If
                Next
                tGrp.Dispose()
                Dim oldImgY As Image = .Image
                .Image = tBmp.Clone(New Rectangle(0, intTop * -1, .Width, .Height), tBmp.PixelFormat)
                tBmp.Dispose()
                If oldImgY IsNot Nothing Then oldImgY.Dispose()
            End With
            tBmp = Nothing
            ' The font recreated at size 8 is released here once both rulers are drawn.
            tFnt.Dispose()
        Catch ex As Exception

        End Try
    End Sub
#End Region


End Class
