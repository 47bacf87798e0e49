' Draws dashed resize outlines on screen while a marker handle is dragged with the left button
' over the selected layout items. The handle's name says which edge or corner moves, and the
' pointer's offset from the shared start point S_MAINPANELSTART is applied to each selected,
' undeleted, unlocked row of S_DATATABLE_FORMAT. Each row's own picture box supplies the current
' bounds. The row's type, bar type, alignment, pitch and angle decide whether one axis, both axes
' or nothing may change. The handler only writes S_MAINPANELEND and draws frames, so
' S_MAINPANELSTART must already hold the drag's start point; no control or row is changed here.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Imports VB = Microsoft.VisualBasic
Imports BC = VBBarCode4.BarCode

Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

#Region "イベント"

    ''' <summary>
    ''' CSMarkerマウスムーブイベント
    ''' </summary>
    Private Sub CSMarkerPictureBox_MouseMove(sender As Object, e As MouseEventArgs)
        ' Only a left-button drag shows outlines; hovering or other buttons leave the screen and
        ' S_MAINPANELEND untouched.
        If e.Button <> MouseButtons.Left Then Exit Sub

        ' Outline rectangle in the main picture box's client coordinates, declared outside the
        ' loop so each row overwrites it before its frame is drawn.
        Dim px As Integer = 0
        Dim py As Integer = 0
        Dim pw As Integer = 0
        Dim ph As Integer = 0

        ' The sender must be a PictureBox; any other sender type makes CType throw.
        Dim targetPicBox As PictureBox = CType(sender, PictureBox)

        ' The handle is identified only by its name, so an unnamed handle cannot be interpreted
        ' and is ignored.
        If targetPicBox.Name Is Nothing Then Exit Sub
        If targetPicBox.Name.ToString = String.Empty Then Exit Sub

        Dim ct As String = Nothing
        Dim sa As String = Nothing
        Dim sList As String = ""
        Dim cName As String = ""
        Dim tyuusinX As Integer = 0
        Dim tyuusinY As Integer = 0
        Dim angle As Integer = 0
        Dim marginX As Integer
        Dim marginY As Integer
        Dim targetctl As PictureBox = Nothing
        Dim drs() As DataRow

        'マウスポイントパラメーター取得
        S_MAINPANELEND = New Point(S_MAINPICTUREBOX.PointToClient(Cursor.Position).X, S_MAINPICTUREBOX.PointToClient(Cursor.Position).Y)

        ' Offset in pixels from the drag start to the pointer position just stored, positive to
        ' the right and down. Example: start (200,150), pointer (230,140) gives marginX 30 and
        ' marginY -10. S_MAINPANELSTART is not moved here, so the offset adds up from the drag
        ' start rather than from the previous move event.
        marginX = S_MAINPANELEND.X - S_MAINPANELSTART.X
        marginY = S_MAINPANELEND.Y - S_MAINPANELSTART.Y

        ' The first six characters name the handle, and the branches below read its last two
        ' letters: T moves the top edge, B the bottom, L the left, R the right, and C leaves that
        ' axis alone. A name shorter than six characters makes Substring throw.
        ct = targetPicBox.Name.Substring(6)
        sa = targetPicBox.Name.Substring(0, 6)

        ' リフレッシュ
        S_MAINPICTUREBOX.Refresh()

        targetctl = Nothing

        ' The refresh above repaints the picture box and wipes the outlines from the previous
        ' move. Every selected row is outlined together, while deleted and image-locked rows are
        ' left out.
        drs = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' With nothing selected the handler stops after the refresh, so earlier outlines are gone
        ' and none are drawn.
        If drs.Length = 0 Then Exit Sub

        ' オブジェクトデータのパラメーターを持ってくる
        For Each row In drs
            cName = row("CtlName").ToString
            ' Bounds come from the live control kept in the row, so each outline grows from what
            ' is on screen now rather than from stored values.
            targetctl = CType(row(BasConst.PD_IMAGEDATAwCtlObj), PictureBox)

            ' Screen position of the main picture box's client origin. DrawReversibleFrame works
            ' in screen coordinates, so the client rectangle is shifted by this point before
            ' drawing.
            Dim cPoint As Point = S_MAINPICTUREBOX.PointToScreen(S_MAINPICTUREBOX.ClientRectangle.Location)
            sList = sList & "," & cName

            ' The item type picks the rules: types 0–5 and 21–29 may be limited by bar type,
            ' alignment, pitch and angle, types 7, 11 and 12 always resize freely, and any other
            ' type draws no outline.
            Select Case DirectCast(row(BasConst.PD_IMAGEDATA_TYPE), Integer)
                Case 0, 1, 2, 3, 4, 5, 21 To 29

                    ' Bar type 0 with alignment below 4 takes the limited path, where only one
                    ' axis follows the drag; other bar types or alignments fall to the free resize
                    ' in the Else branch.
                    If DirectCast(row("ImgBarType"), Byte) = 0 AndAlso DirectCast(row(BasConst.PD_IMAGEDATA_ALIGN), Byte) < 4 Then

                        ' A limited item with nonzero pitch gets no outline at all.
                        If DirectCast(row(BasConst.PD_IMAGEDATA_PICH), Single) <> 0 Then
                            Continue For
                        End If

                        ' The angle in degrees decides which single axis the limited item may
                        ' resize on.
                        angle = DirectCast(row(BasConst.PD_IMAGEDATA_KAKUDO), Integer)
                        With targetctl
                            Select Case angle

                                ' At 90 or 270 only handles on the top or bottom act, changing the
                                ' height. Corner handles count as their top or bottom edge, and
                                ' their horizontal part is ignored.
                                Case 090, 270

                                    Select Case (sa)
                                        Case "PtStTC",
                                             "PtBxTL", "PtBxTC", "PtBxTR",
                                             "PtBcTL", "PtBcTC", "PtBcTR",
                                             "PtLnTL", "PtLnTC", "PtLnTR"

                                            ' The top edge follows the pointer while it stays
                                            ' above the bottom edge. Example: Top 100, Height 50,
                                            ' marginY 30 gives py 130 and ph 20. With marginY 70
                                            ' the top passes the bottom, so the outline starts at
                                            ' the old bottom 150 with ph 20 and flips instead of
                                            ' taking a negative height.
                                            If .Height - marginY > 0 Then
                                                px = .Left
                                                py = .Top + marginY
                                                pw = .Width
                                                ph = .Height - marginY
                                            Else
                                                px = .Left
                                                py = .Top + .Height
                                                pw = .Width
                                                ph = marginY - .Height
                                            End If

                                        ' Bottom-side handles, corners included, keep the top edge
                                        ' fixed.
                                        Case "PtStBC",
                                             "PtBxBL", "PtBxBC", "PtBxBR",
                                             "PtBcBL", "PtBcBC", "PtBcBR",
                                             "PtLnBL", "PtLnBC", "PtLnBR"

                                            ' If the bottom edge crosses above the top, the
                                            ' outline is mirrored upward. Example: Top 100, Height
                                            ' 50, marginY -80 gives py 70 and ph 30.
                                            If .Height + marginY > 0 Then
                                                px = .Left
                                                py = .Top
                                                pw = .Width
                                                ph = .Height + marginY
                                            Else
                                                px = .Left
                                                py = .Top + .Height + marginY
                                                pw = .Width
                                                ph = .Top - py
                                            End If

                                        ' Side-centre handles draw nothing at this angle.
                                        Case Else
                                            Continue For

                                    End Select
                                ' Any other angle, including 0 and 180, lets only left or right
                                ' handles act, changing the width. Corners count as their side,
                                ' and top- or bottom-centre handles draw nothing.
                                Case Else
                                    Select Case (sa)
                                        Case "PtStCL",
                                             "PtBxCL", "PtBxTL", "PtBxBL",
                                             "PtBcCL", "PtBcTL", "PtBcBL",
                                             "PtLnTL", "PtLnCL", "PtLnBL"

                                            ' The left edge follows the pointer and flips at the
                                            ' right edge. Example: Left 40, Width 60, marginX 20
                                            ' gives px 60 and pw 40. With marginX 90 the outline
                                            ' starts at the old right edge 100 with pw 30.
                                            If .Width - marginX > 0 Then
                                                px = .Left + marginX
                                                py = .Top
                                                pw = .Width - marginX
                                                ph = .Height
                                            Else
                                                px = .Left + .Width
                                                py = .Top
                                                pw = marginX - .Width
                                                ph = .Height
                                            End If

                                        ' Right-side handles, corners included, keep the left edge
                                        ' fixed.
                                        Case "PtStCR",
                                             "PtBxCR", "PtBxTR", "PtBxBR",
                                             "PtBcCR", "PtBcTR", "PtBcBR",
                                             "PtLnTR", "PtLnCR", "PtLnBR"
                                            ' If the right edge crosses left of the left edge, the
                                            ' outline is mirrored leftward. Example: Left 40,
                                            ' Width 60, marginX -100 gives px 0 and pw 40.
                                            If .Width + marginX > 0 Then
                                                px = .Left
                                                py = .Top
                                                pw = .Width + marginX
                                                ph = .Height
                                            Else
                                                px = .Left + .Width + marginX
                                                py = .Top
                                                pw = .Left - px
                                                ph = .Height
                                            End If
                                        ' Top- or bottom-centre handles draw nothing at this
                                        ' angle.
                                        Case Else
                                            Continue For
                                    End Select
                            End Select
                        End With
                    Else
                        ' Free resize: each handle moves its own edge or edges, with the same flip
                        ' rules as above.
                        With targetctl
                            Select Case (sa)
                                ' Top-centre handles change only the vertical extent and flip at
                                ' the bottom edge.
                                Case "PtStTC", "PtBxTC", "PtBcTC", "PtLnTC"

                                    If .Height - marginY > 0 Then
                                        px = .Left
                                        py = .Top + marginY
                                        pw = .Width
                                        ph = .Height - marginY
                                    Else
                                        px = .Left
                                        py = .Top + .Height
                                        pw = .Width
                                        ph = marginY - .Height
                                    End If

                                ' Bottom-centre handles keep the top fixed and mirror upward once
                                ' the height would go negative.
                                Case "PtStBC", "PtBxBC", "PtBcBC", "PtLnBC"

                                    If .Height + marginY > 0 Then
                                        px = .Left
                                        py = .Top
                                        pw = .Width
                                        ph = .Height + marginY
                                    Else
                                        px = .Left
                                        py = .Top + .Height + marginY
                                        pw = .Width
                                        ph = .Top - py
                                    End If

                                ' Left-centre handles change only the horizontal extent.
                                Case "PtStCL", "PtBxCL", "PtBcCL", "PtLnCL"

                                    If .Width - marginX > 0 Then
                                        px = .Left + marginX
                                        py = .Top
                                        pw = .Width - marginX
                                        ph = .Height
                                    Else
                                        px = .Left + .Width
                                        py = .Top
                                        pw = marginX - .Width
                                        ph = .Height
                                    End If

                                ' Right-centre handles keep the left edge fixed and mirror
                                ' leftward past it.
                                Case "PtStCR", "PtBxCR", "PtBcCR", "PtLnCR"

                                    If .Width + marginX > 0 Then
                                        px = .Left
                                        py = .Top
                                        pw = .Width + marginX
                                        ph = .Height
                                    Else
                                        px = .Left + .Width + marginX
                                        py = .Top
                                        pw = .Left - px
                                        ph = .Height
                                    End If

                                ' Corner handles apply the top rule and the left rule
                                ' independently, so each axis can flip on its own. Example: Top
                                ' 100, Height 50, Left 40, Width 60, offset (90, 10) gives px 100,
                                ' pw 30, py 110, ph 40.
                                Case "PtBxTL", "PtBcTL", "PtLnTL"

                                    If .Height - marginY > 0 Then
                                        py = .Top + marginY
                                        ph = .Height - marginY
                                    Else
                                        py = .Top + .Height
                                        ph = marginY - .Height
                                    End If
                                    If .Width - marginX > 0 Then
                                        px = .Left + marginX
                                        pw = .Width - marginX
                                    Else
                                        px = .Left + .Width
                                        pw = marginX - .Width
                                    End If

                                ' Bottom-left corner: the bottom rule on the vertical axis and the
                                ' left rule on the horizontal axis.
                                Case "PtBxBL", "PtBcBL", "PtLnBL"

                                    If .Height + marginY > 0 Then
                                        py = .Top
                                        ph = .Height + marginY
                                    Else
                                        py = .Top + .Height + marginY
                                        ph = .Top - py
                                    End If
                                    If .Width - marginX > 0 Then
                                        px = .Left + marginX
                                        pw = .Width - marginX
                                    Else
                                        px = .Left + .Width
                                        pw = marginX - .Width
                                    End If

                                ' Top-right corner: the top rule vertically and the right rule
                                ' horizontally.
                                Case "PtBxTR", "PtBcTR", "PtLnTR"

                                    If .Height - marginY > 0 Then
                                        py = .Top + marginY
                                        ph = .Height - marginY
                                    Else
                                        py = .Top + .Height
                                        ph = marginY - .Height
                                    End If
                                    If .Width + marginX > 0 Then
                                        px = .Left
                                        pw = .Width + marginX
                                    Else
                                        px = .Left + .Width + marginX
                                        pw = .Left - px
                                    End If

                                ' Bottom-right corner: both edges grow from the fixed top-left and
                                ' mirror separately when either crosses.
                                Case "PtBxBR", "PtBcBR", "PtLnBR"

                                    If .Height + marginY > 0 Then
                                        py = .Top
                                        ph = .Height + marginY
                                    Else
                                        py = .Top + .Height + marginY
                                        ph = .Top - py
                                    End If
                                    If .Width + marginX > 0 Then
                                        px = .Left
                                        pw = .Width + marginX
                                    Else
                                        px = .Left + .Width + marginX
                                        pw = .Left - px
                                    End If

                            End Select
                        End With
                    End If

                    ' Draws a reversible dashed frame directly on the screen over the item's new
                    ' extent. It is not part of the picture box's own painting, which is why the
                    ' refresh on the next move is needed to remove it.
                    ControlPaint.DrawReversibleFrame(New Rectangle(px + cPoint.X, py + cPoint.Y, pw, ph), Color.Transparent, FrameStyle.Dashed)

                ' These types skip the bar type, alignment, pitch and angle checks and always take
                ' the free resize rules, so corner handles change both axes.
                Case 7, 11, 12

                    With targetctl
                        Select Case (sa)
                            ' Centre handles move one edge and keep the other axis unchanged,
                            ' flipping at the opposite edge as in the branch above.
                            Case "PtStTC", "PtBxTC", "PtBcTC", "PtLnTC"

                                If .Height - marginY > 0 Then
                                    px = .Left
                                    py = .Top + marginY
                                    pw = .Width
                                    ph = .Height - marginY
                                Else
                                    px = .Left
                                    py = .Top + .Height
                                    pw = .Width
                                    ph = marginY - .Height
                                End If

                            Case "PtStBC", "PtBxBC", "PtBcBC", "PtLnBC"

                                If .Height + marginY > 0 Then
                                    px = .Left
                                    py = .Top
                                    pw = .Width
                                    ph = .Height + marginY
                                Else
                                    px = .Left
                                    py = .Top + .Height + marginY
                                    pw = .Width
                                    ph = .Top - py
                                End If

                            Case "PtStCL", "PtBxCL", "PtBcCL", "PtLnCL"

                                If .Width - marginX > 0 Then
                                    px = .Left + marginX
                                    py = .Top
                                    pw = .Width - marginX
                                    ph = .Height
                                Else
                                    px = .Left + .Width
                                    py = .Top
                                    pw = marginX - .Width
                                    ph = .Height
                                End If

                            Case "PtStCR", "PtBxCR", "PtBcCR", "PtLnCR"

                                If .Width + marginX > 0 Then
                                    px = .Left
                                    py = .Top
                                    pw = .Width + marginX
                                    ph = .Height
                                Else
                                    px = .Left + .Width + marginX
                                    py = .Top
                                    pw = .Left - px
                                    ph = .Height
                                End If

                            ' Corner handles combine one vertical rule and one horizontal rule,
                            ' each applied and flipped independently.
                            Case "PtBxTL", "PtBcTL", "PtLnTL"

                                If .Height - marginY > 0 Then
                                    py = .Top + marginY
                                    ph = .Height - marginY
                                Else
                                    py = .Top + .Height
                                    ph = marginY - .Height
                                End If
                                If .Width - marginX > 0 Then
                                    px = .Left + marginX
                                    pw = .Width - marginX
                                Else
                                    px = .Left + .Width
                                    pw = marginX - .Width
                                End If

                            Case "PtBxBL", "PtBcBL", "PtLnBL"

                                If .Height + marginY > 0 Then
                                    py = .Top
                                    ph = .Height + marginY
                                Else
                                    py = .Top + .Height + marginY
                                    ph = .Top - py
                                End If
                                If .Width - marginX > 0 Then
                                    px = .Left + marginX
                                    pw = .Width - marginX
                                Else
                                    px = .Left + .Width
                                    pw = marginX - .Width
                                End If

                            Case "PtBxTR", "PtBcTR", "PtLnTR"

                                If .Height - marginY > 0 Then
                                    py = .Top + marginY
                                    ph = .Height - marginY
                                Else
                                    py = .Top + .Height
                                    ph = marginY - .Height
                                End If
                                If .Width + marginX > 0 Then
                                    px = .Left
                                    pw = .Width + marginX
                                Else
                                    px = .Left + .Width + marginX
                                    pw = .Left - px
                                End If

                            Case "PtBxBR", "PtBcBR", "PtLnBR"

                                If .Height + marginY > 0 Then
                                    py = .Top
                                    ph = .Height + marginY
                                Else
                                    py = .Top + .Height + marginY
                                    ph = .Top - py
                                End If
                                If .Width + marginX > 0 Then
                                    px = .Left
                                    pw = .Width + marginX
                                Else
                                    px = .Left + .Width + marginX
                                    pw = .Left - px
                                End If

                        End Select
                    End With

                    ' Same screen-space frame as the other branch, one per qualifying row, so a
                    ' multiple selection shows several outlines at once.
                    ControlPaint.DrawReversibleFrame(New Rectangle(px + cPoint.X, py + cPoint.Y, pw, ph), Color.Transparent, FrameStyle.Dashed)
            End Select
        Next

    End Sub

#End Region

End Class
