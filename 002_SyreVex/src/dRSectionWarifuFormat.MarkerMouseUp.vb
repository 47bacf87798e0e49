Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finishes a resize drag from one of the selection handles. It reads where the cursor was
    ''' released on the main canvas and turns that into a drag distance. For every selected,
    ''' unlocked, undeleted row it works out new bounds, and for types 7, 11 and 12 it may change
    ''' the stored slope. It then applies the bounds to the row's control, rewrites the stored pixel
    ''' and unit values, and moves that row's markers. The canvas is redrawn once at the end.
    ''' </summary>
    Private Sub CSMarkerPictureBox_MouseUp(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs)
        ' X, Y, W and H are refilled from each row's control at the top of every loop pass, so a
        ' row that no handle rule matches is written back with its bounds unchanged.
        Dim X As Integer = 0 'selectionbox Left
        Dim Y As Integer = 0 'selectionbox Top
        Dim W As Integer = 0 'selectionbox Width
        Dim H As Integer = 0 'selectionbox Height
        Dim pbLeft As Integer = 0 ' PictureBox.Left
        Dim pbTop As Integer = 0  ' PictureBox.Top
        Dim pbWidth As Integer = 0    ' PictureBox.Width  
        Dim pbHeight As Integer = 0   ' PictureBox.Height
        Dim setPictureBoxLeft As Integer = 0
        Dim setPictureBoxTop As Integer = 0
        Dim pb As PictureBox
        ' Holds the grabbed handle's ID only until the loop starts. Inside the loop it is
        ' overwritten with each row's CtlName.
        Dim strCtlID As String = vbNullString
        Dim strCtlName As String = vbNullString
        ' Collects the names of the rows the loop visits. Each name is written with a leading
        ' comma, so two rows A and B give ",A,B".
        Dim strCtls As String = ""
        ' Rotation angle in degrees, read from the row. Only the exact values 90 and 270 take the
        ' height path.
        Dim DrawKakudo As Integer = 0
        'ステップ移動量
        Dim svX As Integer
        Dim svY As Integer
        ' scaleX and scaleY turn a pixel length into the stored unit. scaleRateX and scaleRateY
        ' are used the other way, to turn a stored line value into a pixel thickness when a shape
        ' collapses to a straight line.
        Dim scaleX As Single
        Dim scaleY As Single
        Dim scaleRateX As Single
        Dim scaleRateY As Single
        ' Filled from the DataTable filter below. The rows in it are DataRow references, so writes
        ' to them change the table itself.
        Dim dr() As DataRow

        ' An empty S_MOUSEDOWN ends here before anything changes, and no undo entry is recorded.
        If S_MOUSEDOWN = "" Then Return
        ' Anything other than a PictureBox sender ends the handler quietly, before the cursor is
        ' read and before an undo entry is recorded.
        If TypeOf sender Is PictureBox = False Then Return
        Dim cs As PictureBox = CType(sender, PictureBox)
        If cs.Name Is Nothing Then Return
        ' In Visual Basic, a string compared with = against vbNullString also matches an empty
        ' string, so an empty handle name ends the handler here too.
        If cs.Name.ToString = vbNullString Then Return

        '幅選択ボックス
        '座標の取得
        With S_MAINPICTUREBOX
            ' Uses the cursor in main canvas client coordinates rather than e.Location, which is
            ' relative to the handle control. svX and svY only make sense if S_MAINPANELSTART was
            ' taken in the same coordinates.
            S_MAINPANELEND = New Point(.PointToClient(Cursor.Position).X, .PointToClient(Cursor.Position).Y)
        End With

        '選択箇所後->前
        svX = S_MAINPANELEND.X - S_MAINPANELSTART.X
        ' Positive values mean the cursor moved right or down. For example, start (10, 20) and end
        ' (35, 5) give svX 25 and svY -15.
        svY = S_MAINPANELEND.Y - S_MAINPANELSTART.Y
        ' Pixel-to-stored-unit factors. With PD_PIXELSMM_X 0.25 and S_RATE 2, scaleX is 0.125 and
        ' scaleRateX is 2.
        scaleX = (BasConst.PD_PIXELSMM_X / S_RATE)
        scaleY = (BasConst.PD_PIXELSMM_Y / S_RATE)
        scaleRateX = 1 / (BasConst.PD_PIXELSMM_X * S_RATE)
        scaleRateY = 1 / (BasConst.PD_PIXELSMM_Y * S_RATE)

        pb = Nothing


        ' The handle name must be at least six characters: a kind prefix such as PtBxTL followed
        ' by an ID. A shorter name makes Substring throw.
        strCtlID = cs.Name.Substring(6)
        ' For a handle named PtBxTL7, strCtlName is PtBxTL and strCtlID is 7. Only strCtlName
        ' decides the resize rule for the rest of the handler.
        strCtlName = cs.Name.Substring(0, 6)
        ' The filter does not look at which item the grabbed handle belongs to. Every selected row
        ' that is neither deleted nor locked is resized by the same drag.
        dr = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' Nothing selected, unlocked and undeleted means no undo entry and no redraw.
        If dr.Length = 0 Then Return

        'Undo,Redo
        S_REC_UNDOREDO()

        ' Every selected row gets the same drag distance. The six-character handle kind from the
        ' grabbed handle decides which edge moves for all of them, and each row is measured
        ' against its own control's bounds.
        For i = 0 To dr.Length - 1

            ' From here strCtlID names the current row, not the grabbed handle. The straight-line
            ' lookup further down depends on this.
            strCtlID = dr(i)("CtlName").ToString
            ' The name is appended before any Continue For below, so skipped rows are listed too.
            strCtls = strCtls & "," & strCtlID
            ' The row stores its own control. Moving and sizing that control is what the user
            ' sees, and its bounds are also the source of the stored values written later.
            pb = CType(dr(i)(BasConst.PD_IMAGEDATAwCtlObj), PictureBox)
            ' Snapshot of the pre-drag bounds. A type outside 0 to 5, 7, 11, 12 and 21 to 29
            ' matches no Case below, so it keeps these values. It is still rewritten and its
            ' markers are still moved.
            X = pb.Left
            Y = pb.Top
            W = pb.Width
            H = pb.Height

            ' CInt, and CByte below, throw if the column holds DBNull or a value that cannot
            ' convert. The handler has no error handling, so the rest of the loop would not run.
            Select Case CInt(dr(i)(BasConst.PD_IMAGEDATA_TYPE))
                ' Types 0 to 5 and 21 to 29 share one set of rules. Which rules apply depends on
                ' the bar type and the align value tested next.
                Case 0 To 5, 21 To 29 'コントロールオブジェクト系
                    ' An ImgBarType of 0 with align 0 to 3 takes the rotation-aware path, where
                    ' only one axis can change. A nonzero bar type, or align 4 or above, takes the
                    ' free path in the Else branch.
                    If CByte(dr(i)("ImgBarType")) = 0 AndAlso CByte(dr(i)(BasConst.PD_IMAGEDATA_ALIGN)) < 4 Then
                        If 0 <> CType(dr(i)(BasConst.PD_IMAGEDATA_PICH), Single) Then
                            ' Continue For skips the rest of the loop body for this row. The
                            ' control, the stored position and size, and the marker move are all
                            ' left as they were. Items with a nonzero PICH value are never resized
                            ' here.
                            Continue For
                        End If
                        '回転中の場合
                        DrawKakudo = CType(dr(i)(BasConst.PD_IMAGEDATA_KAKUDO), Integer)
                        With pb
                            ' At 90 or 270 degrees only the top and bottom handles resize, and
                            ' they change height. At any other angle only the left and right
                            ' handles resize, and they change width. Handles on the other axis
                            ' skip the row.
                            Select Case DrawKakudo
                                Case 90, 270
                                    Select Case strCtlName
                                        ' Corner handles on the top row count as the top edge
                                        ' here, so any horizontal part of their drag is ignored.
                                        Case "PtStTC", "PtBxTL", "PtBxTC", "PtBxTR", "PtBcTL", "PtBcTC", "PtBcTR"
                                            ' Top edge moves by svY while the bottom stays put. If
                                            ' the drag reaches or passes the bottom, the box flips
                                            ' below it. For example, Top 100, Height 40 and svY 60
                                            ' give Y 140 and H 20. A drag landing exactly on the
                                            ' bottom edge gives H 0.
                                            If 0 < (.Height - svY) Then
                                                X = .Left
                                                Y = .Top + svY
                                                W = .Width
                                                H = .Height - svY
                                            Else
                                                X = .Left
                                                Y = .Top + .Height
                                                W = .Width
                                                H = svY - .Height
                                            End If
                                        ' Corner handles on the bottom row are treated as the
                                        ' bottom edge, and their horizontal drag is dropped.
                                        Case "PtStBC", "PtBxBL", "PtBxBC", "PtBxBR", "PtBcBL", "PtBcBC", "PtBcBR"
                                            ' Bottom edge moves by svY while the top stays put. If
                                            ' dragged up past the top, the box flips above it. For
                                            ' example, Top 100, Height 40 and svY -60 give Y 80
                                            ' and H 20, with the old top as the new bottom.
                                            If 0 < (.Height + svY) Then
                                                X = .Left
                                                Y = .Top
                                                W = .Width
                                                H = .Height + svY
                                            Else
                                                X = .Left
                                                Y = .Top + .Height + svY
                                                W = .Width
                                                H = .Top - Y
                                            End If
                                        ' In the rotated state the two end handles of a straight
                                        ' line resize height. Which edge moves comes from the
                                        ' current positions of the line's end handles, not from
                                        ' which end was grabbed.
                                        Case "PtLnCL", "PtLnCR" '直線
                                            ' Positive when the left end handle of this row's line
                                            ' sits lower on the canvas than the right one. That
                                            ' decides which of the two edges the drag moves. The
                                            ' lookup uses the current row's CtlName, not the
                                            ' grabbed handle's ID.
                                            Dim intKakudo As Integer = S_MAINPICTUREBOX.Controls("PtLnCL" & strCtlID).Top - S_MAINPICTUREBOX.Controls("PtLnCR" & strCtlID).Top
                                            ' For example, PtLnCL Top 60 and PtLnCR Top 20 give
                                            ' 40, so the top edge follows svY. Equal tops give 0
                                            ' and take the bottom-edge rule in the Else branch.
                                            If intKakudo > 0 Then
                                                If 0 < (.Height - svY) Then
                                                    X = .Left
                                                    Y = .Top + svY
                                                    W = .Width
                                                    H = .Height - svY
                                                Else
                                                    X = .Left
                                                    Y = .Top + .Height
                                                    W = .Width
                                                    H = svY - .Height
                                                End If
                                            Else
                                                ' The bottom edge follows svY, with the same flip
                                                ' above the old top as the bottom-row handles.
                                                If 0 < (.Height + svY) Then
                                                    X = .Left
                                                    Y = .Top
                                                    W = .Width
                                                    H = .Height + svY
                                                Else
                                                    X = .Left
                                                    Y = .Top + .Height + svY
                                                    W = .Width
                                                    H = .Top - Y
                                                End If
                                            End If
                                        ' Centre-left and centre-right handles on a 90 or 270
                                        ' degree item end this row's pass. Nothing is stored for
                                        ' it and its markers are not moved.
                                        Case Else
                                            Continue For
                                    End Select
                                Case Else
                                    ' Every angle other than exactly 90 or 270, including 0 and
                                    ' 180, resizes width only.
                                    Select Case strCtlName
                                        ' Corner handles in the left column and the line's left
                                        ' end handle all move only the left edge here. Any
                                        ' vertical part of their drag is ignored.
                                        Case "PtStCL", "PtBxCL", "PtBxTL", "PtBxBL", "PtLnCL", "PtBcCL", "PtBcTL", "PtBcBL"
                                            ' Left edge moves by svX while the right stays put.
                                            ' Past the right edge, the box starts at the old right
                                            ' edge and W is the overshoot. For example, Left 10,
                                            ' Width 30 and svX 50 give X 40 and W 20.
                                            If 0 < (.Width - svX) Then
                                                X = .Left + svX
                                                Y = .Top
                                                W = .Width - svX
                                                H = .Height
                                            Else
                                                X = .Left + .Width
                                                Y = .Top
                                                W = svX - .Width
                                                H = .Height
                                            End If
                                        ' The right-column corners and the line's right end handle
                                        ' move only the right edge.
                                        Case "PtStCR", "PtBxCR", "PtBxTR", "PtBxBR", "PtLnCR", "PtBcCR", "PtBcTR", "PtBcBR"
                                            ' Right edge moves by svX while the left stays put.
                                            ' Dragged past the left edge, the box ends at the old
                                            ' left edge. For example, Left 10, Width 30 and svX
                                            ' -50 give X -10 and W 20.
                                            If 0 < (.Width + svX) Then
                                                X = .Left
                                                Y = .Top
                                                W = .Width + svX
                                                H = .Height
                                            Else
                                                X = .Left + .Width + svX
                                                Y = .Top
                                                W = .Left - X
                                                H = .Height
                                            End If
                                        ' Top-centre and bottom-centre handles on an unrotated
                                        ' item end this row's pass without any change, so a
                                        ' vertical-only drag does nothing to these items.
                                        Case Else
                                            Continue For
                                    End Select
                            End Select
                        End With
                    Else

                        ' Only for rows whose ImgBarType is 0: an align above 3 is forced to 6
                        ' before the free resize below. Aligns 4 and 5 therefore do not survive a
                        ' resize.
                        If CByte(dr(i)("ImgBarType")) = 0 AndAlso 3 < CByte(dr(i)(BasConst.PD_IMAGEDATA_ALIGN)) Then
                            dr(i)(BasConst.PD_IMAGEDATA_ALIGN) = 6
                        End If

                        ' On the free path rotation is not consulted, so both axes can change at
                        ' once.
                        With pb
                            Select Case strCtlName
                                ' For the line end handles, all four values are taken straight
                                ' from the drag's start and end points rather than from the
                                ' control's current bounds.
                                Case "PtLnCL", "PtLnCR" '直線
                                    '座標の取得
                                    X = S_MAINPANELSTART.X
                                    W = S_MAINPANELEND.X
                                    Y = S_MAINPANELSTART.Y
                                    H = S_MAINPANELEND.Y
                                ' Same top-edge rule as in the rotated branch: the bottom stays
                                ' fixed, and the box flips below it when the drag reaches it.
                                Case "PtStTC", "PtBxTC", "PtBcTC" '上端を基準
                                    If 0 < (.Height - svY) Then
                                        X = .Left
                                        Y = .Top + svY
                                        W = .Width
                                        H = .Height - svY
                                    Else
                                        X = .Left
                                        Y = .Top + .Height
                                        W = .Width
                                        H = svY - .Height
                                    End If
                                ' The top stays fixed. For example, Top 50, Height 30 and svY -40
                                ' give Y 40 and H 10, so the old top becomes the new bottom.
                                Case "PtStBC", "PtBxBC", "PtBcBC" '下端を基準
                                    If 0 < (.Height + svY) Then
                                        X = .Left
                                        Y = .Top
                                        W = .Width
                                        H = .Height + svY
                                    Else
                                        X = .Left
                                        Y = .Top + .Height + svY
                                        W = .Width
                                        H = .Top - Y
                                    End If
                                ' The right edge stays fixed. For example, Left 0, Width 20 and
                                ' svX 5 give X 5 and W 15.
                                Case "PtStCL", "PtBxCL", "PtBcCL" '左を基準
                                    If 0 < (.Width - svX) Then
                                        X = .Left + svX
                                        Y = .Top
                                        W = .Width - svX
                                        H = .Height
                                    Else
                                        X = .Left + .Width
                                        Y = .Top
                                        W = svX - .Width
                                        H = .Height
                                    End If
                                ' The left edge stays fixed. For example, Left 0, Width 20 and svX
                                ' 10 give W 30.
                                Case "PtStCR", "PtBxCR", "PtBcCR" '右を基準
                                    If 0 < (.Width + svX) Then
                                        X = .Left
                                        Y = .Top
                                        W = .Width + svX
                                        H = .Height
                                    Else
                                        X = .Left + .Width + svX
                                        Y = .Top
                                        W = .Left - X
                                        H = .Height
                                    End If
                                ' Corner handles apply the vertical rule and the horizontal rule
                                ' separately. For example, Left 10, Top 10, Width 30, Height 40,
                                ' svX 5 and svY -5 give X 15, W 25, Y 5 and H 45.
                                Case "PtBxTL", "PtBcTL"
                                    If 0 < (.Height - svY) Then
                                        Y = .Top + svY
                                        H = .Height - svY
                                    Else
                                        Y = .Top + .Height
                                        H = svY - .Height
                                    End If
                                    If 0 < (.Width - svX) Then
                                        X = .Left + svX
                                        W = .Width - svX
                                    Else
                                        X = .Left + .Width
                                        W = svX - .Width
                                    End If
                                ' Bottom-left: the top edge and the right edge stay fixed, and
                                ' each axis flips on its own when the drag crosses the fixed edge.
                                Case "PtBxBL", "PtBcBL"
                                    If 0 < (.Height + svY) Then
                                        Y = .Top
                                        H = .Height + svY
                                    Else
                                        Y = .Top + .Height + svY
                                        H = .Top - Y
                                    End If
                                    If 0 < (.Width - svX) Then
                                        X = .Left + svX
                                        W = .Width - svX
                                    Else
                                        X = .Left + .Width
                                        W = svX - .Width
                                    End If
                                ' Top-right: the bottom edge and the left edge stay fixed while
                                ' the grabbed corner follows the cursor.
                                Case "PtBxTR", "PtBcTR"
                                    If 0 < (.Height - svY) Then
                                        Y = .Top + svY
                                        H = .Height - svY
                                    Else
                                        Y = .Top + .Height
                                        H = svY - .Height
                                    End If
                                    If 0 < (.Width + svX) Then
                                        X = .Left
                                        W = .Width + svX
                                    Else
                                        X = .Left + .Width + svX
                                        W = .Left - X
                                    End If
                                ' Bottom-right: the top-left corner stays fixed. A drag past it on
                                ' either axis flips only that axis.
                                Case "PtBxBR", "PtBcBR"
                                    If 0 < (.Height + svY) Then
                                        Y = .Top
                                        H = .Height + svY
                                    Else
                                        Y = .Top + .Height + svY
                                        H = .Top - Y
                                    End If
                                    If 0 < (.Width + svX) Then
                                        X = .Left
                                        W = .Width + svX
                                    Else
                                        X = .Left + .Width + svX
                                        W = .Left - X
                                    End If
                                ' Any other handle kind leaves the snapshot bounds in place.
                                Case Else
                            End Select
                        End With
                    End If
                ' Types 7, 11 and 12 use the same edge rules, and the line handle kinds such as
                ' PtLnTC join them. Where GRAPHICTYPE is 0, the stored slope is also updated to
                ' follow the mirrored shape.
                Case 7, 11, 12
                    ' Types 11 and 12 always leave here with align 6, whatever they had before.
                    If CInt(dr(i)(BasConst.PD_IMAGEDATA_TYPE)) = 11 OrElse CInt(dr(i)(BasConst.PD_IMAGEDATA_TYPE)) = 12 Then dr(i)(BasConst.PD_IMAGEDATA_ALIGN) = 6
                    With pb
                        Select Case strCtlName
                            ' PtLnTC is matched here but not on the control-object path above.
                            Case "PtStTC", "PtBxTC", "PtBcTC", "PtLnTC" '上端を基準
                                If 0 < (.Height - svY) Then
                                    X = .Left
                                    Y = .Top + svY
                                    W = .Width
                                    H = .Height - svY
                                Else
                                    X = .Left
                                    Y = .Top + .Height
                                    W = .Width
                                    H = svY - .Height
                                End If
                                ' No vertical movement leaves the slope alone. With GRAPHICTYPE 0,
                                ' dragging the top edge past the old bottom mirrors the shape
                                ' vertically. Slopes 0 and 1 then swap, slope 2 becomes 0 or 1 by
                                ' where the drag ended, and slope 3 is kept.
                                If S_MAINPANELEND.Y = S_MAINPANELSTART.Y Then
                                ElseIf CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                                    Select Case CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE))
                                        Case 3
                                        Case 2
                                            ' .Bottom is still the pre-drag bottom. For example,
                                            ' Top 100 and Height 40 give a bottom of 140. An end Y
                                            ' of 150 stores slope 0 and an end Y of 120 stores 1,
                                            ' so slope 2 never keeps its value after a vertical
                                            ' drag.
                                            If .Bottom < S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                            Else
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                            End If
                                        ' Any slope other than 2 or 3 lands here. A crossing turns
                                        ' 0 into 1 and turns every other value into 0.
                                        Case Else
                                            ' Only a drag that ends strictly below the old bottom
                                            ' counts as crossing. Ending exactly on it keeps the
                                            ' slope.
                                            If .Bottom < S_MAINPANELEND.Y Then
                                                If CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 0 Then
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Else
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                End If
                                            End If
                                    End Select
                                End If
                            Case "PtStBC", "PtBxBC", "PtBcBC", "PtLnBC"  '下端を基準
                                If 0 < (.Height + svY) Then
                                    X = .Left
                                    Y = .Top
                                    W = .Width
                                    H = .Height + svY
                                Else
                                    X = .Left
                                    Y = .Top + .Height + svY
                                    W = .Width
                                    H = .Top - Y
                                End If
                                ' Mirror of the top-edge rule: crossing the old top swaps slopes 0
                                ' and 1, and slope 3 is kept.
                                If S_MAINPANELEND.Y = S_MAINPANELSTART.Y Then
                                ElseIf CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                                    Select Case CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE))
                                        Case 3
                                        Case 2
                                            ' For slope 2, an end point anywhere below the old top
                                            ' stores 0, even when the drag did not cross it. Above
                                            ' or on the old top stores 1.
                                            If .Top < S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                            Else
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                            End If
                                        Case Else
                                            ' Crossing here means the end point is strictly above
                                            ' the old top. For example, Top 100 and an end Y of 90
                                            ' flip the slope.
                                            If .Top > S_MAINPANELEND.Y Then
                                                If CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 0 Then
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Else
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                End If
                                            End If
                                    End Select
                                End If
                            Case "PtStCL", "PtBxCL", "PtBcCL", "PtLnCL" '左を基準
                                If 0 < (.Width - svX) Then
                                    X = .Left + svX
                                    Y = .Top
                                    W = .Width - svX
                                    H = .Height
                                Else
                                    X = .Left + .Width
                                    Y = .Top
                                    W = svX - .Width
                                    H = .Height
                                End If
                                ' Horizontal counterpart: crossing the old right edge swaps 0 and
                                ' 1, and slope 2 is kept.
                                If S_MAINPANELEND.X = S_MAINPANELSTART.X Then
                                ElseIf CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                                    Select Case CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE))
                                        Case 2
                                        Case 3
                                            ' Slope 3 with a left-edge drag stores 0 when the end
                                            ' lies past the old right edge, and 1 otherwise.
                                            If .Right < S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                            Else
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                            End If
                                        Case Else
                                            If .Right < S_MAINPANELEND.X Then
                                                If CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 0 Then
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Else
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                End If
                                            End If
                                    End Select
                                End If
                            Case "PtStCR", "PtBxCR", "PtBcCR", "PtLnCR"  '右を基準
                                If 0 < (.Width + svX) Then
                                    X = .Left
                                    Y = .Top
                                    W = .Width + svX
                                    H = .Height
                                Else
                                    X = .Left + .Width + svX
                                    Y = .Top
                                    W = .Left - X
                                    H = .Height
                                End If
                                ' Crossing the old left edge swaps 0 and 1, and slope 2 is kept.
                                If S_MAINPANELEND.X = S_MAINPANELSTART.X Then
                                ElseIf CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                                    Select Case CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE))
                                        Case 2
                                        Case 3
                                            ' Slope 3 with a right-edge drag stores 0 when the end
                                            ' lies right of the old left edge, and 1 when on or
                                            ' left of it.
                                            If .Left < S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                            Else
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                            End If
                                        Case Else
                                            ' Crossing means the end point is strictly left of the
                                            ' old left edge.
                                            If .Left > S_MAINPANELEND.X Then
                                                If CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 0 Then
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Else
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                End If
                                            End If
                                    End Select
                                End If
                            ' Top-left corner, including the line's top-left handle. Both axes are
                            ' resized first, and then the slope is worked out against the old
                            ' bounds.
                            Case "PtBxTL", "PtBcTL", "PtLnTL"
                                If 0 < (.Height - svY) Then
                                    Y = .Top + svY
                                    H = .Height - svY
                                Else
                                    Y = .Top + .Height
                                    H = svY - .Height
                                End If
                                If 0 < (.Width - svX) Then
                                    X = .Left + svX
                                    W = .Width - svX
                                Else
                                    X = .Left + .Width
                                    W = svX - .Width
                                End If
                                ' Corner handles leave the slope alone only when the cursor moved
                                ' on neither axis.
                                If S_MAINPANELEND.X = S_MAINPANELSTART.X AndAlso S_MAINPANELEND.Y = S_MAINPANELSTART.Y Then
                                ElseIf CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                                    Select Case CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE))
                                        ' Flipped on both axes or on neither keeps the diagonal,
                                        ' because a double mirror keeps its direction. An end
                                        ' point exactly on the horizontal centre gives slope 3,
                                        ' with W cut to the line thickness. Exactly on the
                                        ' vertical centre gives slope 2, with H cut. Any other end
                                        ' point flips one axis, so 0 and 1 swap.
                                        Case 0, 1
                                            ' True when the end point is up-left of the old
                                            ' bottom-right corner, or strictly down-right of it.
                                            ' For example, bounds 0,0 to 100,60 with end (40, 30)
                                            ' keep the slope. Only end points that fail this test
                                            ' reach the centre checks.
                                            If (.Right > S_MAINPANELEND.X AndAlso .Bottom > S_MAINPANELEND.Y) OrElse (.Right < S_MAINPANELEND.X AndAlso .Bottom < S_MAINPANELEND.Y) Then
                                            ' The centre is Left + Width * 0.5. With an odd width
                                            ' it has a half, so an integer end X never equals it.
                                            ' For example, Left 0, Width 100 and end (50, 80)
                                            ' store slope 3.
                                            ElseIf .Left + (.Width * 0.5) = S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                ' Thickness in pixels from the stored line value
                                                ' plus fixed padding. For example, a line value of 1
                                                ' with scaleRateX 2 gives CInt(6) + 2 = 8.
                                                W = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateX) + 4) + 2
                                            ElseIf .Top + (.Height * 0.5) = S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                H = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateY) + 4) + 2
                                            Else
                                                If CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 0 Then
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Else
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                End If
                                            End If
                                        ' From slope 2 or 3, a corner drag always ends on 0, 1, 2
                                        ' or 3 by where the cursor ended relative to the old box.
                                        Case 2, 3
                                            ' From a straight line, an end point in the same
                                            ' diagonal quadrants as above stores 0, the centres
                                            ' store 3 or 2, and any other end point stores 1.
                                            If (.Right > S_MAINPANELEND.X AndAlso .Bottom > S_MAINPANELEND.Y) OrElse (.Right < S_MAINPANELEND.X AndAlso .Bottom < S_MAINPANELEND.Y) Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                            ElseIf .Left + (.Width * 0.5) = S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                W = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateX) + 4) + 2
                                            ElseIf .Top + (.Height * 0.5) = S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                H = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateY) + 4) + 2
                                            Else
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                            End If
                                        Case Else
                                    End Select
                                End If
                            ' Bottom-left corner. The crossing tests use the old right and top
                            ' edges, which are the edges opposite the grabbed corner.
                            Case "PtBxBL", "PtBcBL", "PtLnBL"
                                If 0 < (.Height + svY) Then
                                    Y = .Top
                                    H = .Height + svY
                                Else
                                    Y = .Top + .Height + svY
                                    H = .Top - Y
                                End If
                                If 0 < (.Width - svX) Then
                                    X = .Left + svX
                                    W = .Width - svX
                                Else
                                    X = .Left + .Width
                                    W = svX - .Width
                                End If
                                If S_MAINPANELEND.X = S_MAINPANELSTART.X AndAlso S_MAINPANELEND.Y = S_MAINPANELSTART.Y Then
                                ElseIf CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                                    Select Case CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE))
                                        Case 0, 1
                                            ' Keeps the slope when the end is left of the old
                                            ' right edge and below the old top, or right of it and
                                            ' above. Otherwise it goes on to the centre checks and
                                            ' then the swap.
                                            If (.Right > S_MAINPANELEND.X AndAlso .Top < S_MAINPANELEND.Y) OrElse (.Right < S_MAINPANELEND.X AndAlso .Top > S_MAINPANELEND.Y) Then
                                            ElseIf .Left + (.Width * 0.5) = S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                W = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateX) + 4) + 2
                                            ElseIf .Top + (.Height * 0.5) = S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                H = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateY) + 4) + 2
                                            Else
                                                If CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 0 Then
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Else
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                End If
                                            End If
                                        Case 2, 3
                                            ' Stores 0 when the end is left of the old right edge
                                            ' and above the old top, or right of it and below. The
                                            ' centre checks and then 1 follow, as for the other
                                            ' corners.
                                            If (.Right > S_MAINPANELEND.X AndAlso .Top > S_MAINPANELEND.Y) OrElse (.Right < S_MAINPANELEND.X AndAlso .Top < S_MAINPANELEND.Y) Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                            ElseIf .Left + (.Width * 0.5) = S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                W = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateX) + 4) + 2
                                            ElseIf .Top + (.Height * 0.5) = S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                H = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateY) + 4) + 2
                                            Else
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                            End If
                                        Case Else
                                    End Select
                                End If
                            ' Top-right corner. The crossing tests use the old left and bottom
                            ' edges.
                            Case "PtBxTR", "PtBcTR", "PtLnTR"
                                If 0 < (.Height - svY) Then
                                    Y = .Top + svY
                                    H = .Height - svY
                                Else
                                    Y = .Top + .Height
                                    H = svY - .Height
                                End If
                                If 0 < (.Width + svX) Then
                                    X = .Left
                                    W = .Width + svX
                                Else
                                    X = .Left + .Width + svX
                                    W = .Left - X
                                End If
                                If S_MAINPANELEND.X = S_MAINPANELSTART.X AndAlso S_MAINPANELEND.Y = S_MAINPANELSTART.Y Then
                                ElseIf CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                                    Select Case CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE))
                                        Case 0, 1
                                            ' Keeps the slope when the end is right of the old
                                            ' left edge and above the old bottom, or left of it
                                            ' and below.
                                            If (.Left < S_MAINPANELEND.X AndAlso .Bottom > S_MAINPANELEND.Y) OrElse (.Left > S_MAINPANELEND.X AndAlso .Bottom < S_MAINPANELEND.Y) Then
                                            ElseIf .Left + (.Width * 0.5) = S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                W = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateX) + 4) + 2
                                            ElseIf .Top + (.Height * 0.5) = S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                H = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateY) + 4) + 2
                                            Else
                                                If CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 0 Then
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Else
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                End If
                                            End If
                                        Case 2, 3
                                            ' Stores 0 when the end is left of the old left edge
                                            ' and above the old bottom, or right of it and below.
                                            If (.Left > S_MAINPANELEND.X AndAlso .Bottom > S_MAINPANELEND.Y) OrElse (.Left < S_MAINPANELEND.X AndAlso .Bottom < S_MAINPANELEND.Y) Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                            ElseIf .Left + (.Width * 0.5) = S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                W = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateX) + 4) + 2
                                            ElseIf .Top + (.Height * 0.5) = S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                H = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateY) + 4) + 2
                                            Else
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                            End If
                                        Case Else
                                    End Select
                                End If
                            ' Bottom-right corner. The crossing tests use the old top-left corner,
                            ' which stays fixed.
                            Case "PtBxBR", "PtBcBR", "PtLnBR"
                                If 0 < (.Height + svY) Then
                                    Y = .Top
                                    H = .Height + svY
                                Else
                                    Y = .Top + .Height + svY
                                    H = .Top - Y
                                End If
                                If 0 < (.Width + svX) Then
                                    X = .Left
                                    W = .Width + svX
                                Else
                                    X = .Left + .Width + svX
                                    W = .Left - X
                                End If
                                If S_MAINPANELEND.X = S_MAINPANELSTART.X AndAlso S_MAINPANELEND.Y = S_MAINPANELSTART.Y Then
                                ElseIf CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                                    Select Case CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE))
                                        Case 0, 1
                                            ' Keeps the slope when the end is up-left of the old
                                            ' top-left corner, or strictly down-right of it.
                                            If (.Left > S_MAINPANELEND.X AndAlso .Top > S_MAINPANELEND.Y) OrElse (.Left < S_MAINPANELEND.X AndAlso .Top < S_MAINPANELEND.Y) Then
                                            ElseIf .Left + (.Width * 0.5) = S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                W = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateX) + 4) + 2
                                            ElseIf .Top + (.Height * 0.5) = S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                H = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateY) + 4) + 2
                                            Else
                                                If CByte(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 0 Then
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                                Else
                                                    dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                                End If
                                            End If
                                        Case 2, 3
                                            ' The quadrant test for 0 is the same as in the 0 and
                                            ' 1 case above, so from 2 or 3 those end points always
                                            ' store 0.
                                            If (.Left > S_MAINPANELEND.X AndAlso .Top > S_MAINPANELEND.Y) OrElse (.Left < S_MAINPANELEND.X AndAlso .Top < S_MAINPANELEND.Y) Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 0
                                            ElseIf .Left + (.Width * 0.5) = S_MAINPANELEND.X Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 3
                                                W = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateX) + 4) + 2
                                            ElseIf .Top + (.Height * 0.5) = S_MAINPANELEND.Y Then
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 2
                                                H = CInt((CSng(dr(i)(BasConst.PD_IMAGEDATA_GRAPHICLINE)) * scaleRateY) + 4) + 2
                                            Else
                                                dr(i)(BasConst.PD_IMAGEDATA_GRAPHICSLOPE) = 1
                                            End If
                                        Case Else
                                    End Select
                                End If
                            ' Other handle kinds leave both the bounds and the slope unchanged.
                            Case Else
                        End Select
                    End With
            End Select

            ' Nothing above this point writes to pb. Every .Left, .Top, .Right, .Bottom, .Width
            ' and .Height read in the Select is therefore the item's bounds from before this drag.
            ' The new bounds are applied only here, after all slope decisions have been made.
            pb.Left = X
            pb.Top = Y
            pb.Width = W
            pb.Height = H
            ' Only types 0 and 1 have their scaling value recomputed. Every other type keeps its
            ' stored scaling whatever the new size.
            Select Case CInt(dr(i)(BasConst.PD_IMAGEDATA_TYPE))
                Case 0, 1
                    ' Rotated rows compare height and all others compare width, matching the one
                    ' axis the rotated path above lets a drag change.
                    Select Case CInt(dr(i)(BasConst.PD_IMAGEDATA_KAKUDO))
                        Case 90, 270
                            If CInt(dr(i)(BasConst.PD_IMAGEDATAwCtlHeight)) <> pb.Height Then
                                ' Old scaling times the ratio of new to old size. For example, a
                                ' stored height of 50, a scaling of 100 and a new height of 75
                                ' give 75 / (50 / 1.0) * 100 = 150. This must run before the
                                ' stored height is overwritten further down. A stored scaling of 0
                                ' stays 0.
                                dr(i)(BasConst.PD_IMAGEDATA_SCALING) = CInt((pb.Height / (CInt(dr(i)(BasConst.PD_IMAGEDATAwCtlHeight)) / (CInt(dr(i)(BasConst.PD_IMAGEDATA_SCALING)) * 0.01))) * 100)
                            End If
                        Case Else
                            If CInt(dr(i)(BasConst.PD_IMAGEDATAwCtlWidth)) <> pb.Width Then
                                ' Same ratio as above, on width. For example, width 200 at scaling
                                ' 80 resized to 150 gives 150 / (200 / 0.8) * 100 = 60.
                                dr(i)(BasConst.PD_IMAGEDATA_SCALING) = CInt((pb.Width / (CInt(dr(i)(BasConst.PD_IMAGEDATAwCtlWidth)) / (CInt(dr(i)(BasConst.PD_IMAGEDATA_SCALING)) * 0.01))) * 100)
                            End If
                    End Select
            End Select

            ' These stored pixel bounds become the baseline for the scaling ratio the next time
            ' this row is resized.
            dr(i)(BasConst.PD_IMAGEDATAwCtlLeft) = pb.Left
            dr(i)(BasConst.PD_IMAGEDATAwCtlTop) = pb.Top
            dr(i)(BasConst.PD_IMAGEDATAwCtlWidth) = pb.Width
            dr(i)(BasConst.PD_IMAGEDATAwCtlHeight) = pb.Height
            ' Types 11 and 12 store canvas-relative positions. All other types have the paper
            ' margin subtracted. For example, Left 80 at scaleX 0.125 stores 10, or 5 with a left
            ' margin of 5.
            If CInt(dr(i)(BasConst.PD_IMAGEDATA_TYPE)) = 11 OrElse CInt(dr(i)(BasConst.PD_IMAGEDATA_TYPE)) = 12 Then
                dr(i)(BasConst.PD_IMAGEDATA_LEFT) = pb.Left * scaleX
                dr(i)(BasConst.PD_IMAGEDATA_TOP) = pb.Top * scaleY
            Else
                dr(i)(BasConst.PD_IMAGEDATA_LEFT) = pb.Left * scaleX - S_PAPERMARGIN_LEFT
                dr(i)(BasConst.PD_IMAGEDATA_TOP) = pb.Top * scaleY - S_PAPERMARGIN_TOP
            End If
            ' Size needs no margin, so it is converted the same way for every type.
            dr(i)(BasConst.PD_IMAGEDATA_WIDTH) = pb.Width * scaleX
            dr(i)(BasConst.PD_IMAGEDATA_HEIGHT) = pb.Height * scaleY
            ' For rows with a nonzero ImgBarType, the bar size is kept equal to the item size.
            If CByte(dr(i)("ImgBarType")) <> 0 Then
                dr(i)("ImgBarWidth") = dr(i)(BasConst.PD_IMAGEDATA_WIDTH)
                dr(i)("ImgBarHeight") = dr(i)(BasConst.PD_IMAGEDATA_HEIGHT)
            End If
            ' Called only after every stored value for this row is written.
            Call CSMarkerPictureBox_Move(dr(i))
        Next

        ' Runs once, after every selected row has been updated and before the canvas is repainted.
        S_PICTURE_STRING()

        ' Refresh invalidates the canvas and repaints it at once, so the new control bounds and
        ' marker positions show as soon as the button is released.
        S_MAINPICTUREBOX.Refresh()

        ' Set after every drag release that reached the loop, even if every row was skipped.
        S_EDITCHECK = True

        ' Releases any confinement of the cursor to a screen rectangle.
        Cursor.Clip = Nothing

    End Sub

End Class
