' Drags rectangle shapes across the sheet picture box and redraws the rulers beside it. A left
' press on a picture box stores the press point, the box name and the offset inside the box in
' shared fields, attaches ctl_MouseMove and confines the cursor. The release reads those fields,
' so the press must come first. It moves every eligible rectangle by the drag distance, writes its
' new position back into S_PRINTIMAGE, moves the linked "Move" controls, then clears the fields.
' When picCps moves, both ruler images are rebuilt and shifted by the sheet's current Left and
' Top, and a small helper formats display text.
Partial Public Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

#Region "必要なMember宣言"

    'ガイドの算出に使用

#End Region

#Region "Contal用（クリックイベント）変数"

#End Region

#Region "MouseUp"

    ''' <summary>
    ''' Right release opens popMenu at the cursor and left release finishes a drag. Any other button
    ''' does nothing.
    ''' </summary>
    Private Sub ctl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim tmpPoint As Drawing.Point = New Drawing.Point
        Dim thisPoint As Drawing.Point = System.Windows.Forms.Cursor.Position
        Dim tmpPICNO As Integer = 0
        Dim OrgName As String = Nothing
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                popMenu.Show(thisPoint)
                Return
            Case Windows.Forms.MouseButtons.Left

            Case Else
                Return
        End Select

        ' If the release lands on a different box than the one pressed, the pressed box's
        ' MouseMove handler is detached by name and S_ORIGINALNAME is cleared.
        If S_ORIGINALNAME <> CType(sender, PictureBox).Name Then
            For Each ctl As Control In S_MAINPICTUREBOX.Controls
                If TypeOf ctl Is PictureBox Then
                    If CType(ctl, PictureBox).Name = S_ORIGINALNAME Then
                        Dim w_Con As PictureBox = CType(ctl, PictureBox)
                        RemoveHandler CType(ctl, PictureBox).MouseMove, AddressOf ctl_MouseMove
                        w_Con = Nothing
                        S_ORIGINALNAME = ""
                    End If
                End If
            Next
        End If

        ' S_ORIGINALPOINT is set only by ctl_MouseDown and reset below, so a release without a
        ' prior left press moves nothing.
        If S_ORIGINALPOINT.IsEmpty = False Then
            For Each shape As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                If TypeOf shape Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                    Dim poRect As Microsoft.VisualBasic.PowerPacks.RectangleShape = CType(shape, Microsoft.VisualBasic.PowerPacks.RectangleShape)

                    ' Only rectangles with a numeric Tag, a solid border and an unlocked
                    ' S_PRINTIMAGE entry move. The Tag is the index into S_PRINTIMAGE, and every
                    ' matching rectangle moves by the same offset.
                    If poRect.Tag Is Nothing Then Continue For
                    If IsNumeric(poRect.Tag.ToString) = False Then Continue For
                    If poRect.BorderStyle <> Drawing2D.DashStyle.Solid Then Continue For
                    tmpPICNO = CType(poRect.Tag, Integer)
                    If S_PRINTIMAGE(tmpPICNO).sLOCK = True Then Continue For
                    OrgName = poRect.Name


                    ' New position equals the old position plus the cursor's travel in sheet
                    ' client coordinates. For example, Left 100 with a press at X 200 and a
                    ' release at X 230 gives 130.
                    tmpPoint = New Drawing.Point(poRect.Left + S_MAINPICTUREBOX.PointToClient(thisPoint).X - S_ORIGINALPOINT.X, _
                                           poRect.Top + S_MAINPICTUREBOX.PointToClient(thisPoint).Y - S_ORIGINALPOINT.Y)
                    '********************************************************************************
                    '左に範囲外にいく場合
                    If S_PAPERMARGIN_LEFT_P > tmpPoint.X Then
                        tmpPoint.X = S_PAPERMARGIN_LEFT_P
                    End If

                    '上に範囲外にいく場合
                    If S_PAPERMARGIN_TOP_P > tmpPoint.Y Then
                        tmpPoint.Y = S_PAPERMARGIN_TOP_P
                    End If

                    poRect.Location = tmpPoint
                    ' Stores the pixel position back as a value relative to the paper margin,
                    ' scaled by PD_PIXELSMM_X or PD_PIXELSMM_Y and divided by S_RATE.
                    S_PRINTIMAGE(tmpPICNO).sRECTLEFT = poRect.Left * PD_PIXELSMM_X / S_RATE - S_PAPERMARGIN_LEFT
                    S_PRINTIMAGE(tmpPICNO).sRECTTOP = poRect.Top * PD_PIXELSMM_Y / S_RATE - S_PAPERMARGIN_TOP

                    '文字シェイプを移動
                    Try
                        ' A companion control named "Move" followed by the rectangle's name
                        ' follows it, offset by one pixel so it sits inside the border. Exceptions
                        ' in this loop are discarded.
                        For Each ctl As Control In S_MAINPICTUREBOX.Controls
                            If ctl.Name.ToString = Nothing Then
                            Else
                                Dim w_SubString As String = ctl.Name.PadRight(4).Substring(0, 4)
                                If w_SubString = "Move" Then
                                    If ctl.Name.Substring(4) = OrgName Then
                                        ctl.Left = poRect.Left + 1
                                        ctl.Top = poRect.Top + 1
                                    Else
                                        Continue For
                                    End If

                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try

                    poRect = Nothing
                End If

            Next
            S_MAINPICTUREBOX.Refresh()

            ' Resetting these to Nothing makes S_ORIGINALPOINT empty again, which ends the drag
            ' for the check above.
            S_ORIGINALPOINT = Nothing
            S_ORIGINALSIZE = Nothing

            ' Controls whose names start with "Mark" are raised above everything else after the
            ' move.
            For Each ctl As Control In S_MAINPICTUREBOX.Controls
                If TypeOf ctl Is PictureBox Then
                    Dim w_Con As PictureBox = CType(ctl, PictureBox)
                    If w_Con.Name.ToString = Nothing Then Continue For
                    If w_Con.Name.PadRight(4).Substring(0, 4) = "Mark" Then
                        w_Con.BringToFront()
                        w_Con = Nothing
                    End If
                Else
                    Continue For
                End If
            Next
            ' Cursor.Clip is released here, undoing the limit set in ctl_MouseDown, and
            ' S_EDITCHECK records that the layout changed.
            Call S_RET_PICPRINT()
            S_MAINPICTUREBOX.Refresh()
            Cursor.Clip = Nothing

            S_EDITCHECK = True

        End If

    End Sub

