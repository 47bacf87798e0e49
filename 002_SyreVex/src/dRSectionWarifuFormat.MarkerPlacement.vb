' Moves the small marker PictureBoxes that frame an item on the main picture box, and starts a
' drag when a marker is pressed. CSMarkerPictureBox_Move reads one item's DataRow and takes the
' bounds of the item's PictureBox. It then moves markers found in S_MAINPICTUREBOX.Controls by
' name to the item's corners and edge midpoints. The item type, bar type, alignment, angle and
' graphic type columns decide whether two or eight markers are used and which name prefix they
' carry. CSMarkerPictureBox_MouseDown attaches the MouseMove handler and records the marker name,
' the click offset and the start cursor position in the shared fields S_MOUSEDOWN, S_PICIMGSIZE,
' S_PICIMGPOINT and S_MAINPANELSTART. It then confines the cursor to the form's working area.
Partial Public Class dRSectionWarifuFormat
    Inherits Form

#Region "プロパティー(CSMarkerPictureBox)"
#End Region

#Region "メソッド(CSMarkerPictureBox)"
    ''' <summary>
    ''' イメージコントロールマーカー設定処理
    ''' </summary>
    ''' <param name="row">イメージデータ行</param>
    Private Sub CSMarkerPictureBox_Move(ByVal row As DataRow)

        Dim CTL_NAME$ = ""
        Dim NAME_S$ = ""

        Dim INT_LEFT%
        Dim INT_TOP%
        Dim INT_HEIGHT%
        Dim INT_WIDTH%
        Dim INT_POS_X%
        Dim INT_POS_Y%

        ' CtlName is the suffix shared by all markers of this item. Each lookup below joins a set
        ' prefix (PtSt, PtBc, PtLn or PtBx), a position code whose first letter is the row (T top,
        ' C centre, B bottom) and whose second is the column (L, C, R), and this suffix.
        NAME_S = row("CtlName").ToString

        ' Only left and top are shifted by 2, so every marker sits 2 pixels up and left of the
        ' control's true edge points, while width and height are kept as they are; e.g. Left=100,
        ' Top=50 gives INT_LEFT=98 and INT_TOP=48. This read is outside the Try, so a missing or
        ' non-PictureBox object in that column raises to the caller.
        With CType(row(BasConst.PD_IMAGEDATAwCtlObj), PictureBox)
            INT_LEFT = .Left - 2
            INT_TOP = .Top - 2
            INT_HEIGHT = .Height
            INT_WIDTH = .Width
        End With

        ' Any exception in this block is caught and ignored. For example, an absent marker name
        ' makes Controls(key) return Nothing, so setting .Location throws. Markers moved before
        ' the failure keep their new place, and the remaining ones keep their old one.
        Try
            ' DirectCast needs the column to hold a boxed Integer; DBNull or another numeric type
            ' throws InvalidCastException, which the Catch swallows. A type not matched by any
            ' Case moves no marker.
            Select Case DirectCast(row(BasConst.PD_IMAGEDATA_TYPE), Integer)
                ' Text and date types share this branch with every value from C_PDFCONV through
                ' C_AIOCR_PROPERTY inclusive. When ImgBarType is 0 and the alignment value is
                ' below 4, only two PtSt markers are placed, chosen by angle. Otherwise the eight
                ' PtBc markers frame the control. Both of those columns must hold boxed Byte
                ' values.
                Case PRCD_ITM_TYPE.T_TEXT, PRCD_ITM_TYPE.DT_YYYYMMDD, PRCD_ITM_TYPE.DT_YYMMDD, PRCD_ITM_TYPE.DT_YYYYMM, PRCD_ITM_TYPE.CNT_GETSTR, PRCD_ITM_TYPE.CSV_GETSTR, PRCD_ITM_TYPE.C_PDFCONV To PRCD_ITM_TYPE.C_AIOCR_PROPERTY
                    '------------------------------------------------------------------------------------------------------------------------------
                    '   開始点
                    '------------------------------------------------------------------------------------------------------------------------------
                    If DirectCast(row("ImgBarType"), Byte) = 0 AndAlso DirectCast(row(BasConst.PD_IMAGEDATA_ALIGN), Byte) < 4 Then
                        '   寄せ無し or 寄せ3以下
                        Select Case DirectCast(row(BasConst.PD_IMAGEDATA_KAKUDO), Integer)
                            ' At 90 or 270 degrees the markers go to top-centre and bottom-centre.
                            ' E.g. INT_LEFT=98, INT_TOP=48, width 80, height 30 puts them at
                            ' (138,48) and (138,78).
                            Case 270, 90
                                '   縦出力
                                INT_POS_X = INT_LEFT + CType(INT_WIDTH * 0.5, Integer)
                                With CType(S_MAINPICTUREBOX.Controls("PtStTC" & NAME_S), PictureBox)
                                    .Location = New Point(INT_POS_X, INT_TOP)
                                    .BringToFront()
                                End With
                                With CType(S_MAINPICTUREBOX.Controls("PtStBC" & NAME_S), PictureBox)
                                    .Location = New Point(INT_POS_X, INT_TOP + INT_HEIGHT)
                                    .BringToFront()
                                End With
                            ' Every other angle, 0 and 180 included, uses left-centre and
                            ' right-centre at y = INT_TOP + height/2. With the numbers above that
                            ' gives (98,63) and (178,63).
                            Case Else
                                '   横(and180)
                                INT_POS_Y = INT_TOP + CType(INT_HEIGHT * 0.5, Integer)
                                With CType(S_MAINPICTUREBOX.Controls("PtStCL" & NAME_S), PictureBox)
                                    .Location = New Point(INT_LEFT, INT_POS_Y)
                                    .BringToFront()
                                End With
                                With CType(S_MAINPICTUREBOX.Controls("PtStCR" & NAME_S), PictureBox)
                                    .Location = New Point(INT_LEFT + INT_WIDTH, INT_POS_Y)
                                    .BringToFront()
                                End With
                        End Select

                    Else
                        '   寄せ有
                        INT_POS_X = INT_LEFT + CType(INT_WIDTH * 0.5, Integer)
                        ' Converting a Double to Integer with CType rounds halves to even. Width
                        ' 81 gives 40.5, which becomes 40, and width 83 gives 41.5, which becomes
                        ' 42. For odd sizes the centre markers can therefore sit half a pixel to
                        ' either side of the exact middle.
                        INT_POS_Y = INT_TOP + CType(INT_HEIGHT * 0.5, Integer)

                        ' The eight markers form a 3x3 grid without its centre. With INT_LEFT=98,
                        ' INT_TOP=48, width 80 and height 30, the columns are 98, 138 and 178 and
                        ' the rows are 48, 63 and 78. BringToFront keeps each marker above the
                        ' control it frames.
                        With CType(S_MAINPICTUREBOX.Controls("PtBcTL" & NAME_S), PictureBox)
                            .Location = New Point(INT_LEFT, INT_TOP)
                            .BringToFront()
                        End With
                        With CType(S_MAINPICTUREBOX.Controls("PtBcTC" & NAME_S), PictureBox)
                            .Location = New Point(INT_POS_X, INT_TOP)
                            .BringToFront()
                        End With
                        With CType(S_MAINPICTUREBOX.Controls("PtBcTR" & NAME_S), PictureBox)
                            .Location = New Point(INT_LEFT + INT_WIDTH, INT_TOP)
                            .BringToFront()
                        End With

                        With CType(S_MAINPICTUREBOX.Controls("PtBcCL" & NAME_S), PictureBox)
                            .Location = New Point(INT_LEFT, INT_POS_Y)
                            .BringToFront()
                        End With
                        With CType(S_MAINPICTUREBOX.Controls("PtBcCR" & NAME_S), PictureBox)
                            .Location = New Point(INT_LEFT + INT_WIDTH, INT_POS_Y)
                            .BringToFront()
                        End With

                        With CType(S_MAINPICTUREBOX.Controls("PtBcBL" & NAME_S), PictureBox)
                            .Location = New Point(INT_LEFT, INT_TOP + INT_HEIGHT)
                            .BringToFront()
                        End With
                        With CType(S_MAINPICTUREBOX.Controls("PtBcBC" & NAME_S), PictureBox)
                            .Location = New Point(INT_POS_X, INT_TOP + INT_HEIGHT)
                            .BringToFront()
                        End With
                        With CType(S_MAINPICTUREBOX.Controls("PtBcBR" & NAME_S), PictureBox)
                            .Location = New Point(INT_LEFT + INT_WIDTH, INT_TOP + INT_HEIGHT)
                            .BringToFront()
                        End With
                    End If
                ' Images choose their marker set by graphic type rather than by angle or
                ' alignment, and they always use eight markers.
                Case PRCD_ITM_TYPE.IMAGEV2      '   画像

                    Select Case DirectCast(row(BasConst.PD_IMAGEDATA_GRAPHICTYPE), Byte)
                        ' The BoxType graphic takes the PtLn set, while every other graphic type
                        ' takes PtBx. Both sets use the same grid positions.
                        Case ImageTypeIndex.BoxType
                            ' The midpoints are worked out the same way as in the text branch, so
                            ' the same rounding applies.
                            INT_POS_X = INT_LEFT + CType(INT_WIDTH * 0.5, Integer)
                            INT_POS_Y = INT_TOP + CType(INT_HEIGHT * 0.5, Integer)

                            '   Lineのマーカーを再設定する。
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtLnTL" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT, INT_TOP)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtLnTC" & NAME_S), PictureBox)
                                .Location = New Point(INT_POS_X, INT_TOP)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtLnTR" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT + INT_WIDTH, INT_TOP)
                                .BringToFront()
                            End With

                            With CType(S_MAINPICTUREBOX.Controls.Item("PtLnCL" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT, INT_POS_Y)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtLnCR" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT + INT_WIDTH, INT_POS_Y)
                                .BringToFront()
                            End With

                            With CType(S_MAINPICTUREBOX.Controls.Item("PtLnBL" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT, INT_TOP + INT_HEIGHT)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtLnBC" & NAME_S), PictureBox)
                                .Location = New Point(INT_POS_X, INT_TOP + INT_HEIGHT)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtLnBR" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT + INT_WIDTH, INT_TOP + INT_HEIGHT)
                                .BringToFront()
                            End With

                        ' Any graphic type other than BoxType lands here, including values that
                        ' match no ImageTypeIndex member.
                        Case Else
                            '   Boxのマーカーを再設定する。
                            INT_POS_X = INT_LEFT + CType(INT_WIDTH * 0.5, Integer)
                            INT_POS_Y = INT_TOP + CType(INT_HEIGHT * 0.5, Integer)
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtBxTL" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT, INT_TOP)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtBxTC" & NAME_S), PictureBox)
                                .Location = New Point(INT_POS_X, INT_TOP)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtBxTR" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT + INT_WIDTH, INT_TOP)
                                .BringToFront()
                            End With

                            With CType(S_MAINPICTUREBOX.Controls.Item("PtBxCL" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT, INT_POS_Y)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtBxCR" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT + INT_WIDTH, INT_POS_Y)
                                .BringToFront()
                            End With

                            With CType(S_MAINPICTUREBOX.Controls.Item("PtBxBL" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT, INT_TOP + INT_HEIGHT)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtBxBC" & NAME_S), PictureBox)
                                .Location = New Point(INT_POS_X, INT_TOP + INT_HEIGHT)
                                .BringToFront()
                            End With
                            With CType(S_MAINPICTUREBOX.Controls.Item("PtBxBR" & NAME_S), PictureBox)
                                .Location = New Point(INT_LEFT + INT_WIDTH, INT_TOP + INT_HEIGHT)
                                .BringToFront()
                            End With
                    End Select
                ' Barcodes and QR codes reuse the PtBx names and positions of non-box images. A
                ' PtBx marker set must therefore exist under the item's CtlName for these types
                ' too.
                Case PRCD_ITM_TYPE.BARCODE, PRCD_ITM_TYPE.QRCODE
                    '   Boxのマーカーを再設定する。
                    INT_POS_X = INT_LEFT + CType(INT_WIDTH * 0.5, Integer)
                    INT_POS_Y = INT_TOP + CType(INT_HEIGHT * 0.5, Integer)
                    With CType(S_MAINPICTUREBOX.Controls.Item("PtBxTL" & NAME_S), PictureBox)
                        .Location = New Point(INT_LEFT, INT_TOP)
                        .BringToFront()
                    End With
                    With CType(S_MAINPICTUREBOX.Controls.Item("PtBxTC" & NAME_S), PictureBox)
                        .Location = New Point(INT_POS_X, INT_TOP)
                        .BringToFront()
                    End With
                    With CType(S_MAINPICTUREBOX.Controls.Item("PtBxTR" & NAME_S), PictureBox)
                        .Location = New Point(INT_LEFT + INT_WIDTH, INT_TOP)
                        .BringToFront()
                    End With

                    With CType(S_MAINPICTUREBOX.Controls.Item("PtBxCL" & NAME_S), PictureBox)
                        .Location = New Point(INT_LEFT, INT_POS_Y)
                        .BringToFront()
                    End With
                    With CType(S_MAINPICTUREBOX.Controls.Item("PtBxCR" & NAME_S), PictureBox)
                        .Location = New Point(INT_LEFT + INT_WIDTH, INT_POS_Y)
                        .BringToFront()
                    End With

                    With CType(S_MAINPICTUREBOX.Controls.Item("PtBxBL" & NAME_S), PictureBox)
                        .Location = New Point(INT_LEFT, INT_TOP + INT_HEIGHT)
                        .BringToFront()
                    End With
                    With CType(S_MAINPICTUREBOX.Controls.Item("PtBxBC" & NAME_S), PictureBox)
                        .Location = New Point(INT_POS_X, INT_TOP + INT_HEIGHT)
                        .BringToFront()
                    End With
                    With CType(S_MAINPICTUREBOX.Controls.Item("PtBxBR" & NAME_S), PictureBox)
                        .Location = New Point(INT_LEFT + INT_WIDTH, INT_TOP + INT_HEIGHT)
                        .BringToFront()
                    End With
            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' マーカマウスダウン処理
    ''' </summary>
    Private Sub CSMarkerPictureBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        '-----------------------------------------------------------------------------
        ''   コード
        '-----------------------------------------------------------------------------
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        ' Only PictureBox senders are supported; any other sender throws InvalidCastException
        ' here, outside any Try.
        Dim senderPictureBox = CType(sender, PictureBox)

        With senderPictureBox
            '------------------------------------------------------------------
            ' イベントハンドラ追加
            '------------------------------------------------------------------
            RemoveHandler .MouseMove, New System.Windows.Forms.MouseEventHandler(AddressOf CSMarkerPictureBox_MouseMove)
            ' Delegates compare equal by target and method, so the RemoveHandler just above drops
            ' an earlier subscription of the same handler. Pressing the same marker again
            ' therefore never stacks a second MouseMove call. The lines that follow store the
            ' click offset inside the marker twice, once as a Size and once as a Point, with
            ' identical values.
            AddHandler .MouseMove, New MouseEventHandler(AddressOf CSMarkerPictureBox_MouseMove)
            '------------------------------------------------------------------
            ' マーカーの名前を保管
            '------------------------------------------------------------------
            S_MOUSEDOWN = .Name

            '------------------------------------------------------------------
            ' マーカーをメインパネルの前表面へ移動し操作可能にする。
            '------------------------------------------------------------------
            .BringToFront()
            '------------------------------------------------------------------
            ' マーカー内のクリック位置を保管
            '------------------------------------------------------------------
            S_PICIMGSIZE = New Size(e.X, e.Y)
            '------------------------------------------------------------------
            ' マーカー内のクリック位置を保管
            '------------------------------------------------------------------
            S_PICIMGPOINT = New Point(e.X, e.Y)
            '------------------------------------------------------------------
            ' メインパネル上のカーソル位置を保管
            '------------------------------------------------------------------
            With S_MAINPICTUREBOX
                ' The drag origin is stored in S_MAINPICTUREBOX client coordinates, unlike the
                ' marker-relative offset stored above. The clip that follows converts a
                ' form-client rectangle to screen coordinates. It leaves an 18-pixel margin left
                ' and top, below the menu height, and excludes the scroll bar widths. E.g. a
                ' client area of 800x600 with menu 20 and scroll bars 17 gives (18, 38, 765, 545).
                ' The clip stays in effect until Cursor.Clip is set again.
                S_MAINPANELSTART = New Point(.PointToClient(Cursor.Position).X, .PointToClient(Cursor.Position).Y)
            End With
            '------------------------------------------------------------------
            '   マウス操作範囲制限
            '------------------------------------------------------------------
            Cursor.Clip = Me.RectangleToScreen(New Rectangle(18, 18 + SystemInformation.MenuHeight, ClientSize.Width - 18 - SystemInformation.VerticalScrollBarWidth, ClientSize.Height - 18 - SystemInformation.MenuHeight - SystemInformation.HorizontalScrollBarHeight))
        End With

    End Sub
#End Region

End Class
