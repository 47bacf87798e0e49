' Handles the report layout designer form's closing, its keyboard shortcuts, the installed-font
' list and the mapping of vertical positions to list sections. Key releases are routed to zoom,
' clipboard, undo/redo and arrow-key moves. Zoom and moves change the shared S_RATE, the
' S_DATATABLE_FORMAT rows and the picture boxes drawn for them, then redraw through SPaperDisplay,
' SresizeControl and SpictureString. SsetSection and SgetSection convert between a top measured
' from the whole list and one measured within a section, using cumulative S_LISTSECTION_HEIGHT
' values. SlinesTotalCheck uses the first of these to confirm where marked rows sit.
Partial Public Class FSFormat
    Inherits Form

#Region "client宣言"

#End Region

#Region "フォームを閉じる"

    ''' <summary>
    ''' Runs after the form has closed. The first loop looks for another MDI child whose Name is
    ''' "fSFormat". If one is found, the method returns at once, so sibling windows and the menu
    ''' stay as they are while a designer is still open. Only when none remains are children named
    ''' "fSPset" passed to PS_MDINORMAL and FncMenu re-enabled.
    ''' </summary>
    Private Sub FSFormat_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        'Mdi 子画面を全て閉じたか確認し、閉じたのならMDI親画面を元に戻す（最小化などを解除） 

        Dim otherDesignerOpen As Boolean = False
        For Each f As Form In FMMain.MdiChildren
            ' Compared by reference, so the closing instance is skipped if it is still listed
            ' among the MDI children.
            If f Is Me Then
            ElseIf f.Name = "fSFormat" Then
                otherDesignerOpen = True
                Exit For
            End If
        Next

        If otherDesignerOpen = True Then
            Exit Sub
        End If

        ' Every child named "fSPset" is restored, not only the first one found.
        For Each f As Form In FMMain.MdiChildren
            If f.Name = "fSPset" Then
                PS_MDINORMAL(f)   ' Mono leaves it minimised otherwise (BasForm.MonoWorkarounds)
            End If
        Next

        ' The menu is re-enabled only on this last-designer path; the early return above leaves it
        ' as it was.
        FMMain.FncMenu.Enabled = True

    End Sub

    ''' <summary>
    ''' The save step runs only when S_PAPERSIZE_HEIGHT is non-zero and S_EDITCHECK is True. e is
    ''' never touched here, so this handler itself never cancels the close.
    ''' </summary>
    Private Sub FSFormat_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        'フォームを閉じる際に「保存するか？」を確認する

        '区切り線設定時以外
        If S_PAPERSIZE_HEIGHT <> 0 Then

            '表示レイアウトを変更した場合
            If S_EDITCHECK = True Then
                SretSave()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Dispatches on e.KeyCode when a key is released. Shortcut branches compare e.Modifiers with
    ''' Keys.Control for equality, so Ctrl+Shift or Ctrl+Alt combinations do nothing, while Delete
    ''' and the arrow keys ignore modifiers. Each listed key ends in Exit Sub, and keys not listed
    ''' fall through the Select without effect.
    ''' </summary>
    Private Sub PsKeyup(sender As Object, e As KeyEventArgs)
        'AP2020 Ver3.0 0311 矢印キーによるオブジェクト移動等を行う為のキーダウンイベント
        Select Case e.KeyCode
            ' Keys.Subtract and Keys.Add are the numeric-keypad keys, so the main-row minus and
            ' plus keys do not zoom.
            Case Keys.Subtract                      'Ctrl + -
                '縮小ボタン
                If e.Modifiers = Keys.Control Then
                    ' Each press lowers S_RATE by 0.2, e.g. from 1.0 to 0.8, and only while it is
                    ' still above 0.2 before the step. The three redraw calls run only when the
                    ' rate actually changed.
                    If S_RATE > 0.2F Then
                        S_RATE -= 0.2F
                        SPaperDisplay()
                        SresizeControl()
                        SpictureString()
                    End If
                End If
                Exit Sub
            Case Keys.Add                           'Ctrl + +
                '拡大ボタン
                If e.Modifiers = Keys.Control Then
                    ' Mirror of the zoom-out branch with the ceiling at 2: from 1.8 one more press
                    ' adds 0.2, and the redraw sequence is the same.
                    If S_RATE < 2 Then
                        S_RATE += 0.2F
                        SPaperDisplay()
                        SresizeControl()
                        SpictureString()
                    End If
                End If
                Exit Sub
            ' C, X and Delete share one selection check. A row counts only if it is not flagged
            ' CtlDelete and is flagged CtlSelect, and the scan stops at the first such row. With
            ' nothing selected, none of the three keys does anything.
            Case Keys.C, Keys.X, Keys.Delete        '選択されたオブジェクトの存在チェック
                Dim anySelected As Boolean = False
                For Each sRow As DataRow In S_DATATABLE_FORMAT.Rows
                    If CBool(sRow("CtlDelete")) = True Then Continue For
                    If CBool(sRow("CtlSelect")) = True Then
                        anySelected = True
                        Exit For
                    End If
                Next
                If anySelected Then
                    ' Delete is tested before the modifier check, so Delete acts with or without
                    ' Ctrl or any other modifier.
                    If e.KeyCode = Keys.Delete Then     'Deleteキー
                        SretDelete()
                        Exit Sub
                    ElseIf e.Modifiers = Keys.Control Then
                        Select Case e.KeyCode
                            Case Keys.C                 'Ctrl + C
                                SretCopy()
                                Exit Sub
                            Case Keys.X                 'Ctrl + X
                                SretCut()
                                Exit Sub
                        End Select
                    End If
                End If
                Exit Sub
            Case Keys.V     'Ctrl + V(コピー後の貼付)
                If e.Modifiers = Keys.Control Then
                    ' While PD_DATATABLE_COPY is Nothing, Ctrl+V is ignored.
                    If PD_DATATABLE_COPY IsNot Nothing Then
                        SretPasting()
                    End If
                End If
                Exit Sub
            ' Undo and redo are called without any check here; handling of an empty history is
            ' left to SretUndo and SretRedo.
            Case Keys.Z     'Ctrl + Z
                If e.Modifiers = Keys.Control Then
                    SretUndo()
                End If
                Exit Sub
            Case Keys.Y     'Ctrl + Y
                If e.Modifiers = Keys.Control Then
                    SretRedo()
                End If
                Exit Sub
            ' The arrow key only triggers the move. The distance applied is whatever S_SNGMOVEX
            ' and S_SNGMOVEY hold when the key is released, not a value chosen from the key
            ' itself. Both are reset to 0 on both ways out of this branch, so each pending offset
            ' is applied once.
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down  '選択オブジェクトを1px(規定値で)移動

                ' S_KEYDOWNCOUNT and S_MOV are cleared whenever an arrow key is released, even
                ' when no object moves.
                S_KEYDOWNCOUNT = 0
                S_MOV = 0
                ' Scale from stored coordinates to control pixels: S_RATE divided by PD_PIXELSMM_X
                ' (or _Y). With PD_PIXELSMM_X = 0.5 and S_RATE = 1 the factor is 2; at S_RATE =
                ' 1.4 it is 2.8.
                Dim manualMoveX As Single = ((1 / PD_PIXELSMM_X) * S_RATE)   '規定値（0.3mm/マス）
                Dim manualMoveY As Single = ((1 / PD_PIXELSMM_Y) * S_RATE)   '規定値（0.3mm/マス）
                Dim rowTop As Single = 0
                Dim rowLeft As Single = 0
                Dim conLeft As Integer = 0
                Dim conTop As Integer = 0
                Dim moveLeft As Integer = 0
                Dim moveTop As Integer = 0
                Dim conType As Integer = 0
                Dim ctrlTargetCheck As System.Windows.Forms.Control

                '選択されているオブジェクト（移動可能なオブジェクト）一覧を取得
                Dim dr() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
                ' Only rows that are selected, not deleted and not locked by ImgLock move. When
                ' none qualify, the pending offsets are discarded and no undo snapshot is taken.
                ' The snapshot call comes after this check and before any row changes, so one undo
                ' step covers the whole multi-object move.
                If dr.Length = 0 Then
                    S_SNGMOVEX = 0
                    S_SNGMOVEY = 0
                    Exit Sub
                End If

                '移動処理前のデータテーブルの保持（Undo Redo）
                SrecUndoRedo()

                '存在する場合、選択されている先頭のオブジェクトの座標（A4縦基準）を取得
                For Each row As DataRow In dr

                    ' Every selected row is shifted by the same offset. Rows are processed
                    ' independently, so a clamp on one does not limit the others.
                    rowTop = CSng(row(PD_IMAGEDATA_TOP))
                    '上方向（↑キーの場合）
                    rowTop += S_SNGMOVEY

                    ' Clamp rule: when S_LISTSETTING is not True and the row is in section 1, top
                    ' may go up into the margin as far as -S_PAPERMARGIN_TOP; otherwise it stops
                    ' at 0. E.g. with margin 5, top 2 and offset -4, the result is -2 in the first
                    ' case and 0 in the second. Nothing here limits movement toward the bottom or
                    ' right.
                    If Not S_LISTSETTING = True AndAlso CInt(row(PD_IMAGEDATA_SECTION)) = 1 Then
                        If rowTop < -1 * S_PAPERMARGIN_TOP Then rowTop = -1 * S_PAPERMARGIN_TOP
                    Else
                        If rowTop < 0 Then rowTop = 0
                    End If
                    '移動処理後のデータ内容保持
                    row(PD_IMAGEDATA_TOP) = rowTop

                    rowLeft = CSng(row(PD_IMAGEDATA_LEFT))
                    '左方向（←キーの場合）
                    rowLeft += S_SNGMOVEX

                    ' Same rule horizontally, using S_PAPERMARGIN_LEFT.
                    If Not S_LISTSETTING = True AndAlso CInt(row(PD_IMAGEDATA_SECTION)) = 1 Then
                        If rowLeft < -1 * S_PAPERMARGIN_LEFT Then rowLeft = -1 * S_PAPERMARGIN_LEFT
                    Else
                        If rowLeft < 0 Then rowLeft = 0
                    End If
                    row(PD_IMAGEDATA_LEFT) = rowLeft

                    ' The PD_IMAGEDATAwCtlObj column holds the PictureBox drawn for this row's
                    ' object.
                    Dim conTemp As PictureBox = CType(row(PD_IMAGEDATAwCtlObj), PictureBox)
                    conType = CInt(row(PD_IMAGEDATA_TYPE))
                    ' Pixel position = (margin + stored coordinate) × scale, rounded by CInt,
                    ' which rounds ties to even. E.g. margin 5, left 10 and factor 2 give 30; with
                    ' factor 2.8, margin + left = 15.25 gives 42.7, which rounds to 43.
                    conLeft = CInt(((S_PAPERMARGIN_LEFT + rowLeft) * manualMoveX))
                    conTop = CInt(((S_PAPERMARGIN_TOP + rowTop) * manualMoveY))

                    ' Deltas are taken against the control's old position before it is moved. This
                    ' lets the anchor controls below shift by exactly the distance the object
                    ' moved, e.g. 30 - 26 = 4 pixels.
                    moveLeft = conLeft - conTemp.Left
                    moveTop = conTop - conTemp.Top

                    '視認対策（処理前に一時非表示）
                    conTemp.Visible = False
                    conTemp.Left = conLeft
                    conTemp.Top = conTop

                    ' The wCtl pixel columns are kept equal to the position the control is
                    ' actually drawn at.
                    row(PD_IMAGEDATAwCtlTop) = conTop
                    row(PD_IMAGEDATAwCtlLeft) = conLeft

                    ' Refresh repaints the control at its new place before it is shown again.
                    conTemp.Refresh()
                    conTemp.Visible = True

                    ' Anchor controls are looked up in S_MAINPICTUREBOX.Controls by a prefix plus
                    ' the object's control name. The string indexer returns Nothing for a missing
                    ' name, and the resulting exception is caught below and ignored. In that case
                    ' the rest of that object's anchors stay where they were, and the loop goes on
                    ' with the next row.
                    Try
                        '選択状態でアンカー描画（複数コントロールの場合はLoopAコントロールに対して処理を行う）
                        '共通の移動処理
                        '文字列、バーコード選択時
                        Select Case conType
                            ' The anchor set depends on the PD_IMAGEDATA_TYPE value; types not
                            ' listed in this Select move no anchors.
                            Case 0, 1, 2, 3, 4, 5, 21 To 29
                                'Radioボタンのコントロールも含む
                                'アンカーの移動
                                If CByte(row("ImgBarType")) = 0 AndAlso CByte(row(PD_IMAGEDATA_ALIGN)) < 4 Then
                                    ' For a PD_IMAGEDATA_KAKUDO value of 90 or 270 the pair is
                                    ' PtStTC and PtStBC; for any other value it is PtStCL and
                                    ' PtStCR.
                                    Select Case CInt(row(PD_IMAGEDATA_KAKUDO))
                                        Case 90, 270
                                            ' Each anchor keeps its offset from the object by
                                            ' receiving the same moveLeft and moveTop.
                                            ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtStTC" & conTemp.Name.ToString)
                                            ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                            ctrlTargetCheck = Nothing
                                            ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtStBC" & conTemp.Name.ToString)
                                            ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                            ctrlTargetCheck = Nothing
                                        Case Else
                                            ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtStCL" & conTemp.Name.ToString)
                                            ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                            ctrlTargetCheck = Nothing
                                            ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtStCR" & conTemp.Name.ToString)
                                            ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                            ctrlTargetCheck = Nothing
                                    End Select
                                Else
                                    ' All eight PtBc-prefixed anchors take the same delta.
                                    ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBcTL" & conTemp.Name.ToString)
                                    ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                    ctrlTargetCheck = Nothing
                                    ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBcTC" & conTemp.Name.ToString)
                                    ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                    ctrlTargetCheck = Nothing
                                    ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBcTR" & conTemp.Name.ToString)
                                    ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                    ctrlTargetCheck = Nothing
                                    ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBcCL" & conTemp.Name.ToString)
                                    ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                    ctrlTargetCheck = Nothing
                                    ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBcCR" & conTemp.Name.ToString)
                                    ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                    ctrlTargetCheck = Nothing
                                    ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBcBL" & conTemp.Name.ToString)
                                    ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                    ctrlTargetCheck = Nothing
                                    ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBcBC" & conTemp.Name.ToString)
                                    ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                    ctrlTargetCheck = Nothing
                                    ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBcBR" & conTemp.Name.ToString)
                                    ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                    ctrlTargetCheck = Nothing
                                End If
                            ' Type 7 picks its anchor prefix from PD_IMAGEDATA_GRAPHICTYPE: 0 uses
                            ' the PtLn set and any other value the PtBx set, eight anchors each.
                            Case 7
                                Select Case CByte(row(PD_IMAGEDATA_GRAPHICTYPE))
                                    Case 0              '直線
                                        'アンカーの移動
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtLnTL" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtLnTC" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtLnTR" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtLnCL" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtLnCR" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtLnBL" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtLnBC" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtLnBR" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                    Case Else           'それ以外
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxTL" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxTC" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxTR" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxCL" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxCR" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxBL" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxBC" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                        ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxBR" & conTemp.Name.ToString)
                                        ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                        ctrlTargetCheck = Nothing
                                End Select
                            ' Types 11 and 12 use the same eight PtBx anchors as the non-zero
                            ' graphic types of type 7.
                            Case 11, 12
                                ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxTL" & conTemp.Name.ToString)
                                ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                ctrlTargetCheck = Nothing
                                ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxTC" & conTemp.Name.ToString)
                                ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                ctrlTargetCheck = Nothing
                                ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxTR" & conTemp.Name.ToString)
                                ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                ctrlTargetCheck = Nothing
                                ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxCL" & conTemp.Name.ToString)
                                ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                ctrlTargetCheck = Nothing
                                ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxCR" & conTemp.Name.ToString)
                                ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                ctrlTargetCheck = Nothing
                                ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxBL" & conTemp.Name.ToString)
                                ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                ctrlTargetCheck = Nothing
                                ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxBC" & conTemp.Name.ToString)
                                ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                ctrlTargetCheck = Nothing
                                ctrlTargetCheck = S_MAINPICTUREBOX.Controls("PtBxBR" & conTemp.Name.ToString)
                                ctrlTargetCheck.Location = New Point(ctrlTargetCheck.Left + moveLeft, ctrlTargetCheck.Top + moveTop)
                                ctrlTargetCheck = Nothing
                        End Select
                    Catch ex As Exception

                    End Try

                    conTemp = Nothing

                Next

                ' Offsets are cleared only after all rows have moved, since every pass of the loop
                ' reads the same S_SNGMOVEX and S_SNGMOVEY.
                S_SNGMOVEX = 0
                S_SNGMOVEY = 0
                '文字列表示更新
                SpictureString()
                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Replaces PD_FONTARRAY with a new ArrayList holding the family name of each installed font,
    ''' in the order InstalledFontCollection.Families returns them. Any earlier list is discarded,
    ''' not appended to.
    ''' </summary>
    Private Sub Sfontlist()
        Dim g As Drawing.Graphics = Me.CreateGraphics()
        Dim installedFonts As New System.Drawing.Text.InstalledFontCollection()
        Dim fontFamilys As FontFamily() = installedFonts.Families
        PD_FONTARRAY = New ArrayList
        For Each fontFamily As FontFamily In fontFamilys
            PD_FONTARRAY.Add(fontFamily.Name.ToString)
        Next
        ' The collection is disposed once the names are copied out as strings, which stay usable
        ' afterwards.
        installedFonts.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' 帳票レイアウト設定画面・・各セクションの高さを取得
    ''' </summary>
    ''' <param name="sngTop"></param>
    ''' <returns>セクション番号</returns>
    ''' <remarks></remarks>
    Private Function SsetSection(ByRef sngTop As Single) As Integer

        ' Finds which of sections 0-14 a list-wide top falls in by testing cumulative
        ' S_LISTSECTION_HEIGHT sums from the last section down. The first sum that sngTop reaches
        ' wins, and sngTop is rewritten through ByRef to the offset inside that section. E.g. with
        ' heights 10 and 20 for sections 0 and 1 and a top of 25: 25 is below 30 but at least 10,
        ' so 1 is returned and sngTop becomes 15. At or beyond the sum of sections 0-13 it returns
        ' 14, with no upper bound.
        If sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9) + S_LISTSECTION_HEIGHT(10) + S_LISTSECTION_HEIGHT(11) + S_LISTSECTION_HEIGHT(12) + S_LISTSECTION_HEIGHT(13)) Then
            '指定のtopが「その他の項目<下部>」セクション内ならば(14番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9) + S_LISTSECTION_HEIGHT(10) + S_LISTSECTION_HEIGHT(11) + S_LISTSECTION_HEIGHT(12) + S_LISTSECTION_HEIGHT(13)) 'topを調整する
            Return 14
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9) + S_LISTSECTION_HEIGHT(10) + S_LISTSECTION_HEIGHT(11) + S_LISTSECTION_HEIGHT(12)) Then
            '指定のtopが「その他の項目<中部>」セクション内ならば(13番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9) + S_LISTSECTION_HEIGHT(10) + S_LISTSECTION_HEIGHT(11) + S_LISTSECTION_HEIGHT(12)) 'topを調整する
            Return 13
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9) + S_LISTSECTION_HEIGHT(10) + S_LISTSECTION_HEIGHT(11)) Then
            '指定のtopが「その他の項目<上部>」セクション内ならば(12番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9) + S_LISTSECTION_HEIGHT(10) + S_LISTSECTION_HEIGHT(11)) 'topを調整する
            Return 12
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9) + S_LISTSECTION_HEIGHT(10)) Then
            '指定のtopが「明細項目<下部>」セクション内ならば(11番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9) + S_LISTSECTION_HEIGHT(10)) 'topを調整する
            Return 11
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9)) Then
            '指定のtopが「明細項目<中部>」セクション内ならば(10番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8) + S_LISTSECTION_HEIGHT(9)) 'topを調整する
            Return 10
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8)) Then
            '指定のtopが「明細項目<上部>」セクション内ならば(9番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7) + S_LISTSECTION_HEIGHT(8)) 'topを調整する
            Return 9
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7)) Then
            '指定のtopが「Fヘッダー<下部>」セクション内ならば(8番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6) + S_LISTSECTION_HEIGHT(7)) 'topを調整する
            Return 8
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6)) Then
            '指定のtopが「Fヘッダー<中部>」セクション内ならば(7番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5) + S_LISTSECTION_HEIGHT(6)) 'topを調整する
            Return 7
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5)) Then
            '指定のtopが「Fヘッダー<上部>」セクション内ならば(6番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4) + S_LISTSECTION_HEIGHT(5)) 'topを調整する
            Return 6
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4)) Then
            '指定のtopが「伝票ヘッダー<下部>」セクション内ならば(5番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3) + S_LISTSECTION_HEIGHT(4)) 'topを調整する
            Return 5
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3)) Then
            '指定のtopが「伝票ヘッダー<中部>」セクション内ならば(4番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2) + S_LISTSECTION_HEIGHT(3)) 'topを調整する
            Return 4
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2)) Then
            '指定のtopが「伝票ヘッダー<上部>」セクション内ならば(3番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1) + S_LISTSECTION_HEIGHT(2)) 'topを調整する
            Return 3
        ElseIf sngTop >= (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1)) Then
            '指定のtopが「グループヘッダー」セクション内ならば(2番目)
            sngTop = sngTop - (S_LISTSECTION_HEIGHT(0) + S_LISTSECTION_HEIGHT(1)) 'topを調整する
            ' When a section has height 0, a top on its boundary goes to the later section because
            ' later sections are tested first. E.g. with heights 10 and 0, a top of 10 returns 2,
            ' not 1.
            Return 2
        ElseIf sngTop >= S_LISTSECTION_HEIGHT(0) Then
            '指定のtopが「伝票ヘッダー」セクション内ならば(1番目)
            sngTop -= S_LISTSECTION_HEIGHT(0) 'topを調整する
            Return 1
        Else
            ' No adjustment is made for section 0, since a top there is already measured from the
            ' list top.
            Return 0
        End If

    End Function

    ''' <summary>
    ''' 帳票レイアウト設定画面・・指定のtopが含まれるセクション内のtopを取得
    ''' </summary>
    ''' <param name="intSection"></param>
    ''' <param name="sngTop"></param>
    ''' <returns>調整後のtop</returns>
    ''' <remarks></remarks>
    Private Function SgetSection(ByVal intSection As Integer, ByVal sngTop As Single) As Single

        ' Inverse of SsetSection: adds the heights of every section before intSection to an
        ' in-section top. E.g. section 2 with heights 10 and 20 and a top of 15 gives 45, and
        ' SsetSection maps 45 back to section 2 and 15 when section 2 is taller than 15. For zero
        ' or negative intSection the top is returned unchanged.
        Dim sngTempTop As Single = sngTop
        Dim i As Integer

        If 0 < intSection Then
            For i = 0 To intSection - 1
                sngTempTop += S_LISTSECTION_HEIGHT(i)
            Next
        End If

        Return sngTempTop

    End Function

    ''' <summary>
    ''' Returns False as soon as any non-deleted row whose PD_IMAGEDATA_SIKI text contains "複行" lies
    ''' in a section other than 7. Otherwise it returns True, including when the table is empty or
    ''' no row carries that text.
    ''' </summary>
    Private Function SlinesTotalCheck() As Boolean

        Dim stTemp As String

        For Each row As DataRow In S_DATATABLE_FORMAT.Rows

            If CBool(row("CtlDelete")) = True Then Continue For

            stTemp = row(PD_IMAGEDATA_SIKI).ToString
            If stTemp = "" Then Continue For

            If stTemp.Contains("複行") = False Then Continue For

            ' The top is passed as a converted expression, so the ByRef adjustment inside
            ' SsetSection lands on a temporary and the row's stored top is not changed; only the
            ' returned section number is used.
            If SsetSection(CSng(row(PD_IMAGEDATA_TOP))) <> 7 Then
                Return False
            End If

        Next

        Return True

    End Function

#End Region

End Class
