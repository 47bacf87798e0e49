' Draws a live dashed outline of the new bounds while a resize marker is dragged with the left
' button over the main picture box. On each move the handler takes the cursor offset from
' S_MAINPANELSTART, reads the six-character handle code from the start of the marker's name, and
' repaints S_MAINPICTUREBOX to clear earlier outlines. It then walks each selected, undeleted,
' unlocked row of S_DATATABLE_FORMAT and computes the rectangle that row's PictureBox would take
' if the dragged edge followed the cursor, flipping past the opposite edge when crossed. Each
' rectangle is moved to screen coordinates, trimmed to SRctArea and drawn as a reversible frame.
' No control is resized here; the only shared state written is S_MAINPANELEND.
Imports System.Drawing.Imaging

Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

#Region "★マーカーマウスムーブハンドラー"
    ''' <summary>
    ''' Mouse-move handler for a marker PictureBox; the sender's Name must be at least six
    ''' characters long, because its first six characters are the handle code that decides which
    ''' edges of each selected control follow the cursor.
    ''' </summary>
    Private Sub CSMarkerPictureBox_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)

        ' Outlines are drawn only during a left-button drag; plain hovering or other buttons leave
        ' the screen untouched.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        ' Left, top, width and height of the outline for the current row, in the same coordinate
        ' space as the control's Left and Top; every matched handle case assigns all four before
        ' the rectangle is built.
        Dim WintMovemntX1 As Integer = 0
        Dim WintMovemntW1 As Integer = 0
        Dim WintMovemntY1 As Integer = 0
        Dim WintMovemntH1 As Integer = 0

        Dim cPict As Windows.Forms.PictureBox = CType(sender, PictureBox)
        If cPict.Name Is Nothing Then Exit Sub
        ' In Visual Basic a string compared with Nothing by = also matches the empty string, so an
        ' unnamed marker exits here before Substring would throw.
        If cPict.Name.ToString = Nothing Then Exit Sub

        Dim cName As String = Nothing
        Dim cNumB As String = Nothing

        Dim tAllNM As String = ""
        Dim tCtlNM As String = ""

        Dim wW As Integer = 0
        Dim wH As Integer = 0
        Dim wKAKUDO As Integer = 0

        Dim wRctP As Drawing.Rectangle

        Dim mOffX As Integer
        Dim mOffY As Integer

        Dim wPict As Windows.Forms.PictureBox
        Dim WdRow() As DataRow

        'マウス位置取得
        With S_MAINPICTUREBOX
            ' The cursor is read in S_MAINPICTUREBOX client coordinates and stored in the shared
            ' S_MAINPANELEND, so S_MAINPANELSTART must already hold the drag start in the same
            ' client space for the offset below to mean anything.
            S_MAINPANELEND = New Point(.PointToClient(System.Windows.Forms.Cursor.Position).X, _
                                       .PointToClient(System.Windows.Forms.Cursor.Position).Y)
        End With

        ' Offset is measured from the drag start, not the previous move, so each move redraws from
        ' the original bounds; e.g. start (100,80) and cursor (130,60) give mOffX 30 and mOffY
        ' -20.
        mOffX = S_MAINPANELEND.X - S_MAINPANELSTART.X
        mOffY = S_MAINPANELEND.Y - S_MAINPANELSTART.Y

        ' cNumB is the handle code used by every Select below; cName is the remainder after the
        ' sixth character.
        cName = cPict.Name.Substring(6)
        cNumB = cPict.Name.Substring(0, 6)

        ' Repainting first paints over the reversible frames drawn on the previous move, so only
        ' the outlines for the current cursor position remain visible.
        S_MAINPICTUREBOX.Refresh()

        wPict = Nothing
        ' Only rows that are not deleted, not image-locked and currently selected get an outline;
        ' a drag on one marker therefore previews all selected controls at once.
        WdRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' With no matching row the method ends after the refresh, leaving the box with no outline.
        If WdRow.Length = 0 Then Exit Sub

        ' Each row uses the same mOffX and mOffY, so every selected control's outline grows or
        ' shrinks by the same amount from its own current bounds.
        For Each wRow As DataRow In WdRow
            tCtlNM = wRow.Item("CtlName").ToString
            ' The row carries its PictureBox object in this column; the outline is based on that
            ' control's live Left, Top, Width and Height.
            wPict = CType(wRow.Item(BasConst.PD_IMAGEDATAwCtlObj), PictureBox)

            ' Screen position of the main box's client origin, used later to turn control
            ' coordinates into the screen coordinates DrawReversibleFrame expects.
            Dim wMAIN_Screen_Point As Drawing.Point = S_MAINPICTUREBOX.PointToScreen(S_MAINPICTUREBOX.ClientRectangle.Location)

            '全選択されているコントロールを確認
            tAllNM += "," + tCtlNM

            ' Types 0 to 5 and 21 to 29 may be limited to one axis below; types 7, 11 and 12
            ' always resize on both axes; any other type draws nothing.
            Select Case CInt(wRow.Item(BasConst.PD_IMAGEDATA_TYPE))
                Case 0, 1, 2, 3, 4, 5, 21 To 29

                    ' When ImgBarType is 0 and the ALIGN value is below 4, only one axis is
                    ' resizable, chosen by the KAKUDO value; otherwise the branch further down
                    ' resizes both axes.
                    If CByte(wRow.Item("ImgBarType")) = 0 AndAlso 4 > CByte(wRow.Item(BasConst.PD_IMAGEDATA_ALIGN)) Then

                        ' A nonzero PICH value on this kind of row skips it, so no outline is
                        ' drawn for that control.
                        If CSng(wRow.Item(BasConst.PD_IMAGEDATA_PICH)) <> 0 Then Continue For

                        wKAKUDO = CInt(wRow.Item(BasConst.PD_IMAGEDATA_KAKUDO))

                        Select Case wKAKUDO
                            ' At 90 or 270 only height can change; corner handles are grouped with
                            ' the top or bottom edge and their horizontal offset is ignored.
                            Case 90, 270

                                Select Case cNumB

                                    ' Top-edge handles move the top by mOffY. Top 100, height 50:
                                    ' mOffY 30 gives Y 130, H 20; mOffY 70 crosses the bottom, so
                                    ' the frame starts at the old bottom (150) with H 20.
                                    Case "PtStTC", "PtBxTL", "PtBxTC", "PtBxTR", "PtBcTL", "PtBcTC", "PtBcTR", "PtLnTL", "PtLnTC", "PtLnTR"
                                        If wPict.Height - mOffY > 0 Then
                                            WintMovemntX1 = wPict.Left
                                            WintMovemntY1 = wPict.Top + mOffY
                                            WintMovemntW1 = wPict.Width
                                            WintMovemntH1 = wPict.Height - mOffY
                                        Else
                                            WintMovemntX1 = wPict.Left
                                            WintMovemntY1 = wPict.Top + wPict.Height
                                            WintMovemntW1 = wPict.Width
                                            WintMovemntH1 = mOffY - wPict.Height
                                        End If

                                    ' Bottom-edge handles stretch the height. Top 100, height 50:
                                    ' mOffY 20 gives H 70; mOffY -70 crosses the top, giving Y 80
                                    ' and H 20 so the frame lies above the old top.
                                    Case "PtStBC", "PtBxBL", "PtBxBC", "PtBxBR", "PtBcBL", "PtBcBC", "PtBcBR", "PtLnBL", "PtLnBC", "PtLnBR"
                                        If wPict.Height + mOffY > 0 Then
                                            WintMovemntX1 = wPict.Left
                                            WintMovemntY1 = wPict.Top
                                            WintMovemntW1 = wPict.Width
                                            WintMovemntH1 = wPict.Height + mOffY
                                        Else
                                            WintMovemntX1 = wPict.Left
                                            WintMovemntY1 = wPict.Top + wPict.Height + mOffY
                                            WintMovemntW1 = wPict.Width
                                            WintMovemntH1 = wPict.Top - WintMovemntY1
                                        End If

                                    Case Else
                                        ' Handles outside both vertical groups, such as a
                                        ' centre-left marker on a 90 or 270 row, produce no
                                        ' outline for this row.
                                        Continue For
                                End Select
                            Case Else
                                ' Any other KAKUDO value allows only width changes; corner handles
                                ' are grouped with the left or right edge and their vertical
                                ' offset is ignored.
                                Select Case cNumB
                                    ' Left-edge handles move the left side by mOffX. Left 10,
                                    ' width 40: mOffX 10 gives X 20, W 30; mOffX 60 crosses the
                                    ' right side, giving X 50 and W 20.
                                    Case "PtStCL", "PtBxCL", "PtBxTL", "PtBxBL", "PtBcCL", "PtBcTL", "PtBcBL", "PtLnTL", "PtLnCL", "PtLnBL"
                                        If wPict.Width - mOffX > 0 Then
                                            WintMovemntX1 = wPict.Left + mOffX
                                            WintMovemntY1 = wPict.Top
                                            WintMovemntW1 = wPict.Width - mOffX
                                            WintMovemntH1 = wPict.Height
                                        Else
                                            WintMovemntX1 = wPict.Left + wPict.Width
                                            WintMovemntY1 = wPict.Top
                                            WintMovemntW1 = mOffX - wPict.Width
                                            WintMovemntH1 = wPict.Height
                                        End If

                                    ' Right-edge handles stretch the width. Left 10, width 40:
                                    ' mOffX -60 makes width plus offset -20, so X becomes -10 and
                                    ' W is left minus that X, 20.
                                    Case "PtStCR", "PtBxCR", "PtBxTR", "PtBxBR", "PtBcCR", "PtBcTR", "PtBcBR", "PtLnTR", "PtLnCR", "PtLnBR"
                                        If wPict.Width + mOffX > 0 Then
                                            WintMovemntX1 = wPict.Left
                                            WintMovemntY1 = wPict.Top
                                            WintMovemntW1 = wPict.Width + mOffX
                                            WintMovemntH1 = wPict.Height
                                        Else
                                            WintMovemntX1 = wPict.Left + wPict.Width + mOffX
                                            WintMovemntY1 = wPict.Top
                                            WintMovemntW1 = wPict.Left - WintMovemntX1
                                            WintMovemntH1 = wPict.Height
                                        End If

                                    Case Else
                                        ' Top- or bottom-centre markers on a row limited to width
                                        ' changes produce no outline.
                                        Continue For
                                End Select
                        End Select

                    Else '●１行テキストにかぶったときも同様の判定をする。
                        ' Here both axes can change: edge-centre codes move one side, and corner
                        ' codes apply the vertical and horizontal rules independently, each with
                        ' the same flip-past-the-opposite-edge behaviour as the single-axis cases.
                        Select Case cNumB

                            ' Same top, bottom, left and right formulas as the single-axis branch,
                            ' but only the centre codes of each side reach these four cases.
                            Case "PtStTC", "PtBxTC", "PtBcTC", "PtLnTC"
                                If wPict.Height - mOffY > 0 Then
                                    WintMovemntX1 = wPict.Left
                                    WintMovemntY1 = wPict.Top + mOffY
                                    WintMovemntW1 = wPict.Width
                                    WintMovemntH1 = wPict.Height - mOffY
                                Else
                                    WintMovemntX1 = wPict.Left
                                    WintMovemntY1 = wPict.Top + wPict.Height
                                    WintMovemntW1 = wPict.Width
                                    WintMovemntH1 = mOffY - wPict.Height
                                End If
                            Case "PtStBC", "PtBxBC", "PtBcBC", "PtLnBC"
                                If wPict.Height + mOffY > 0 Then
                                    WintMovemntX1 = wPict.Left
                                    WintMovemntY1 = wPict.Top
                                    WintMovemntW1 = wPict.Width
                                    WintMovemntH1 = wPict.Height + mOffY
                                Else
                                    WintMovemntX1 = wPict.Left
                                    WintMovemntY1 = wPict.Top + wPict.Height + mOffY
                                    WintMovemntW1 = wPict.Width
                                    WintMovemntH1 = wPict.Top - WintMovemntY1
                                End If
                            Case "PtStCL", "PtBxCL", "PtBcCL", "PtLnCL"
                                If wPict.Width - mOffX > 0 Then
                                    WintMovemntX1 = wPict.Left + mOffX
                                    WintMovemntY1 = wPict.Top
                                    WintMovemntW1 = wPict.Width - mOffX
                                    WintMovemntH1 = wPict.Height
                                Else
                                    WintMovemntX1 = wPict.Left + wPict.Width
                                    WintMovemntY1 = wPict.Top
                                    WintMovemntW1 = mOffX - wPict.Width
                                    WintMovemntH1 = wPict.Height
                                End If
                            Case "PtStCR", "PtBxCR", "PtBcCR", "PtLnCR"
                                If wPict.Width + mOffX > 0 Then
                                    WintMovemntX1 = wPict.Left
                                    WintMovemntY1 = wPict.Top
                                    WintMovemntW1 = wPict.Width + mOffX
                                    WintMovemntH1 = wPict.Height
                                Else
                                    WintMovemntX1 = wPict.Left + wPict.Width + mOffX
                                    WintMovemntY1 = wPict.Top
                                    WintMovemntW1 = wPict.Left - WintMovemntX1
                                    WintMovemntH1 = wPict.Height
                                End If
                            ' Top-left corner: with top 100, height 50, left 10, width 40 and
                            ' offsets (10,10), the outline becomes X 20, Y 110, W 30, H 40.
                            Case "PtBxTL", "PtBcTL", "PtLnTL"
                                If wPict.Height - mOffY > 0 Then
                                    WintMovemntY1 = wPict.Top + mOffY
                                    WintMovemntH1 = wPict.Height - mOffY
                                Else
                                    WintMovemntY1 = wPict.Top + wPict.Height
                                    WintMovemntH1 = mOffY - wPict.Height
                                End If

                                If wPict.Width - mOffX > 0 Then
                                    WintMovemntX1 = wPict.Left + mOffX
                                    WintMovemntW1 = wPict.Width - mOffX
                                Else
                                    WintMovemntX1 = wPict.Left + wPict.Width
                                    WintMovemntW1 = mOffX - wPict.Width
                                End If
                            ' Bottom-left corner: bottom edge follows mOffY as a stretch, left
                            ' edge follows mOffX as a move, each flipping on its own when crossed.
                            Case "PtBxBL", "PtBcBL", "PtLnBL"
                                If wPict.Height + mOffY > 0 Then
                                    WintMovemntY1 = wPict.Top
                                    WintMovemntH1 = wPict.Height + mOffY
                                Else
                                    WintMovemntY1 = wPict.Top + wPict.Height + mOffY
                                    WintMovemntH1 = wPict.Top - WintMovemntY1
                                End If

                                If wPict.Width - mOffX > 0 Then
                                    WintMovemntX1 = wPict.Left + mOffX
                                    WintMovemntW1 = wPict.Width - mOffX
                                Else
                                    WintMovemntX1 = wPict.Left + wPict.Width
                                    WintMovemntW1 = mOffX - wPict.Width
                                End If
                            ' Top-right corner: top edge moves with mOffY while the right edge
                            ' stretches with mOffX.
                            Case "PtBxTR", "PtBcTR", "PtLnTR"
                                If wPict.Height - mOffY > 0 Then
                                    WintMovemntY1 = wPict.Top + mOffY
                                    WintMovemntH1 = wPict.Height - mOffY
                                Else
                                    WintMovemntY1 = wPict.Top + wPict.Height
                                    WintMovemntH1 = mOffY - wPict.Height
                                End If

                                If wPict.Width + mOffX > 0 Then
                                    WintMovemntX1 = wPict.Left
                                    WintMovemntW1 = wPict.Width + mOffX
                                Else
                                    WintMovemntX1 = wPict.Left + wPict.Width + mOffX
                                    WintMovemntW1 = wPict.Left - WintMovemntX1
                                End If
                            ' Bottom-right corner: both height and width stretch; with offsets
                            ' (-10,-10) on a 40 by 50 control the outline shrinks to 30 by 40 at
                            ' the same top-left.
                            Case "PtBxBR", "PtBcBR", "PtLnBR"
                                If wPict.Height + mOffY > 0 Then
                                    WintMovemntY1 = wPict.Top
                                    WintMovemntH1 = wPict.Height + mOffY
                                Else
                                    WintMovemntY1 = wPict.Top + wPict.Height + mOffY
                                    WintMovemntH1 = wPict.Top - WintMovemntY1
                                End If
                                If wPict.Width + mOffX > 0 Then
                                    WintMovemntX1 = wPict.Left
                                    WintMovemntW1 = wPict.Width + mOffX
                                Else
                                    WintMovemntX1 = wPict.Left + wPict.Width + mOffX
                                    WintMovemntW1 = wPict.Left - WintMovemntX1
                                End If
                        End Select
                    End If

                    ' Adds the main box's screen origin to the control's Left and Top, treating
                    ' them as positions inside S_MAINPICTUREBOX, to give the screen rectangle for
                    ' drawing.
                    wRctP = New Rectangle(WintMovemntX1 + wMAIN_Screen_Point.X,
                                          WintMovemntY1 + wMAIN_Screen_Point.Y,
                                          WintMovemntW1,
                                          WintMovemntH1)

                    'チェックの厳密化
                    If wRctP.X < SRctArea.X Then
                        ' Trims each side that leaves SRctArea, compared in screen coordinates;
                        ' e.g. X 90, width 50 against an area starting at 100 becomes X 100, width
                        ' 40.
                        wRctP.Width -= (SRctArea.X - wRctP.X)
                        wRctP.X = SRctArea.X
                    End If
                    If wRctP.Y < SRctArea.Y Then
                        wRctP.Height -= (SRctArea.Y - wRctP.Y)
                        wRctP.Y = SRctArea.Y
                    End If
                    ' Right and bottom overhangs shrink the size only, since the left and top have
                    ' already been pulled inside the area.
                    If wRctP.X + wRctP.Width > SRctArea.X + SRctArea.Width Then
                        wRctP.Width -= ((wRctP.X + wRctP.Width) - (SRctArea.X + SRctArea.Width))
                    End If
                    If wRctP.Y + wRctP.Height > SRctArea.Y + SRctArea.Height Then
                        wRctP.Height -= ((wRctP.Y + wRctP.Height) - (SRctArea.Y + SRctArea.Height))
                    End If

                    ' Reversible frames are drawn directly on the screen, outside normal painting;
                    ' the next move's Refresh covers them before new ones appear.
                    Windows.Forms.ControlPaint.DrawReversibleFrame(wRctP, Color.Transparent, FrameStyle.Dashed)

                ' These types skip the ALIGN, bar-type, PICH and KAKUDO checks and always allow
                ' edge and corner resizing on both axes.
                Case 7, 11, 12

                    ' The cases mirror the two-axis branch above; a handle code outside these
                    ' groups leaves the four values as they stood from earlier rows or their
                    ' initial zeros.
                    Select Case cNumB

                        Case "PtStTC", "PtBxTC", "PtBcTC", "PtLnTC"
                            If wPict.Height - mOffY > 0 Then
                                WintMovemntX1 = wPict.Left
                                WintMovemntY1 = wPict.Top + mOffY
                                WintMovemntW1 = wPict.Width
                                WintMovemntH1 = wPict.Height - mOffY
                            Else
                                WintMovemntX1 = wPict.Left
                                WintMovemntY1 = wPict.Top + wPict.Height
                                WintMovemntW1 = wPict.Width
                                WintMovemntH1 = mOffY - wPict.Height
                            End If
                        Case "PtStBC", "PtBxBC", "PtBcBC", "PtLnBC"
                            If wPict.Height + mOffY > 0 Then
                                WintMovemntX1 = wPict.Left
                                WintMovemntY1 = wPict.Top
                                WintMovemntW1 = wPict.Width
                                WintMovemntH1 = wPict.Height + mOffY
                            Else
                                WintMovemntX1 = wPict.Left
                                WintMovemntY1 = wPict.Top + wPict.Height + mOffY
                                WintMovemntW1 = wPict.Width
                                WintMovemntH1 = wPict.Top - WintMovemntY1
                            End If
                        Case "PtStCL", "PtBxCL", "PtBcCL", "PtLnCL"
                            If wPict.Width - mOffX > 0 Then
                                WintMovemntX1 = wPict.Left + mOffX
                                WintMovemntY1 = wPict.Top
                                WintMovemntW1 = wPict.Width - mOffX
                                WintMovemntH1 = wPict.Height
                            Else
                                WintMovemntX1 = wPict.Left + wPict.Width
                                WintMovemntY1 = wPict.Top
                                WintMovemntW1 = mOffX - wPict.Width
                                WintMovemntH1 = wPict.Height
                            End If
                        Case "PtStCR", "PtBxCR", "PtBcCR", "PtLnCR"
                            If wPict.Width + mOffX > 0 Then
                                WintMovemntX1 = wPict.Left
                                WintMovemntY1 = wPict.Top
                                WintMovemntW1 = wPict.Width + mOffX
                                WintMovemntH1 = wPict.Height
                            Else
                                WintMovemntX1 = wPict.Left + wPict.Width + mOffX
                                WintMovemntY1 = wPict.Top
                                WintMovemntW1 = wPict.Left - WintMovemntX1
                                WintMovemntH1 = wPict.Height
                            End If
                        Case "PtBxTL", "PtBcTL", "PtLnTL"
                            If wPict.Height - mOffY > 0 Then
                                WintMovemntY1 = wPict.Top + mOffY
                                WintMovemntH1 = wPict.Height - mOffY
                            Else
                                WintMovemntY1 = wPict.Top + wPict.Height
                                WintMovemntH1 = mOffY - wPict.Height
                            End If

                            If wPict.Width - mOffX > 0 Then
                                WintMovemntX1 = wPict.Left + mOffX
                                WintMovemntW1 = wPict.Width - mOffX
                            Else
                                WintMovemntX1 = wPict.Left + wPict.Width
                                WintMovemntW1 = mOffX - wPict.Width
                            End If
                        Case "PtBxBL", "PtBcBL", "PtLnBL"
                            If wPict.Height + mOffY > 0 Then
                                WintMovemntY1 = wPict.Top
                                WintMovemntH1 = wPict.Height + mOffY
                            Else
                                WintMovemntY1 = wPict.Top + wPict.Height + mOffY
                                WintMovemntH1 = wPict.Top - WintMovemntY1
                            End If

                            If wPict.Width - mOffX > 0 Then
                                WintMovemntX1 = wPict.Left + mOffX
                                WintMovemntW1 = wPict.Width - mOffX
                            Else
                                WintMovemntX1 = wPict.Left + wPict.Width
                                WintMovemntW1 = mOffX - wPict.Width
                            End If
                        Case "PtBxTR", "PtBcTR", "PtLnTR"
                            If wPict.Height - mOffY > 0 Then
                                WintMovemntY1 = wPict.Top + mOffY
                                WintMovemntH1 = wPict.Height - mOffY
                            Else
                                WintMovemntY1 = wPict.Top + wPict.Height
                                WintMovemntH1 = mOffY - wPict.Height
                            End If

                            If wPict.Width + mOffX > 0 Then
                                WintMovemntX1 = wPict.Left
                                WintMovemntW1 = wPict.Width + mOffX
                            Else
                                WintMovemntX1 = wPict.Left + wPict.Width + mOffX
                                WintMovemntW1 = wPict.Left - WintMovemntX1
                            End If
                        Case "PtBxBR", "PtBcBR", "PtLnBR"
                            If wPict.Height + mOffY > 0 Then
                                WintMovemntY1 = wPict.Top
                                WintMovemntH1 = wPict.Height + mOffY
                            Else
                                WintMovemntY1 = wPict.Top + wPict.Height + mOffY
                                WintMovemntH1 = wPict.Top - WintMovemntY1
                            End If
                            If wPict.Width + mOffX > 0 Then
                                WintMovemntX1 = wPict.Left
                                WintMovemntW1 = wPict.Width + mOffX
                            Else
                                WintMovemntX1 = wPict.Left + wPict.Width + mOffX
                                WintMovemntW1 = wPict.Left - WintMovemntX1
                            End If
                    End Select

                    ' Converted to screen coordinates the same way as for the other type group.
                    wRctP = New Rectangle(WintMovemntX1 + wMAIN_Screen_Point.X,
                                          WintMovemntY1 + wMAIN_Screen_Point.Y,
                                          WintMovemntW1,
                                          WintMovemntH1)

                    'チェックの厳密化
                    If wRctP.X < SRctArea.X Then
                        ' Same clamping to SRctArea as above, so no outline is drawn outside that
                        ' area.
                        wRctP.Width -= (SRctArea.X - wRctP.X)
                        wRctP.X = SRctArea.X
                    End If
                    If wRctP.Y < SRctArea.Y Then
                        wRctP.Height -= (SRctArea.Y - wRctP.Y)
                        wRctP.Y = SRctArea.Y
                    End If
                    If wRctP.X + wRctP.Width > SRctArea.X + SRctArea.Width Then
                        wRctP.Width -= ((wRctP.X + wRctP.Width) - (SRctArea.X + SRctArea.Width))
                    End If
                    If wRctP.Y + wRctP.Height > SRctArea.Y + SRctArea.Height Then
                        wRctP.Height -= ((wRctP.Y + wRctP.Height) - (SRctArea.Y + SRctArea.Height))
                    End If

                    ' Drawn per row, so several selected controls show several dashed frames at
                    ' once.
                    Windows.Forms.ControlPaint.DrawReversibleFrame(wRctP, Color.Transparent, FrameStyle.Dashed)

            End Select

        Next

    End Sub
#End Region


End Class
