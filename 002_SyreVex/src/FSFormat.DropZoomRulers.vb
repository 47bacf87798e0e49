' Handles the end of a mouse drag on the layout picture boxes, stepping the zoom in and out,
' formatting a display label, and redrawing the two rulers. On left release, every selected,
' unlocked, undeleted row of S_DATATABLE_FORMAT has its PictureBox moved by the drag distance and
' clamped. The new position is then written back to the row in pixels and in millimetres. S_RATE
' is the zoom factor shared by the millimetre conversion, the zoom steps and the ruler spacing.
' S_ORIGINALPOINT and S_ORIGINALNAME carry the drag state, and this handler clears both once the
' move is done.
Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

#Region "ボタン:マウスミドルアップ　コントロリサイズ"
#Region "button"


    Private Sub CSFormatPictureBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Mpnt As New Point
        Dim mousePosition As System.Drawing.Point = Cursor.Position
        Dim cnt As Integer = 0
        Dim faName As String = Nothing          '移動した親コントロール名
        Dim SclickPipctureBox As PictureBox = sender

        ' A right release opens the popup menu at the cursor; a middle release does nothing here.
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                Me.popMenu.Show(mousePosition)
            Case Windows.Forms.MouseButtons.Left
                ' When the release lands on a different box than the one the drag started on, the
                ' MouseMove handler is detached from the starting "picImg" box and S_ORIGINALNAME
                ' is cleared.
                If S_ORIGINALNAME <> SclickPipctureBox.Name Then
                    For Each ct As Control In S_MAINPICTUREBOX.Controls
                        Dim Sresult As PictureBox = TryCast(ct, PictureBox)
                        If Sresult Is Nothing Then
                            Continue For
                        End If
                        If "picImg" <> ct.Name.Substring(0, 6) Then
                            Continue For
                        End If
                        Dim pic As PictureBox = ct
                        If pic.Name = S_ORIGINALNAME Then
                            RemoveHandler pic.MouseMove, AddressOf CSFormatPictureBox_MouseMove
                            S_ORIGINALNAME = ""
                        End If
                        pic = Nothing
                    Next
                End If
                ' A drag is finished only while S_ORIGINALPOINT holds a point, which is in screen
                ' coordinates.
                If S_ORIGINALPOINT.IsEmpty = False Then
                    Dim sAdjustX As Integer = 0
                    Dim sAdjustY As Integer = 0
                    Dim sBasePnt As Point = S_MAINPICTUREBOX.PointToScreen(S_MAINPICTUREBOX.ClientRectangle.Location)

                    ' sBasePnt becomes the drag start in S_MAINPICTUREBOX client coordinates, so
                    ' the offset added below is the mouse's travel; e.g. start (100,50), mouse now
                    ' (130,40), box at (20,10) gives Mpnt (50,0).
                    sBasePnt.X = S_ORIGINALPOINT.X - sBasePnt.X
                    sBasePnt.Y = S_ORIGINALPOINT.Y - sBasePnt.Y

                    Dim sAryDataRow() As DataRow
                    sAryDataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
                    ' With nothing to move, the drag state and cursor clip are still reset.
                    ' Removing the handler before adding it leaves one subscription rather than
                    ' stacking a second.
                    If sAryDataRow.Length = 0 Then
                        S_ORIGINALPOINT = Nothing
                        Cursor.Clip = Nothing
                        RemoveHandler SclickPipctureBox.MouseMove, AddressOf CSFormatPictureBox_MouseMove
                        AddHandler SclickPipctureBox.MouseMove, AddressOf CSFormatPictureBox_MouseMove
                        Return
                    End If
                    ' Called before any row or control is changed.
                    SrecUndoRedo()

                    For Each sDataRow As DataRow In sAryDataRow
                        Dim pic As PictureBox
                        pic = sDataRow(BasConst.PD_IMAGEDATAwCtlObj)
                        ' Kept hidden while it and its companion controls are repositioned; shown
                        ' again after Refresh.
                        pic.Visible = False
                        faName = pic.Name
                        Mpnt = New Point(pic.Left + S_MAINPICTUREBOX.PointToClient(mousePosition).X - sBasePnt.X,
                                         pic.Top + S_MAINPICTUREBOX.PointToClient(mousePosition).Y - sBasePnt.Y)
                        ' Image and Freename items, and section-1 items when S_LISTSETTING is off,
                        ' may sit anywhere from 0. All other items are held inside the paper
                        ' margins given in pixels.
                        If VP.CtlID.Image = CInt(sDataRow(BasConst.PD_IMAGEDATA_TYPE)) _
                        OrElse VP.CtlID.Freename = CInt(sDataRow(BasConst.PD_IMAGEDATA_TYPE)) _
                        OrElse (Not S_LISTSETTING _
                                AndAlso 1 = CInt(sDataRow(BasConst.PD_IMAGEDATA_SECTION))) Then
                            If 0 > Mpnt.X Then
                                Mpnt.X = 0
                            End If
                            If 0 > Mpnt.Y Then
                                Mpnt.Y = 0
                            End If
                        Else
                            If S_PAPERMARGIN_LEFT_P > Mpnt.X Then
                                Mpnt.X = S_PAPERMARGIN_LEFT_P
                            End If
                            If S_PAPERMARGIN_TOP_P > Mpnt.Y Then
                                Mpnt.Y = S_PAPERMARGIN_TOP_P
                            End If
                        End If
                        ' The applied offset is measured after clamping, so companion controls
                        ' follow the clamped move and not the raw mouse travel.
                        sAdjustX = Mpnt.X - pic.Left
                        sAdjustY = Mpnt.Y - pic.Top
                        pic.Location = Mpnt

                        ' The row keeps the pixel position as well as the millimetre values
                        ' computed below.
                        sDataRow(BasConst.PD_IMAGEDATAwCtlTop) = pic.Top
                        sDataRow(BasConst.PD_IMAGEDATAwCtlLeft) = pic.Left

                        ' Millimetre values are pixels times PD_PIXELSMM, divided by S_RATE, less
                        ' the paper margin. For GRAPHICTYPE 0, half of GRAPHICLINE is added to top
                        ' when GRAPHICSLOPE is 2, or to left when it is 3. Other graphics drop one
                        ' pixel before converting.
                        If VP.CtlID.Graphic = CInt(sDataRow(BasConst.PD_IMAGEDATA_TYPE)) Then
                            If 0 = CByte(sDataRow(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) _
                                AndAlso 2 = CByte(sDataRow(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) Then
                                sDataRow(BasConst.PD_IMAGEDATA_LEFT) = pic.Left * BasConst.PD_PIXELSMM_X / S_RATE - S_PAPERMARGIN_LEFT
                                sDataRow(BasConst.PD_IMAGEDATA_TOP) = pic.Top * BasConst.PD_PIXELSMM_Y / S_RATE + CSng(sDataRow(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * 0.5F - S_PAPERMARGIN_TOP
                            ElseIf 0 = CByte(sDataRow(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) _
                            AndAlso 3 = CByte(sDataRow(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) Then
                                sDataRow(BasConst.PD_IMAGEDATA_LEFT) = pic.Left * BasConst.PD_PIXELSMM_X / S_RATE + CSng(sDataRow(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * 0.5F - S_PAPERMARGIN_LEFT
                                sDataRow(BasConst.PD_IMAGEDATA_TOP) = pic.Top * BasConst.PD_PIXELSMM_Y / S_RATE - S_PAPERMARGIN_TOP
                            Else
                                sDataRow(BasConst.PD_IMAGEDATA_LEFT) = (pic.Left - 1) * BasConst.PD_PIXELSMM_X / S_RATE - S_PAPERMARGIN_LEFT
                                sDataRow(BasConst.PD_IMAGEDATA_TOP) = (pic.Top - 1) * BasConst.PD_PIXELSMM_Y / S_RATE - S_PAPERMARGIN_TOP
                            End If
                        Else
                            If VP.CtlID.Image = CInt(sDataRow(BasConst.PD_IMAGEDATA_TYPE)) _
                                OrElse VP.CtlID.Freename = CInt(sDataRow(BasConst.PD_IMAGEDATA_TYPE)) Then
                                ' Image and Freename positions are stored without subtracting the
                                ' paper margin, matching the clamp to 0 above.
                                sDataRow(BasConst.PD_IMAGEDATA_LEFT) = pic.Left * BasConst.PD_PIXELSMM_X / S_RATE
                                sDataRow(BasConst.PD_IMAGEDATA_TOP) = pic.Top * BasConst.PD_PIXELSMM_Y / S_RATE
                            Else
                                sDataRow(BasConst.PD_IMAGEDATA_LEFT) = pic.Left * BasConst.PD_PIXELSMM_X / S_RATE - S_PAPERMARGIN_LEFT
                                sDataRow(BasConst.PD_IMAGEDATA_TOP) = pic.Top * BasConst.PD_PIXELSMM_Y / S_RATE - S_PAPERMARGIN_TOP
                            End If
                        End If

                        ' Moves the companion controls named by a six-letter marker prefix and
                        ' the parent's name by the same offset. Any exception here is discarded,
                        ' so the loop can stop part way.
                        Try
                            For Each ct As Control In S_MAINPICTUREBOX.Controls
                                ' VB compares Nothing as an empty string, so controls with no name
                                ' are skipped.
                                If ct.Name.ToString = Nothing Then
                                    Continue For
                                End If
                                If "picImg" = ct.Name.Substring(0, 6) Then
                                    Continue For
                                End If
                                ' A control counts as a companion only when its name after the
                                ' first six characters equals the moved box's name.
                                If ct.Name = faName OrElse ct.Name.Substring(6) <> faName Then       '自身はスキップ
                                    Continue For
                                End If
                                ct.Left += sAdjustX
                                ct.Top += sAdjustY
                            Next
                        Catch ex As Exception
                        End Try
                        pic.Refresh()
                        pic.Visible = True
                        pic = Nothing
                    Next
                    S_ORIGINALPOINT = Nothing
                    S_ORIGINALSIZE = Nothing
                    ' After the moves, controls named with the PtSt, PtLn, PtBx or PtBc prefixes
                    ' are raised above the moved boxes. PadRight keeps names shorter than four
                    ' characters from throwing.
                    For Each ct As Control In S_MAINPICTUREBOX.Controls
                        Dim sresult As PictureBox = TryCast(ct, PictureBox)
                        If sresult Is Nothing Then
                            Continue For
                        End If
                        Dim pic As PictureBox = ct
                        If pic.Name.ToString = Nothing Then
                            Continue For
                        End If
                        Dim L4 As String = pic.Name.PadRight(4).Substring(0, 4)
                        If "PtSt" = L4 OrElse
                           "PtLn" = L4 OrElse
                           "PtBx" = L4 OrElse
                           "PtBc" = L4 Then
                            pic.BringToFront()
                        Else
                            Continue For
                        End If
                        pic = Nothing
                    Next
                    SpictureString()
                    S_MAINPICTUREBOX.Refresh()
                    Cursor.Clip = Nothing
                    ' Marks the layout as edited, and re-attaches the MouseMove handler once for
                    ' the next drag.
                    S_EDITCHECK = True
                    RemoveHandler SclickPipctureBox.MouseMove, AddressOf CSFormatPictureBox_MouseMove
                    AddHandler SclickPipctureBox.MouseMove, AddressOf CSFormatPictureBox_MouseMove
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Builds a display label. An empty or Nothing prmSik returns prmTxt unchanged. Otherwise "#"
    ''' is prefixed, and if prmTxt contains "特殊" the text of prmSik from index 9 on is appended in
    ''' braces, e.g. prmTxt "A" gives "#A". That branch needs prmSik to be at least nine characters
    ''' long.
    ''' </summary>
    Private Function SculcuDsp(ByVal prmTxt As String, ByVal prmSik As String) As String
        Dim sRtn As String

        If "" = prmSik Then
            Return prmTxt
        End If

        sRtn = "#" & prmTxt
        If -1 = prmTxt.IndexOf("特殊") Then
            Return sRtn
        End If
        sRtn = sRtn & " {" & prmSik.Substring(9) & "}"
        Return sRtn
    End Function

    ''' <summary>
    ''' Zooms in by 0.2 only while S_RATE is below 2, so from 1.8 it reaches 2.0 and then stops. It
    ''' redraws the paper, the text and the control sizes. It then calls CSMarkerPictureBox_Move for
    ''' each selected row so those rows follow the new scale.
    ''' </summary>
    Private Sub SretExpansion()
        If S_RATE < 2 Then
            S_RATE += 0.2F
            SPaperDisplay()
            SpictureString()
            SresizeControl()

            Dim SaryDataRow() As DataRow
            SaryDataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
            If SaryDataRow.Length = 0 Then
                Return
            End If

            For Each DatRow As DataRow In SaryDataRow
                CSMarkerPictureBox_Move(DatRow)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Zooms out by 0.2 only while S_RATE is above 0.2, then redraws and moves the markers of the
    ''' selected rows, as zooming in does.
    ''' </summary>
    Private Sub SretShrinking()
        If S_RATE > 0.2F Then
            S_RATE -= 0.2F
            SPaperDisplay()
            SresizeControl()
            SpictureString()

            Dim SaryDataRow() As DataRow
            SaryDataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
            If SaryDataRow.Length = 0 Then
                Return
            End If

            For Each DatRow As DataRow In SaryDataRow
                CSMarkerPictureBox_Move(DatRow)
            Next
        End If
    End Sub

#Region "マウスアップ ドラッグスケールダイアログ"
    ''' <summary>
    ''' Rebuilds both ruler images whenever picCps moves, so the labels shift with it. Each old
    ''' bitmap is disposed before a new one of the ruler's size replaces it.
    ''' </summary>
    Private Sub PiccpsMove(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCps.Move
        Dim g As S_PAGEGRAPHICS
        Dim f As Font = New Font("メイリオ", 8)
        Dim sOffset As Single = 0

        ' picCps.Top is converted by PD_PIXELSMM_Y because the drawing below uses millimetres as
        ' its page unit.
        sOffset = Me.picCps.Top * BasConst.PD_PIXELSMM_Y
        With Me.picGuideY
            If .Image IsNot Nothing Then .Image.Dispose()
            .Image = New Bitmap(.Width, .Height)
            g = Graphics.FromImage(.Image)
        End With

        g.PageUnit = GraphicsUnit.Millimeter

        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        ' Draws labels 1 to 50, one every 10 mm scaled by S_RATE; with S_RATE 1 and no offset,
        ' label 3 is drawn at 28.5 mm. Single-digit labels start 1 mm further right so they line
        ' up with two-digit ones.
        For i As Integer = 1 To 0 + 50 Step 1   'Y=50
            If i < 10 Then
                g.DrawString(i.ToString(), f, System.Drawing.Brushes.Black, 1, (i * 10) * S_RATE - 1.5F + sOffset)
            Else
                g.DrawString(i.ToString(), f, System.Drawing.Brushes.Black, 0, (i * 10) * S_RATE - 1.5F + sOffset)
            End If
        Next

        g.Dispose()

        sOffset = Me.picCps.Left * BasConst.PD_PIXELSMM_X
        With Me.picGuideX
            If .Image IsNot Nothing Then .Image.Dispose()
            .Image = New Bitmap(.Width, .Height)
            g = Graphics.FromImage(.Image)
        End With

        g.PageUnit = GraphicsUnit.Millimeter

        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        ' On the horizontal ruler, single-digit labels move back 1 mm and two-digit labels 2 mm,
        ' so each number sits on its mark.
        For i As Integer = 1 To 0 + 50 Step 1
            If i < 10 Then
                g.DrawString(i.ToString(), f, System.Drawing.Brushes.Black, (i * 10) * S_RATE - 1.0F + sOffset, 0)
            Else
                g.DrawString(i.ToString(), f, System.Drawing.Brushes.Black, (i * 10) * S_RATE - 2.0F + sOffset, 0)
            End If
        Next

        g.Dispose()
        f.Dispose()

    End Sub
#End Region

#End Region

#End Region


End Class