#End Region
#Region "MouseDown"
    ''' <summary>
    ''' Only a left press starts a drag.
    ''' </summary>
    Private Sub ctl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)


        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Return
        End If

        Dim ThisPoint As Drawing.Point = System.Windows.Forms.Cursor.Position
        With CType(sender, PictureBox)
            S_ORIGINALNAME = .Name
            ' S_ORIGINALSIZE holds the press offset inside the pressed box, not a size.
            ' S_ORIGINALPOINT holds the press point in the sheet's client coordinates, and
            ' ctl_MouseUp measures the drag from it.
            S_ORIGINALSIZE = New Drawing.Size(e.X, e.Y)

            With S_MAINPICTUREBOX
                S_ORIGINALPOINT = New Drawing.Point(.PointToClient(ThisPoint).X, .PointToClient(ThisPoint).Y)
            End With


            ' The handler is attached once per box on a left press and removed in MouseUp when the
            ' release lands on another box.
            RemoveHandler .MouseMove, AddressOf ctl_MouseMove
            AddHandler .MouseMove, AddressOf ctl_MouseMove
            .BringToFront()
        End With
        ' Limits the cursor to the client area below the menu, inside an 18-pixel band on the left
        ' and top, and clear of the scroll bars.
        Cursor.Clip = Me.RectangleToScreen( _
                     New Rectangle(18, _
                                   18 + SystemInformation.MenuHeight, _
                                   Me.ClientSize.Width - 18 - SystemInformation.VerticalScrollBarWidth, _
                                   Me.ClientSize.Height - 18 - SystemInformation.MenuHeight - _
                                       SystemInformation.HorizontalScrollBarHeight))

    End Sub

#End Region
#Region "計算Logic"

    '利息の計算とか記載事項で使用文字を変換するとき
    Private Function S_CULCUDSP(ByVal prmTxt As String, ByVal prmSik As String) As String
        Dim w_RetString As String = ""
        ' An empty prmSik returns the text unchanged. Otherwise the text gets a "#" prefix, and
        ' text containing "特殊" also gets its part from index nine onward appended in braces, so it
        ' needs at least nine characters.
        If prmSik = "" Then
            Return prmTxt
        Else
            w_RetString = "#" & prmTxt
            If Not (-1 = prmTxt.IndexOf("特殊")) Then
                w_RetString = w_RetString & " {" & prmTxt.Substring(9) & "}"
            End If
            Return w_RetString
        End If
    End Function

#End Region


#Region "定規の移動とPictureBoxによる定規の枠作り"


    Private Sub picCps_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCps.Move
        Try

            ' Left and Top of the sheet act as the scroll offsets for the two rulers.
            Dim posYPic As Integer = S_MAINPICTUREBOX.Top '台紙の位置Y
            Dim posXPic As Integer = S_MAINPICTUREBOX.Left '定規の移動量X


            Dim bmp As System.Drawing.Bitmap
            Dim grafW As System.Drawing.Graphics = Nothing
            Dim grafH As System.Drawing.Graphics = Nothing
            Dim fontW As System.Drawing.Font = New System.Drawing.Font("メイリオ", 7)

            Dim s_MarginW As Single = 0
            Dim s_MarginH As Single = 0
            Dim s_WSized As Single = 0
            Dim s_HSized As Single = 0

            s_MarginW = S_PAPERMARGIN_LEFT
            s_MarginH = S_PAPERMARGIN_TOP
            s_WSized = S_PAPERSIZE_WIDTH
            s_HSized = S_PAPERSIZE_HEIGHT

            ' The 7-point font is replaced before use, so labels are drawn at 8 points.
            fontW.Dispose()
            fontW = New System.Drawing.Font("メイリオ", 8)


            With picGuideX
                ' Subtracting Left widens the bitmap by the scrolled-off amount. For example, Left
                ' -200 adds 200 pixels so labels left of the view still exist.
                bmp = New System.Drawing.Bitmap(.Width - posXPic, .Height)
                grafW = System.Drawing.Graphics.FromImage(bmp)
                ' Units are millimetres, so label i sits at i*10*S_RATE mm. Two-digit labels shift
                ' an extra unit to stay centred on the tick.
                grafW.PageUnit = Drawing.GraphicsUnit.Millimeter
                grafW.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            End With

            Dim i As Integer
            Dim w_KeisanValue As Integer
            ' The label count covers the paper width plus 50, in steps of ten. A width of 210
            ' gives CInt(26) = 26 labels.
            w_KeisanValue = CInt((s_WSized + 50) * 0.1)
            For i = 1 To w_KeisanValue
                If i < 10 Then
                    grafW.DrawString(i.ToString, fontW, Brushes.Black, i * 10 * S_RATE - 1, 0)
                Else
                    grafW.DrawString(i.ToString, fontW, Brushes.Black, i * 10 * S_RATE - 2, 0)
                End If
            Next
            grafW.Dispose()

            With picGuideX
                '新しいImageオブジェクトを作成して、それをPictureBoxコントロールのImageプロパティに設定する

                Dim oldImgX As System.Drawing.Image = .Image
                ' Cloning from X = -Left cuts out the visible window of the wider bitmap. The
                ' previous image is disposed only after the new one is assigned.
                .Image = bmp.Clone(New System.Drawing.Rectangle(posXPic * -1, 0, .Width, .Height), bmp.PixelFormat)
                If oldImgX IsNot Nothing Then oldImgX.Dispose()

            End With

            bmp.Dispose()

            With picGuideY
                '描画先とするImageオブジェクトを作成する
                bmp = New System.Drawing.Bitmap(.Width, .Height - posYPic)
                grafH = System.Drawing.Graphics.FromImage(bmp)
                grafH.PageUnit = Drawing.GraphicsUnit.Millimeter
                grafH.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            End With


            w_KeisanValue = CInt((s_HSized + 50) * 0.1)
            For i = 1 To w_KeisanValue
                If i < 10 Then
                    grafH.DrawString(i.ToString, fontW, Brushes.Black, 1, i * 10 * S_RATE - 1.5)
                Else
                    grafH.DrawString(i.ToString, fontW, Brushes.Black, 0, i * 10 * S_RATE - 1.5)
                End If

            Next
            grafH.Dispose()

            With picGuideY
                Dim oldImgY As System.Drawing.Image = .Image
                .Image = bmp.Clone(New System.Drawing.Rectangle(0, posYPic * -1, .Width, .Height), bmp.PixelFormat)
                If oldImgY IsNot Nothing Then oldImgY.Dispose()

            End With

            bmp.Dispose()
            bmp = Nothing
            fontW.Dispose()
        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Handles the form's StyleChanged event without doing anything.
    ''' </summary>
    Private Sub dRSectionWarifuEdit_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.StyleChanged

    End Sub

End Class
