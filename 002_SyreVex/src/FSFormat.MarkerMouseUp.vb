' Finishes a resize drag started on one of the small marker picture boxes drawn around selected
' layout items. On mouse-up it measures how far the pointer moved from the recorded start point
' and applies that same offset to every selected, undeleted and unlocked row of
' S_DATATABLE_FORMAT. The first six characters of the marker's name choose which edge or corner
' moves, while each row's item kind, angle, bar type and align value decide which handles are
' honoured. For each row, the new pixel bounds go onto the row's PictureBox and are written back
' to the row twice: once as pixels, and once scaled into the row's stored position and size.
' CSMarkerPictureBox_Move is then called with that row. The handler depends on form-wide drag
' state (S_MOUSEDOWN, S_MAINPANELSTART) set before it runs, and it ends by refreshing the canvas,
' setting S_EDITCHECK and lifting the cursor clip.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.PowerPacks
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports VBBarCode
Imports System.Windows.Forms
Imports Op = SyreVex.BasConst


Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles mouse-up on a marker. The sender's Name must be a six-character handle code such as
    ''' "PtBxTL" followed by a control name. That one code picks the branch used for every selected
    ''' row, so a single drag resizes all selected items by the same pixel offset. On each axis an
    ''' edge dragged past the opposite edge flips over it, so sizes are never negative.
    ''' </summary>
    Private Sub CSMarkerPictureBox_MouseUp(ByVal sender As System.Object,
                                           ByVal e As System.Windows.Forms.MouseEventArgs)

        ' An empty S_MOUSEDOWN means no marker drag is in progress, so the release changes
        ' nothing.
        If S_MOUSEDOWN = "" Then Exit Sub
        If Not TypeOf sender Is PictureBox Then Exit Sub
        With CType(sender, PictureBox)
            ' Comparing a String to Nothing with = in VB is also true for an empty string, so both
            ' a missing and an empty name exit here. A name shorter than six characters would
            ' still make the Substring calls below throw.
            If .Name Is Nothing Then Exit Sub
            If .Name.ToString = Nothing Then Exit Sub


            ' Ps* receive the new left, top, width and height, in main picture box pixels, for the
            ' row being processed. The control and the row are updated from them only after all
            ' branching is done.
            Dim PsLeft As Integer, PsTop As Integer
            Dim PsWidth As Integer, PsHeight As Integer
            Dim PtLeft As Integer, PtTop As Integer
            Dim PtWidth As Integer, PtHeight As Integer
            Dim stRetone As String = Nothing
            Dim sSCtlName As String = Nothing
            Dim sCtlSelect As String = ""
            Dim iGrType As Integer = 0

            ' e.Location would be relative to the small marker box itself. Converting
            ' Cursor.Position through S_MAINPICTUREBOX instead gives canvas coordinates, the same
            ' space as the item controls' Left, Top, Right and Bottom, which every comparison
            ' below uses.
            S_MAINPANELEND = New Point(S_MAINPICTUREBOX.PointToClient(Cursor.Position).X, S_MAINPICTUREBOX.PointToClient(Cursor.Position).Y)

            ' Positive MousePointMX and MousePointMY mean the pointer ended right of or below the
            ' drag's start. For example, start (120, 80) and end (100, 95) give MX = -20 and MY =
            ' 15.
            Dim MousePointMX As Integer = S_MAINPANELEND.X - S_MAINPANELSTART.X
            Dim MousePointMY As Integer = S_MAINPANELEND.Y - S_MAINPANELSTART.Y

            ' ImgRate and ImgRateY turn canvas pixels into the row's stored position and size:
            ' stored = pixels * PD_PIXELSMM / S_RATE. With ImgRate 0.25, a 200-pixel width is
            ' stored as 50.
            Dim ImgRate As Single
            ImgRate = Op.PD_PIXELSMM_X / S_RATE
            Dim ImgRateY As Single
            ImgRateY = Op.PD_PIXELSMM_Y / S_RATE
            Dim RateIX As Single
            ' RateIX and RateIY only scale the stored GRAPHICLINE value when a line item is
            ' collapsed to a thin strip below. They equal 1 / ImgRate only when S_RATE is 1.
            RateIX = 1 / (Op.PD_PIXELSMM_X * S_RATE)
            Dim RateIY As Single
            RateIY = 1 / (Op.PD_PIXELSMM_Y * S_RATE)

            Dim CtlPic As PictureBox = Nothing

            ' The sender's name splits into the handle code (stRetone) and the remainder
            ' (sSCtlName). sSCtlName is overwritten with each row's CtlName inside the loop, so
            ' during a row it names that row's control, not necessarily the dragged marker's
            ' owner.
            sSCtlName = CType(sender, PictureBox).Name.Substring(6)
            stRetone = CType(sender, PictureBox).Name.Substring(0, 6)

            ' Only rows that are selected, not deleted and not locked are resized. A locked item
            ' inside a multi-selection keeps its bounds while the others move.
            Dim DrF() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
            If DrF.Length = 0 Then Exit Sub

            ' Called once, before the loop changes any control or row, and only when at least one
            ' row qualifies.
            SrecUndoRedo()

            ' Each row is measured against its own control's current bounds. Items of different
            ' sizes therefore all move the chosen edge by the same MX/MY amount.
            For Each Dr As DataRow In DrF
                sSCtlName = Dr("CtlName").ToString
                sCtlSelect = sCtlSelect & "," & sSCtlName

                ' The row carries its on-canvas PictureBox in the column named by
                ' Op.PD_IMAGEDATAwCtlObj. That control supplies the current bounds and is the one
                ' moved at the end.
                CtlPic = CType(Dr(Op.PD_IMAGEDATAwCtlObj), PictureBox)

                ' Item kind decides the handling: kinds 0 to 5 and 21 to 29 take the first case,
                ' and 7, 11 and 12 take the second, which alone may also rewrite GRAPHICSLOPE.
                ' Kinds outside both lists get no new Ps* values from this Select.
                Select Case CType(Dr(Op.PD_IMAGEDATA_TYPE), Integer)
                    Case 0, 1, 2, 3, 4, 5, 21 To 29
                        ' The orientation-restricted path applies only when ImgBarType is 0 and
                        ' the align value is below 4. Rows with a non-zero bar type, or with align
                        ' 4 or more, take the Else path, where corner handles change both axes.
                        If CType(Dr("ImgBarType"), Byte) = 0 AndAlso CType(Dr(Op.PD_IMAGEDATA_ALIGN), Byte) < 4 Then
                            'バーコードの回転未対応
                            If CType(Dr(Op.PD_IMAGEDATA_PICH), Single) <> 0 Then Continue For


                            ' At 90 or 270 degrees only top and bottom handles act, and corner
                            ' handles change height only. At any other angle only left and right
                            ' handles act, and corners change width only.
                            iGrType = CType(Dr(Op.PD_IMAGEDATA_KAKUDO), Integer)
                            Select Case iGrType
                                Case = 90, 270
                                    With CtlPic
                                        Select Case stRetone
                                            Case "PtStTC", "PtBxTL", "PtBxTC", "PtBxTR", "PtBcTL", "PtBcTC", "PtBcTR"
                                                ' Top-edge rule: the top moves by MY and the old
                                                ' bottom stays fixed unless the pointer crosses it.
                                                ' With Top 100 and Height 50, MY 20 gives Top 120
                                                ' and Height 30. MY 70 gives Top 150 (the old
                                                ' bottom) and Height 20. MY 50 gives Height 0.
                                                If .Height > MousePointMY Then
                                                    PsLeft = .Left
                                                    PsTop = .Top + MousePointMY
                                                    PsWidth = .Width
                                                    PsHeight = .Height - MousePointMY
                                                Else
                                                    PsLeft = .Left
                                                    PsTop = .Top + .Height
                                                    PsWidth = .Width
                                                    PsHeight = MousePointMY - .Height
                                                End If

                                            Case "PtStBC", "PtBxBL", "PtBxBC", "PtBxBR", "PtBcBL", "PtBcBC", "PtBcBR"
                                                ' Bottom-edge rule: the top stays fixed and the
                                                ' height changes by MY while the new bottom remains
                                                ' below the top. With Top 100 and Height 50, MY -20
                                                ' gives Height 30. MY -70 gives Top 80 and Height
                                                ' 100 - 80 = 20, because the drag crossed the fixed
                                                ' top.
                                                If .Height > MousePointMY * -1 Then
                                                    PsLeft = .Left
                                                    PsTop = .Top
                                                    PsWidth = .Width
                                                    PsHeight = .Height + MousePointMY
                                                Else
                                                    PsLeft = .Left
                                                    PsTop = .Top + .Height + MousePointMY
                                                    PsWidth = .Width
                                                    PsHeight = .Top - PsTop
                                                End If
                                            Case "PtLnCL", "PtLnCR"
                                                ' For these markers the direction comes from this
                                                ' row's two PtLn markers, not from which one was
                                                ' dragged. If PtLnCL sits lower than PtLnCR (lnHei >
                                                ' 0), the drag is applied as a top-edge move;
                                                ' otherwise it is applied as a bottom-edge move.
                                                ' Both markers must exist in
                                                ' S_MAINPICTUREBOX.Controls, or the lookup yields
                                                ' Nothing and .Top throws.
                                                Dim lnHei As Integer = S_MAINPICTUREBOX.Controls("PtLnCL" & sSCtlName).Top _
                                                    - S_MAINPICTUREBOX.Controls("PtLnCR" & sSCtlName).Top
                                                If lnHei > 0 Then
                                                    If .Height > MousePointMY Then
                                                        PsLeft = .Left
                                                        PsTop = .Top + MousePointMY
                                                        PsWidth = .Width
                                                        PsHeight = .Height - MousePointMY
                                                    Else
                                                        PsLeft = .Left
                                                        PsTop = .Top + .Height
                                                        PsWidth = .Width
                                                        PsHeight = MousePointMY - .Height
                                                    End If
                                                Else
                                                    If .Height > MousePointMY * -1 Then
                                                        PsLeft = .Left
                                                        PsTop = .Top
                                                        PsWidth = .Width
                                                        PsHeight = .Height + MousePointMY
                                                    Else
                                                        PsLeft = .Left
                                                        PsTop = .Top + .Height + MousePointMY
                                                        PsWidth = .Width
                                                        PsHeight = .Top - PsTop
                                                    End If
                                                End If

                                            ' A handle that does not fit the row's orientation
                                            ' skips the row entirely. Its control, pixel columns
                                            ' and stored values stay untouched, and
                                            ' CSMarkerPictureBox_Move is not called for it.
                                            Case Else
                                                Continue For
                                        End Select
                                    End With

                                Case Else
                                    With CtlPic
                                        Select Case stRetone
                                            Case "PtStCL", "PtBxCL", "PtBxTL", "PtBxBL", "PtLnCL", "PtBcCL", "PtBcTL", "PtBcBL"
                                                ' Left-edge rule, the X mirror of the top edge. With
                                                ' Left 200 and Width 40, MX 10 gives Left 210 and
                                                ' Width 30. MX 60 gives Left 240 (the old right
                                                ' edge) and Width 20.
                                                If .Width > MousePointMX Then
                                                    PsLeft = .Left + MousePointMX
                                                    PsTop = .Top
                                                    PsWidth = .Width - MousePointMX
                                                    PsHeight = .Height
                                                Else
                                                    PsLeft = .Left + .Width
                                                    PsTop = .Top
                                                    PsWidth = MousePointMX - .Width
                                                    PsHeight = .Height
                                                End If

                                            Case "PtStCR", "PtBxCR", "PtBxTR", "PtBxBR", "PtLnCR", "PtBcCR", "PtBcTR", "PtBcBR"
                                                ' Right-edge rule. With Left 200 and Width 40, MX
                                                ' -10 gives Width 30. MX -60 gives Left 180 and
                                                ' Width 200 - 180 = 20, the drag having crossed the
                                                ' fixed left edge.
                                                If .Width > MousePointMX * -1 Then
                                                    PsLeft = .Left
                                                    PsTop = .Top
                                                    PsWidth = .Width + MousePointMX
                                                    PsHeight = .Height
                                                Else
                                                    PsLeft = .Left + .Width + MousePointMX
                                                    PsTop = .Top
                                                    PsWidth = .Left - PsLeft
                                                    PsHeight = .Height
                                                End If

                                            Case Else
                                                Continue For
                                        End Select
                                    End With
                            End Select

                        Else
                            ' Rows with ImgBarType 0 only reach this Else because their align
                            ' value is above 3; for them align is reset to 6. Bar-coded rows keep
                            ' their align value.
                            If CType(Dr("ImgBarType"), Byte) = 0 AndAlso CType(Dr(Op.PD_IMAGEDATA_ALIGN), Byte) > 3 Then Dr(Op.PD_IMAGEDATA_ALIGN) = 6
                            With CtlPic
                                Select Case stRetone
                                    Case "PtLnCL", "PtLnCR"

                                        ' PtLn handles on these kinds do not use the control's
                                        ' current bounds. Left and top come from the drag start
                                        ' point, and width and height are given the end point's X
                                        ' and Y as they stand.
                                        PsLeft = S_MAINPANELSTART.X
                                        PsWidth = S_MAINPANELEND.X
                                        PsTop = S_MAINPANELSTART.Y
                                        PsHeight = S_MAINPANELEND.Y

                                    ' Edge-centre handles reuse the single-axis rules above, with
                                    ' the other axis keeping the control's current position and
                                    ' size.
                                    Case "PtStTC", "PtBxTC", "PtBcTC"
                                        If .Height > MousePointMY Then
                                            PsLeft = .Left
                                            PsTop = .Top + MousePointMY
                                            PsWidth = .Width
                                            PsHeight = .Height - MousePointMY
                                        Else
                                            PsLeft = .Left
                                            PsTop = .Top + .Height
                                            PsWidth = .Width
                                            PsHeight = MousePointMY - .Height
                                        End If

                                    Case "PtStBC", "PtBxBC", "PtBcBC"
                                        If .Height > MousePointMY * -1 Then
                                            PsLeft = .Left
                                            PsTop = .Top
                                            PsWidth = .Width
                                            PsHeight = .Height + MousePointMY
                                        Else
                                            PsLeft = .Left
                                            PsTop = .Top + .Height + MousePointMY
                                            PsWidth = .Width
                                            PsHeight = .Top - PsTop
                                        End If

                                    Case "PtStCL", "PtBxCL", "PtBcCL"
                                        If .Width > MousePointMX Then
                                            PsLeft = .Left + MousePointMX
                                            PsTop = .Top
                                            PsWidth = .Width - MousePointMX
                                            PsHeight = .Height
                                        Else
                                            PsLeft = .Left + .Width
                                            PsTop = .Top
                                            PsWidth = MousePointMX - .Width
                                            PsHeight = .Height
                                        End If

                                    Case "PtStCR", "PtBxCR", "PtBcCR"
                                        If .Width > MousePointMX * -1 Then
                                            PsLeft = .Left
                                            PsTop = .Top
                                            PsWidth = .Width + MousePointMX
                                            PsHeight = .Height
                                        Else
                                            PsLeft = .Left + .Width + MousePointMX
                                            PsTop = .Top
                                            PsWidth = .Left - PsLeft
                                            PsHeight = .Height
                                        End If

                                    ' Corner handles apply one single-axis rule per axis, so each
                                    ' axis can flip on its own. On a 40 by 50 box, a top-left drag
                                    ' of MX 60 and MY 10 flips horizontally (width 20) but only
                                    ' shrinks vertically (height 40).
                                    Case "PtBxTL", "PtBcTL"
                                        If .Height > MousePointMY Then
                                            PsTop = .Top + MousePointMY
                                            PsHeight = .Height - MousePointMY
                                        Else
                                            PsTop = .Top + .Height
                                            PsHeight = MousePointMY - .Height
                                        End If
                                        If .Width > MousePointMX Then
                                            PsLeft = .Left + MousePointMX
                                            PsWidth = .Width - MousePointMX
                                        Else
                                            PsLeft = .Left + .Width
                                            PsWidth = MousePointMX - .Width
                                        End If

                                    Case "PtBxBL", "PtBcBL"
                                        If .Height > MousePointMY * -1 Then
                                            PsTop = .Top
                                            PsHeight = .Height + MousePointMY
                                        Else
                                            PsTop = .Top + .Height + MousePointMY
                                            PsHeight = .Top - PsTop
                                        End If
                                        If .Width > MousePointMX Then
                                            PsLeft = .Left + MousePointMX
                                            PsWidth = .Width - MousePointMX
                                        Else
                                            PsLeft = .Left + .Width
                                            PsWidth = MousePointMX - .Width
                                        End If

                                    Case "PtBxTR", "PtBcTR"
                                        If .Height > MousePointMY Then
                                            PsTop = .Top + MousePointMY
                                            PsHeight = .Height - MousePointMY
                                        Else
                                            PsTop = .Top + .Height
                                            PsHeight = MousePointMY - .Height
                                        End If
                                        If .Width > MousePointMX * -1 Then
                                            PsLeft = .Left
                                            PsWidth = .Width + MousePointMX
                                        Else
                                            PsLeft = .Left + .Width + MousePointMX
                                            PsWidth = .Left - PsLeft
                                        End If

                                    Case "PtBxBR", "PtBcBR"
                                        If .Height > MousePointMY * -1 Then
                                            PsTop = .Top
                                            PsHeight = .Height + MousePointMY
                                        Else
                                            PsTop = .Top + .Height + MousePointMY
                                            PsHeight = .Top - PsTop
                                        End If
                                        If .Width > MousePointMX * -1 Then
                                            PsLeft = .Left
                                            PsWidth = .Width + MousePointMX
                                        Else
                                            PsLeft = .Left + .Width + MousePointMX
                                            PsWidth = .Left - PsLeft
                                        End If
                                End Select
                            End With
                        End If


                    ' Kinds 7, 11 and 12 also accept PtLn handles with the same edge rules as box
                    ' and string markers. After resizing, rows with GRAPHICTYPE 0 may get a new
                    ' GRAPHICSLOPE. Values 0 and 1 are swapped when the drag reverses the box on
                    ' one axis, and 2 and 3 are set only together with collapsing the height or
                    ' the width to the line thickness.
                    Case 7, 11, 12
                        If VP.CtlID.Image = CType(Dr(Op.PD_IMAGEDATA_TYPE), Integer) OrElse VP.CtlID.Freename = CType(Dr(Op.PD_IMAGEDATA_TYPE), Integer) Then
                            Dr(Op.PD_IMAGEDATA_ALIGN) = 6
                        End If
                        With CtlPic
                            Select Case stRetone
                                Case "PtStTC", "PtBxTC", "PtBcTC", "PtLnTC"
                                    If .Height > MousePointMY Then
                                        PsLeft = .Left
                                        PsTop = .Top + MousePointMY
                                        PsWidth = .Width
                                        PsHeight = .Height - MousePointMY
                                    Else
                                        PsLeft = .Left
                                        PsTop = .Top + .Height
                                        PsWidth = .Width
                                        PsHeight = MousePointMY - .Height
                                    End If

                                    ' The slope is reconsidered only if the pointer moved
                                    ' vertically. .Bottom is still the pre-drag bottom here,
                                    ' because CtlPic is moved only after the Select, so .Bottom <
                                    ' end Y means the top handle was dragged past the old bottom.
                                    If S_MAINPANELEND.Y <> S_MAINPANELSTART.Y Then
                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICTYPE), Byte) = 0 Then
                                            Select Case CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                                                ' Slope 3 is left alone on a top-edge drag. Slope 2
                                                ' becomes 0 if the top crossed the old bottom and 1
                                                ' otherwise. Slope 0 or 1 is swapped only when that
                                                ' crossing happened.
                                                Case 3
                                                Case 2
                                                    If .Bottom < S_MAINPANELEND.Y Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Case Else
                                                    If .Bottom < S_MAINPANELEND.Y Then
                                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte) = 0 Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                    End If
                                            End Select
                                        End If
                                    End If

                                Case "PtStBC", "PtBxBC", "PtBcBC", "PtLnBC"
                                    If .Height > MousePointMY * -1 Then
                                        PsLeft = .Left
                                        PsTop = .Top
                                        PsWidth = .Width
                                        PsHeight = .Height + MousePointMY
                                    Else
                                        PsLeft = .Left
                                        PsTop = .Top + .Height + MousePointMY
                                        PsWidth = .Width
                                        PsHeight = .Top - PsTop
                                    End If

                                    ' Bottom-edge version, measured against the pre-drag top.
                                    ' Slope 2 becomes 0 when the end point is below the old top
                                    ' and 1 otherwise. Slope 0 or 1 is swapped only when the end
                                    ' point rose above the old top.
                                    If S_MAINPANELEND.Y <> S_MAINPANELSTART.Y Then
                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICTYPE), Byte) = 0 Then
                                            Select Case CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                                                Case 3
                                                Case 2
                                                    If .Top < S_MAINPANELEND.Y Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Case Else
                                                    If .Top > S_MAINPANELEND.Y Then
                                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte) = 0 Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                    End If
                                            End Select
                                        End If
                                    End If

                                Case "PtStCL", "PtBxCL", "PtBcCL", "PtLnCL"
                                    If .Width > MousePointMX Then
                                        PsLeft = .Left + MousePointMX
                                        PsTop = .Top
                                        PsWidth = .Width - MousePointMX
                                        PsHeight = .Height
                                    Else
                                        PsLeft = .Left + .Width
                                        PsTop = .Top
                                        PsWidth = MousePointMX - .Width
                                        PsHeight = .Height
                                    End If

                                    ' On the X axis the roles of 2 and 3 are exchanged: 2 is left
                                    ' alone. Slope 3 becomes 0 if the end point lies right of the
                                    ' old right edge and 1 otherwise. Slope 0 or 1 is swapped only
                                    ' when the left handle crossed the old right edge.
                                    If S_MAINPANELEND.X <> S_MAINPANELSTART.X Then
                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICTYPE), Byte) = 0 Then
                                            Select Case CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                                                Case 2
                                                Case 3
                                                    If .Right < S_MAINPANELEND.X Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Case Else
                                                    If .Right < S_MAINPANELEND.X Then
                                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte) = 0 Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                    End If
                                            End Select
                                        End If
                                    End If

                                Case "PtStCR", "PtBxCR", "PtBcCR", "PtLnCR"
                                    If .Width > MousePointMX * -1 Then
                                        PsLeft = .Left
                                        PsTop = .Top
                                        PsWidth = .Width + MousePointMX
                                        PsHeight = .Height
                                    Else
                                        PsLeft = .Left + .Width + MousePointMX
                                        PsTop = .Top
                                        PsWidth = .Left - PsLeft
                                        PsHeight = .Height
                                    End If

                                    ' Right-edge version, measured against the pre-drag left edge.
                                    ' Slope 3 becomes 0 when the end point is right of the old
                                    ' left and 1 otherwise. Slope 0 or 1 is swapped only when the
                                    ' end point moved left of the old left edge.
                                    If S_MAINPANELEND.X <> S_MAINPANELSTART.X Then
                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICTYPE), Byte) = 0 Then
                                            Select Case CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                                                Case 2
                                                Case 3
                                                    If .Left < S_MAINPANELEND.X Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Case Else
                                                    If .Left > S_MAINPANELEND.X Then
                                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte) = 0 Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                    End If
                                            End Select
                                        End If
                                    End If

                                Case "PtBxTL", "PtBcTL", "PtLnTL"
                                    If .Height > MousePointMY Then
                                        PsTop = .Top + MousePointMY
                                        PsHeight = .Height - MousePointMY
                                    Else
                                        PsTop = .Top + .Height
                                        PsHeight = MousePointMY - .Height
                                    End If
                                    If .Width > MousePointMX Then
                                        PsLeft = .Left + MousePointMX
                                        PsWidth = .Width - MousePointMX
                                    Else
                                        PsLeft = .Left + .Width
                                        PsWidth = MousePointMX - .Width
                                    End If

                                    ' Corner drags recheck the slope if the pointer moved on
                                    ' either axis. For the top-left handle the test asks whether
                                    ' the end point lies up-left of the old bottom-right corner or
                                    ' down-right of it. In those cases neither axis or both axes
                                    ' flipped, so 0 and 1 stay as they are.
                                    If S_MAINPANELEND.X <> S_MAINPANELSTART.X OrElse S_MAINPANELEND.Y <> S_MAINPANELSTART.Y Then
                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICTYPE), Byte) = 0 Then
                                            Select Case CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                                                Case 0, 1
                                                    If .Right > S_MAINPANELEND.X AndAlso .Bottom > S_MAINPANELEND.Y _
                                                        OrElse (.Right < S_MAINPANELEND.X AndAlso .Bottom < S_MAINPANELEND.Y) Then
                                                    Else
                                                        ' Reached when exactly one axis flipped. An end X
                                                        ' exactly on the old horizontal centre sets slope 3
                                                        ' and narrows the box to the line thickness. An end
                                                        ' Y on the old vertical centre sets slope 2 and
                                                        ' flattens it. Otherwise 0 and 1 are swapped.
                                                        If .Left + .Width * 0.5 = S_MAINPANELEND.X Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                            ' Strip size: if GRAPHICLINE * RateIX is 3.2,
                                                            ' CType(7.2, Integer) rounds to 7, plus 2 gives 9
                                                            ' pixels. .Left + .Width * 0.5 is a Double, so with
                                                            ' an odd width the centre ends in .5 and can never
                                                            ' equal the integer end X.
                                                            PsWidth = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIX + 4, Integer) + 2
                                                        ElseIf .Top + .Height * 0.5 = S_MAINPANELEND.Y Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                            PsHeight = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIY + 4, Integer) + 2
                                                        Else
                                                            If CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte) = 0 Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                        End If
                                                    End If
                                                ' From slope 2 or 3, a corner drag always leaves the
                                                ' collapsed value. It becomes 0 when the diagonal
                                                ' side is unchanged, 3 or 2 again if the end point
                                                ' sits on a centre line, and 1 otherwise.
                                                Case 2, 3
                                                    If .Right > S_MAINPANELEND.X AndAlso .Bottom > S_MAINPANELEND.Y _
                                                        OrElse (.Right < S_MAINPANELEND.X AndAlso .Bottom < S_MAINPANELEND.Y) Then
                                                        Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                    Else
                                                        If .Left + .Width * 0.5 = S_MAINPANELEND.X Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                            PsWidth = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIX + 4, Integer) + 2
                                                        ElseIf .Top + .Height * 0.5 = S_MAINPANELEND.Y Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                            PsHeight = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIY + 4, Integer) + 2
                                                        Else
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                        End If
                                                    End If
                                            End Select
                                        End If
                                    End If

                                ' Bottom-left corner; the fixed corner is the old top-right. For
                                ' slopes 0 and 1 the unchanged test pairs .Right > X with .Top <
                                ' Y, or the reverse. For 2 and 3 it pairs .Right > X with .Top >
                                ' Y, or the reverse.
                                Case "PtBxBL", "PtBcBL", "PtLnBL"
                                    If .Height > MousePointMY * -1 Then
                                        PsTop = .Top
                                        PsHeight = .Height + MousePointMY
                                    Else
                                        PsTop = .Top + .Height + MousePointMY
                                        PsHeight = .Top - PsTop
                                    End If
                                    If .Width > MousePointMX Then
                                        PsLeft = .Left + MousePointMX
                                        PsWidth = .Width - MousePointMX
                                    Else
                                        PsLeft = .Left + .Width
                                        PsWidth = MousePointMX - .Width
                                    End If

                                    If S_MAINPANELEND.X <> S_MAINPANELSTART.X OrElse S_MAINPANELEND.Y <> S_MAINPANELSTART.Y Then
                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICTYPE), Byte) = 0 Then
                                            Select Case CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                                                Case 0, 1
                                                    If .Right > S_MAINPANELEND.X AndAlso .Top < S_MAINPANELEND.Y _
                                                        OrElse (.Right < S_MAINPANELEND.X AndAlso .Top > S_MAINPANELEND.Y) Then
                                                    Else
                                                        If .Left + .Width * 0.5 = S_MAINPANELEND.X Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                            PsWidth = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIX + 4, Integer) + 2
                                                        ElseIf .Top + .Height * 0.5 = S_MAINPANELEND.Y Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                            PsHeight = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIY + 4, Integer) + 2
                                                        Else
                                                            If CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte) = 0 Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                        End If
                                                    End If
                                                Case 2, 3
                                                    If .Right > S_MAINPANELEND.X AndAlso .Top > S_MAINPANELEND.Y _
                                                        OrElse (.Right < S_MAINPANELEND.X AndAlso .Top < S_MAINPANELEND.Y) Then
                                                        Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                    Else
                                                        If .Left + .Width * 0.5 = S_MAINPANELEND.X Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                            PsWidth = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIX + 4, Integer) + 2
                                                        ElseIf .Top + .Height * 0.5 = S_MAINPANELEND.Y Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                            PsHeight = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIY + 4, Integer) + 2
                                                        Else
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                        End If
                                                    End If
                                            End Select
                                        End If
                                    End If

                                ' Top-right corner; the fixed corner is the old bottom-left. For
                                ' slopes 0 and 1 the unchanged test is .Left < X with .Bottom > Y,
                                ' or the reverse. For 2 and 3 it is .Left > X with .Bottom > Y, or
                                ' the reverse.
                                Case "PtBxTR", "PtBcTR", "PtLnTR"
                                    If .Height > MousePointMY Then
                                        PsTop = .Top + MousePointMY
                                        PsHeight = .Height - MousePointMY
                                    Else
                                        PsTop = .Top + .Height
                                        PsHeight = MousePointMY - .Height
                                    End If
                                    If .Width > MousePointMX * -1 Then
                                        PsLeft = .Left
                                        PsWidth = .Width + MousePointMX
                                    Else
                                        PsLeft = .Left + .Width + MousePointMX
                                        PsWidth = .Left - PsLeft
                                    End If

                                    If S_MAINPANELEND.X <> S_MAINPANELSTART.X OrElse S_MAINPANELEND.Y <> S_MAINPANELSTART.Y Then
                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICTYPE), Byte) = 0 Then
                                            Select Case CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                                                Case 0, 1
                                                    If .Left < S_MAINPANELEND.X AndAlso .Bottom > S_MAINPANELEND.Y _
                                                        OrElse (.Left > S_MAINPANELEND.X AndAlso .Bottom < S_MAINPANELEND.Y) Then
                                                    Else
                                                        If .Left + .Width * 0.5 = S_MAINPANELEND.X Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                            PsWidth = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIX + 4, Integer) + 2
                                                        ElseIf .Top + .Height * 0.5 = S_MAINPANELEND.Y Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                            PsHeight = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIY + 4, Integer) + 2
                                                        Else
                                                            If CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte) = 0 Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                        End If
                                                    End If
                                                Case 2, 3
                                                    If .Left > S_MAINPANELEND.X AndAlso .Bottom > S_MAINPANELEND.Y _
                                                        OrElse (.Left < S_MAINPANELEND.X AndAlso .Bottom < S_MAINPANELEND.Y) Then
                                                        Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                    Else
                                                        If .Left + .Width * 0.5 = S_MAINPANELEND.X Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                            PsWidth = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIX + 4, Integer) + 2
                                                        ElseIf .Top + .Height * 0.5 = S_MAINPANELEND.Y Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                            PsHeight = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIY + 4, Integer) + 2
                                                        Else
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                        End If
                                                    End If
                                            End Select
                                        End If
                                    End If

                                ' Bottom-right corner; the fixed corner is the old top-left. Both
                                ' slope groups use the same test: the end point is up-left of it,
                                ' or down-right of it.
                                Case "PtBxBR", "PtBcBR", "PtLnBR"
                                    If .Height > MousePointMY * -1 Then
                                        PsTop = .Top
                                        PsHeight = .Height + MousePointMY
                                    Else
                                        PsTop = .Top + .Height + MousePointMY
                                        PsHeight = .Top - PsTop
                                    End If
                                    If .Width > MousePointMX * -1 Then
                                        PsLeft = .Left
                                        PsWidth = .Width + MousePointMX
                                    Else
                                        PsLeft = .Left + .Width + MousePointMX
                                        PsWidth = .Left - PsLeft
                                    End If

                                    If S_MAINPANELEND.X <> S_MAINPANELSTART.X OrElse S_MAINPANELEND.Y <> S_MAINPANELSTART.Y Then
                                        If CType(Dr(Op.PD_IMAGEDATA_GRAPHICTYPE), Byte) = 0 Then
                                            Select Case CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                                                Case 0, 1
                                                    If .Left > S_MAINPANELEND.X AndAlso .Top > S_MAINPANELEND.Y _
                                                        OrElse (.Left < S_MAINPANELEND.X AndAlso .Top < S_MAINPANELEND.Y) Then
                                                    Else
                                                        If .Left + .Width * 0.5 = S_MAINPANELEND.X Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                            PsWidth = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIX + 4, Integer) + 2
                                                        ElseIf .Top + .Height * 0.5 = S_MAINPANELEND.Y Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                            PsHeight = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIY + 4, Integer) + 2
                                                        Else
                                                            If CType(Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE), Byte) = 0 Then Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1 Else Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                        End If
                                                    End If
                                                Case 2, 3
                                                    If .Left > S_MAINPANELEND.X AndAlso .Top > S_MAINPANELEND.Y _
                                                        OrElse (.Left < S_MAINPANELEND.X AndAlso .Top < S_MAINPANELEND.Y) Then
                                                        Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                    Else
                                                        If .Left + .Width * 0.5 = S_MAINPANELEND.X Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                            PsWidth = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIX + 4, Integer) + 2
                                                        ElseIf .Top + .Height * 0.5 = S_MAINPANELEND.Y Then
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                            PsHeight = CType(CType(Dr(Op.PD_IMAGEDATA_GRAPHICLINE), Single) * RateIY + 4, Integer) + 2
                                                        Else
                                                            Dr(Op.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                        End If
                                                    End If

                                            End Select
                                        End If
                                    End If
                            End Select
                        End With

                End Select

                ' The control moves only now, so every comparison above used the pre-drag bounds.
                ' The pixel columns are then read back from the control rather than from Ps*, so
                ' the row matches the control as it actually ended up.
                CtlPic.Left = PsLeft
                CtlPic.Top = PsTop
                CtlPic.Width = PsWidth
                CtlPic.Height = PsHeight
                Dr(Op.PD_IMAGEDATAwCtlLeft) = CtlPic.Left
                Dr(Op.PD_IMAGEDATAwCtlTop) = CtlPic.Top
                Dr(Op.PD_IMAGEDATAwCtlWidth) = CtlPic.Width
                Dr(Op.PD_IMAGEDATAwCtlHeight) = CtlPic.Height

                ' Image and Freename kinds store pixels times rate directly; every other kind also
                ' subtracts the paper margins. With ImgRate 0.25, Left 400 and S_PAPERMARGIN_LEFT
                ' 10, the stored left is 100 for Image and 90 otherwise. Width and height never
                ' subtract margins.
                If VP.CtlID.Image = CType(Dr(Op.PD_IMAGEDATA_TYPE), Integer) OrElse VP.CtlID.Freename = CType(Dr(Op.PD_IMAGEDATA_TYPE), Integer) Then
                    Dr(Op.PD_IMAGEDATA_LEFT) = CtlPic.Left * ImgRate
                    Dr(Op.PD_IMAGEDATA_TOP) = CtlPic.Top * ImgRateY
                Else
                    Dr(Op.PD_IMAGEDATA_LEFT) = CtlPic.Left * ImgRate - S_PAPERMARGIN_LEFT
                    Dr(Op.PD_IMAGEDATA_TOP) = CtlPic.Top * ImgRateY - S_PAPERMARGIN_TOP
                End If
                Dr(Op.PD_IMAGEDATA_WIDTH) = CtlPic.Width * ImgRate
                Dr(Op.PD_IMAGEDATA_HEIGHT) = CtlPic.Height * ImgRateY

                ' A zero AUTOSET becomes 1 after any resize; non-zero values are kept.
                If CType(Dr(Op.PD_IMAGEDATA_AUTOSET), Byte) = 0 Then
                    Dr(Op.PD_IMAGEDATA_AUTOSET) = 1
                End If

                ' AUTOWIDTH copies the stored height when the row's angle is 90 or 270, and the
                ' stored width for any other angle. A rotated item's width field therefore tracks
                ' its on-canvas height.
                Select Case CType(Dr(Op.PD_IMAGEDATA_KAKUDO), Integer)
                    Case 90, 270
                        Dr(Op.PD_IMAGEDATA_AUTOWIDTH) = Dr(Op.PD_IMAGEDATA_HEIGHT)
                    Case Else
                        Dr(Op.PD_IMAGEDATA_AUTOWIDTH) = Dr(Op.PD_IMAGEDATA_WIDTH)
                End Select
                ' Rows with a non-zero ImgBarType keep ImgBarWidth and ImgBarHeight equal to the
                ' new stored size. Rows with bar type 0 leave those columns unchanged.
                If CType(Dr("ImgBarType"), Byte) <> 0 Then
                    Dr("ImgBarWidth") = Dr(Op.PD_IMAGEDATA_WIDTH)
                    Dr("ImgBarHeight") = Dr(Op.PD_IMAGEDATA_HEIGHT)
                End If

                ' CSMarkerPictureBox_Move is called only after every column of this row is
                ' updated, so it receives the final bounds and stored values.
                Call CSMarkerPictureBox_Move(Dr)
            Next Dr

            'リボン両端にも表示
            Call SpictureString()

            ' This and the following steps run even if every row was skipped with Continue For. A
            ' drag that moved nothing still refreshes the canvas and sets S_EDITCHECK.
            S_MAINPICTUREBOX.Refresh()
            S_EDITCHECK = True
            ' Assigning an empty Rectangle to Cursor.Clip removes any cursor confinement, so the
            ' pointer can move freely again after the drag.
            Cursor.Clip = New System.Drawing.Rectangle()

        End With
    End Sub

End Class
