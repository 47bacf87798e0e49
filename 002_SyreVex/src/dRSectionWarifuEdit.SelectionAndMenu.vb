' Handles selection, keyboard nudging and the context menu for layout items drawn as PowerPacks
' rectangles on the main picture box. Each rectangle's numeric Tag indexes S_PRINTIMAGE, a Solid
' border marks it as selected and a Dot border as not selected, and locked entries are skipped by
' both dragging and nudging. A left-button press clears the selection and the Mark/Move overlays.
' Dragging grows the selection by overlap with a rubber-band rectangle and adds a transparent Move
' overlay for each newly selected item, and release repaints and frees the cursor clip. Arrow keys
' shift the selected entries' stored positions and draw a dashed preview, and right-click menu
' items route their Tag text to S_FUNCTION_RET.
Imports System.Windows.Forms
Imports System.Math

Partial Public Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

    '============================================================
    '   印刷イメージを定義
    '============================================================

    Private Sub dRSectionWarifuEdit_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        Dim S_POS As Single = 0
        Dim S_SELECT As Boolean = False
        '========================================
        '   ＣＴＲＬ，ＳＨＩＦＴキーの数値変更
        '========================================
        Dim P_ID As Integer = 0
        Dim P_ADX As Integer = 0
        Dim P_ADY As Integer = 0

        ' Step size for one key press: Shift gives 0.1, Ctrl gives 10, otherwise 1. Only a lone
        ' modifier counts, so Ctrl+Shift falls to the default of 1.
        Select Case e.Modifiers
            Case Keys.Shift : S_POS = 0.1
            Case Keys.Control : S_POS = 10
            Case Else : S_POS = 1
        End Select
        For Each P_CTL As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
            If TypeOf P_CTL Is PowerPacks.RectangleShape Then
                With DirectCast(P_CTL, PowerPacks.RectangleShape)
                    If Not P_CTL.Tag Is Nothing Then
                        If IsNumeric(P_CTL.Tag.ToString) Then
                            If P_CTL.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid Then
                                S_SELECT = True
                                Exit For
                            End If
                        End If
                    End If
                End With
            End If
        Next
        Debug.Print("FormPreviewKeyDown")

        Select Case e.KeyCode
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right

                '移動する座標を準備します
                Dim P_MOVETOP As Integer = 2147483646
                ' Together with P_MOVETOP, starts one below Integer.MaxValue so the first measured
                ' shape's edge always replaces it. If it still holds this value later, no shape
                ' was measured and the preview is skipped.
                Dim P_MOVELEFT As Integer = 2147483646
                Dim P_MOVEBOTTOM As Integer = 0
                Dim P_MOVERIGHT As Integer = 0
                ' Comma-joined names of the selected, unlocked shapes. It is built with a leading
                ' comma, which is stripped once the list is complete.
                Dim P_STACK As String = Nothing

                For Each P_CTL As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                    If TypeOf P_CTL Is PowerPacks.RectangleShape Then
                        With DirectCast(P_CTL, PowerPacks.RectangleShape)

                            If Not P_CTL.Tag Is Nothing Then
                                If IsNumeric(P_CTL.Tag.ToString) Then
                                    ' Tag holds this item's index into S_PRINTIMAGE.
                                    P_ID = CInt(P_CTL.Tag)
                                    'ロックされている場合は移動しません
                                    If S_PRINTIMAGE(P_ID).sLOCK Then
                                        ' Locked items never enter the list, so their stored
                                        ' coordinates stay untouched.
                                        GoTo NEXT_SHAPE
                                    End If
                                    If P_CTL.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid Then
                                        P_STACK = P_STACK & "," & P_CTL.Name.ToString
                                    End If
                                End If
                            End If
                        End With
NEXT_SHAPE:
                    End If
                Next
                '選択されているものがない場合は処理中止
                If P_STACK <> Nothing Then
                    ' Drops the leading comma; for example ",R1,R3" becomes "R1,R3" and splits
                    ' into two names.
                    P_STACK = P_STACK.Substring(1)
                    '選択されているものを座標に置き換えます
                    Dim P_NAME() As String = P_STACK.Split(",")

                    '選択された中で一番左上の座標をみつけ矢印キーで指定されたミリ分動かしたもとの座標を求めます。
                    For P_CNT As Integer = 0 To P_NAME.Length - 1
                        ' Each name is matched back to its shape, unnamed shapes are skipped, and
                        ' the search stops at the first match.
                        For Each P_CTL As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                            If P_CTL.Name Is Nothing Then GoTo NEXT_SHAPE2
                            If P_CTL.Name = P_NAME(P_CNT) Then
                                With DirectCast(P_CTL, PowerPacks.RectangleShape)
                                    P_ID = CInt(P_CTL.Tag)
                                    ' S_NAM is the overlay name that is looked up just below.
                                    S_NAM = "Move" + (P_CTL.Name).ToString
                                    With S_PRINTIMAGE(P_ID)
                                        ' Only the stored entry moves, not the shape on screen.
                                        ' Left and Up clamp at 0, so Ctrl+Left on a left of 5
                                        ' gives -5 and is set to 0, while Right and Down have no
                                        ' upper bound.
                                        Select Case e.KeyCode
                                            Case Keys.Left
                                                .sRECTLEFT -= S_POS
                                                If .sRECTLEFT < 0 Then .sRECTLEFT = 0
                                            Case Keys.Right
                                                .sRECTLEFT += S_POS
                                            Case Keys.Up
                                                .sRECTTOP -= S_POS
                                                If .sRECTTOP < 0 Then .sRECTTOP = 0
                                            Case Keys.Down
                                                .sRECTTOP += S_POS
                                        End Select
                                    End With
                                    ' Builds the on-screen bounding box of all moved shapes as the
                                    ' smallest top and left and the largest bottom and right. It
                                    ' uses the shapes' current pixel positions, which this handler
                                    ' does not change.
                                    If P_MOVETOP > .Top Then P_MOVETOP = .Top
                                    If P_MOVELEFT > .Left Then P_MOVELEFT = .Left
                                    If P_MOVEBOTTOM < .Bottom Then P_MOVEBOTTOM = .Bottom
                                    If P_MOVERIGHT < .Right Then P_MOVERIGHT = .Right
                                End With

                                ' Hides this item's Move overlay. When no such control exists, the
                                ' lookup yields Nothing and the exception from setting Visible is
                                ' swallowed, so items without an overlay are passed over.
                                Try
                                    With CType(S_MAINPICTUREBOX.Controls(S_NAM), PictureBox)
                                        .Visible = False
                                    End With
                                Catch ex As Exception
                                End Try
                                Exit For
                            End If

NEXT_SHAPE2:
                        Next
                    Next

                    '最後に上下左右のキーの数値を再セットします
                    Select Case e.KeyCode
                        ' S_MOV is a running offset kept across presses and shared by both axes,
                        ' so horizontal and vertical presses add into the same total; for example,
                        ' two plain Right presses starting from 0 give 2.
                        Case Keys.Left : S_MOV -= S_POS
                        Case Keys.Right : S_MOV += S_POS
                        Case Keys.Up : S_MOV -= S_POS
                        Case Keys.Down : S_MOV += S_POS
                    End Select

                    Dim cpen As Pen
                    cpen = New Pen(Brushes.Black, 0.5F)
                    cpen.DashStyle = Drawing2D.DashStyle.Dash
                    Dim selectedRect As Rectangle = New Rectangle()
                    ' Repaints first so that any earlier preview rectangle drawn with
                    ' CreateGraphics is wiped before the new one is drawn.
                    S_MAINPICTUREBOX.Refresh()

                    ' Releases the pen before leaving when no bounds were gathered.
                    If P_MOVETOP = 2147483646 OrElse P_MOVELEFT = 2147483646 Then cpen.Dispose() : Exit Sub

                    '幅、高さの設定
                    P_MOVERIGHT -= P_MOVELEFT
                    ' After these two subtractions, P_MOVERIGHT and P_MOVEBOTTOM hold width and
                    ' height rather than edges.
                    P_MOVEBOTTOM -= P_MOVETOP
                    '矢印キーで指定された数値分を動かします
                    Select Case e.KeyCode
                        Case Keys.Left, Keys.Right
                            ' The accumulated S_MOV is divided by PD_PIXELSMM_X and rounded to
                            ' shift the box's left edge, which is then held at the left margin.
                            ' The vertical case does the same with the Y factor and the top
                            ' margin.
                            P_MOVELEFT += CInt(S_MOV / PD_PIXELSMM_X)
                            If P_MOVELEFT < S_PAPERMARGIN_LEFT_P Then P_MOVELEFT = S_PAPERMARGIN_LEFT_P
                        Case Else
                            P_MOVETOP += CInt(S_MOV / PD_PIXELSMM_Y)
                            If P_MOVETOP < S_PAPERMARGIN_TOP_P Then P_MOVETOP = S_PAPERMARGIN_TOP_P
                    End Select

                    ' Resets the rectangle and then fills it from the computed box.
                    selectedRect = Nothing
                    selectedRect.X = P_MOVELEFT
                    selectedRect.Y = P_MOVETOP
                    selectedRect.Width = P_MOVERIGHT
                    selectedRect.Height = P_MOVEBOTTOM
                    ' Draws straight onto the picture box, so the dashed box lasts only until the
                    ' next Refresh.
                    Dim g = S_MAINPICTUREBOX.CreateGraphics()
                    g.DrawRectangle(cpen, selectedRect)
                    g.Dispose()
                    cpen.Dispose()
                    ' Marks the layout as edited.
                    S_EDITCHECK = True
                End If
        End Select
        ' Set for every key, so arrow keys reach the form's key handling instead of moving focus
        ' between controls.
        e.IsInputKey = True
    End Sub
    '=========================================================
    '
    '   エリア操作
    '
    '=========================================================
    Private Sub MAINPANEL_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim IB As Integer = 0
        Dim IX As Integer = 0
        Dim POS As New Point
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left

                S_ORIGINALSIZE = New Size(e.X, e.Y)

                POS = Cursor.Position
                With S_MAINPICTUREBOX
                    ' Start and end both begin at the cursor in picture-box client coordinates, so
                    ' the first MouseMove measures the drag from this point.
                    S_MAINPANELSTART = New Point(.PointToClient(POS).X, .PointToClient(POS).Y)
                    S_MAINPANELEND = New Point(.PointToClient(POS).X, .PointToClient(POS).Y)
                End With

                ' Holding only Ctrl keeps the current selection, so a drag adds to it. Any other
                ' modifier state starts a fresh selection.
                If Control.ModifierKeys <> Keys.Control Then
                    Dim S_STR As String = Nothing
                    '選択されているものをすべてはずす
                    For Each P_CTL As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                        If TypeOf P_CTL Is PowerPacks.RectangleShape Then
                            With DirectCast(P_CTL, PowerPacks.RectangleShape)
                                If Not P_CTL.Tag Is Nothing Then
                                    If IsNumeric(P_CTL.Tag.ToString) Then
                                        If P_CTL.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid Then
                                            S_STR = S_STR & "," & P_CTL.Name.ToString
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Next
                    ' Deselection switches Solid borders to Dot, and items of data type 7 also get
                    ' a transparent border.
                    If S_STR <> Nothing Then
                        S_STR = S_STR.Substring(1)
                        Dim buf As String() = S_STR.Split(",")
                        For IB = 0 To buf.Length - 1
                            For Each P_CTL As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                                If Not P_CTL.Name Is Nothing Then
                                    If P_CTL.Name.ToString = buf(IB) Then
                                        With DirectCast(P_CTL, PowerPacks.RectangleShape)
                                            .BorderStyle = System.Drawing.Drawing2D.DashStyle.Dot
                                            If S_PRINTIMAGE(CInt(P_CTL.Tag)).sDATATYPE = 7 Then
                                                DirectCast(P_CTL, PowerPacks.RectangleShape).BorderColor = Color.Transparent
                                            End If
                                        End With
                                        Exit For
                                    End If
                                End If
                            Next
                        Next
                    End If

                    S_STR = Nothing
                    ' Names are gathered first and disposed afterwards, because disposing a child
                    ' removes it from the Controls collection being enumerated.
                    For Each P_CTL As Control In S_MAINPICTUREBOX.Controls
                        ' In VB, comparing a string to Nothing also matches an empty string, so
                        ' unnamed controls are skipped.
                        If P_CTL.Name.ToString = Nothing Then GoTo NEXT_CTL
                        ' PadRight(4) lets names shorter than four characters reach Substring
                        ' without an exception. Only overlays whose names start with Mark or Move
                        ' are removed.
                        Select Case P_CTL.Name.PadRight(4).Substring(0, 4)
                            Case "Mark", "Move"
                                S_STR = S_STR & "," & P_CTL.Name.ToString
                        End Select
NEXT_CTL:
                    Next
                    If S_STR <> Nothing Then
                        S_STR = S_STR.Substring(1)
                        Dim buf As String() = S_STR.Split(",")
                        For IB = 0 To buf.Length - 1
                            S_MAINPICTUREBOX.Controls(buf(IB)).Dispose()
                        Next
                        S_MAINPICTUREBOX.Refresh()
                    End If
                    ' While dragging, confines the cursor to the client area inside an 18-pixel
                    ' offset below the menu bar and clear of both scroll bars. A left-button
                    ' MouseUp clears the clip.
                    Cursor.Clip = Me.RectangleToScreen(New Rectangle(18, 18 + SystemInformation.MenuHeight, Me.ClientSize.Width - 18 - SystemInformation.VerticalScrollBarWidth, Me.ClientSize.Height - 18 - SystemInformation.MenuHeight - SystemInformation.HorizontalScrollBarHeight))
                End If
        End Select
    End Sub

    Private Sub MAINPANEL_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim IB As Integer = 0
        Dim IX As Integer = 0
        Dim IC As Integer = 0
        Dim L_X1 As Integer = 0
        Dim L_X2 As Integer = 0
        Dim L_X3 As Integer = 0
        Dim L_X4 As Integer = 0
        Dim POS As New Point

        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                ' A new Graphics and pen are created on each move and disposed at the end of the
                ' handler.
                Dim g = S_MAINPICTUREBOX.CreateGraphics()
                Dim cpen As Pen
                cpen = New Pen(Color.Blue, 0.2F)
                cpen.DashStyle = Drawing2D.DashStyle.Dash

                POS = Cursor.Position
                Dim pb As PictureBox = S_MAINPICTUREBOX
                ' Only the end point follows the cursor; the start stays where the button was
                ' pressed.
                S_MAINPANELEND = New Point(pb.PointToClient(POS).X, pb.PointToClient(POS).Y)

                ' Normalises the drag into left (L_X1), top (L_X2), width (L_X3) and height
                ' (L_X4), so dragging up or left still draws. For example, start (50,50) and end
                ' (10,30) give 10, 30, 40 and 20.
                If S_MAINPANELSTART.X < S_MAINPANELEND.X Then
                    L_X1 = S_MAINPANELSTART.X
                    L_X3 = S_MAINPANELEND.X - S_MAINPANELSTART.X
                Else
                    L_X1 = S_MAINPANELEND.X
                    L_X3 = S_MAINPANELSTART.X - S_MAINPANELEND.X
                End If
                If S_MAINPANELSTART.Y < S_MAINPANELEND.Y Then
                    L_X2 = S_MAINPANELSTART.Y
                    L_X4 = S_MAINPANELEND.Y - S_MAINPANELSTART.Y
                Else
                    L_X2 = S_MAINPANELEND.Y
                    L_X4 = S_MAINPANELSTART.Y - S_MAINPANELEND.Y
                End If

                Dim P_ID As Integer = 0
                Dim P_CY1 As Integer = 0
                Dim P_CY2 As Integer = 0
                Dim P_CX1 As Integer = 0
                Dim P_CX2 As Integer = 0
                Dim P_NAM As String = Nothing

                For Each P_CTL As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                    If TypeOf P_CTL Is PowerPacks.RectangleShape Then
                        With DirectCast(P_CTL, PowerPacks.RectangleShape)

                            If Not P_CTL.Tag Is Nothing Then
                                If IsNumeric(P_CTL.Tag.ToString) Then
                                    P_ID = CInt(P_CTL.Tag.ToString)
                                    'ロックされている場合は選択できません
                                    If S_PRINTIMAGE(P_ID).sLOCK Then
                                        GoTo NEXT_SHAPE
                                    End If
                                    ' Only shapes that are not yet selected are tested, so each
                                    ' shape gets one overlay per selection, and shrinking the drag
                                    ' never deselects.
                                    If .BorderStyle <> Drawing2D.DashStyle.Solid Then
                                        P_CY1 = .Top
                                        P_CY2 = .Top + .Height
                                        P_CX1 = .Left
                                        P_CX2 = .Left + .Width
                                        ' Overlap test: each OrElse pair compares an edge with the
                                        ' nearer drag bound, so any shape touching the dragged
                                        ' area is picked, not only shapes wholly inside it. For
                                        ' example, with a drag from (10,10) to (50,50), a shape
                                        ' with top 40, bottom 80, left 0 and right 20 passes all
                                        ' four checks.
                                        If (P_CY1 <= S_MAINPANELEND.Y OrElse P_CY1 <= S_MAINPANELSTART.Y) AndAlso _
                                            (P_CY2 >= S_MAINPANELEND.Y OrElse P_CY2 >= S_MAINPANELSTART.Y) AndAlso _
                                            (P_CX1 <= S_MAINPANELEND.X OrElse P_CX1 <= S_MAINPANELSTART.X) AndAlso _
                                            (P_CX2 >= S_MAINPANELEND.X OrElse P_CX2 >= S_MAINPANELSTART.X) Then
                                            P_NAM = P_NAM & "," & P_CTL.Name.ToString
                                        End If
                                    End If
                                End If
                            End If
NEXT_SHAPE:
                        End With
                    End If
                Next

                If P_NAM <> Nothing Then
                    P_NAM = P_NAM.Substring(1)
                    Dim buf As String() = P_NAM.Split(",")
                    For IC = 0 To buf.Length - 1
                        For Each P_CTL As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                            If Not P_CTL.Name Is Nothing Then
                                If P_CTL.Name = buf(IC) Then
                                    With DirectCast(P_CTL, PowerPacks.RectangleShape)
                                        P_ID = CInt(P_CTL.Tag)
                                        ' A Solid border marks the item as selected for the other
                                        ' handlers.
                                        P_CTL.BorderStyle = Drawing2D.DashStyle.Solid
                                        Dim P_PICTUREBOX As PictureBox
                                        ' A transparent overlay named Move plus the shape name is
                                        ' placed over the shape, so ctl_MouseDown and ctl_MouseUp
                                        ' receive clicks on it.
                                        P_PICTUREBOX = New PictureBox
                                        P_PICTUREBOX.Name = "Move" + .Name
                                        P_PICTUREBOX.Size = .Size
                                        P_PICTUREBOX.Location = .Location
                                        ' Data type 7 with graphic type 0 grows by 1 pixel on each
                                        ' side, other type 7 graphics keep the shape's bounds, and
                                        ' all other types shrink 1 pixel inside it.
                                        Select Case S_PRINTIMAGE(P_ID).sDATATYPE
                                            Case 7
                                                Select Case S_PRINTIMAGE(P_ID).sGRAPHICTYPE
                                                    Case 0 : P_PICTUREBOX.Left -= 1 : P_PICTUREBOX.Top -= 1 : P_PICTUREBOX.Width += 2 : P_PICTUREBOX.Height += 2
                                                    Case Else : P_PICTUREBOX.Left -= 0 : P_PICTUREBOX.Top -= 0 : P_PICTUREBOX.Width -= 0 : P_PICTUREBOX.Height -= 0
                                                End Select
                                            Case Else : P_PICTUREBOX.Left += 1 : P_PICTUREBOX.Top += 1 : P_PICTUREBOX.Width -= 2 : P_PICTUREBOX.Height -= 2
                                        End Select
                                        P_PICTUREBOX.BackColor = Color.Transparent
                                        P_PICTUREBOX.Parent = S_MAINPICTUREBOX
                                        AddHandler P_PICTUREBOX.MouseDown, AddressOf ctl_MouseDown
                                        AddHandler P_PICTUREBOX.MouseUp, AddressOf ctl_MouseUp
                                        P_PICTUREBOX.BringToFront()
                                    End With
                                    Exit For
                                End If
                            End If
                        Next
                    Next
                End If

                ' Refresh clears the previous rubber band; the Graphics created before the refresh
                ' then draws the current one.
                S_MAINPICTUREBOX.Refresh()

                '選択範囲の長方形をイメージ上に書き上げる
                g.DrawRectangle(cpen, L_X1, L_X2, L_X3, L_X4)
                g.Dispose()
                cpen.Dispose()

        End Select
    End Sub

    Private Sub MAINPANEL_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                ' The repaint removes the rubber band, and clearing Cursor.Clip frees the cursor
                ' that MouseDown confined.
                S_MAINPICTUREBOX.Refresh()
                Cursor.Clip = Nothing
            Case System.Windows.Forms.MouseButtons.Right
                ' The right button opens the context menu at the cursor, and its items reach
                ' fncMenu_Click.
                popMenu.Show(Cursor.Position)
        End Select
    End Sub

    Public Sub fncMenu_Click(Sender As Object, eventArgs As EventArgs)
        ' The menu item's Tag text selects the action. A Tag that matches no case does nothing.
        S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub

    '==========================================================
    '    機能処理
    '==========================================================
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        ' Any error raised by a handler is caught below and shown in a message box instead of
        ' propagating to the menu event.
        On Error GoTo Err_Renamed

        ' Nothing, or text that matches no case, falls through to Exit Sub without effect.
        Select Case strRetSyori
            Case "ItemAdd" : S_RET_ITEMADD()          '項目の追加
            Case "Font" : S_RET_FONT()                'フォント
            Case "FontWidth" : S_RET_FONTWIDTH()      '文字詰め
            Case "Positioning" : S_RET_POSITIONING()  '位置決め

            Case "AlignTop" : S_RET_ALIGNTOP()        '上揃え
            Case "AlignBottom" : S_RET_ALIGNBOTTOM()  '下揃え
            Case "AlignUpDown" : S_RET_ALIGNUPDOWN()  '上下中央揃え
            Case "AlignLeft" : S_RET_ALIGNLEFT()      '左揃え
            Case "AlignRight" : S_RET_ALIGNRIGHT()    '右揃え
            Case "AlignLeftRight" : S_RET_ALIGNLEFTRIGHT() '左右中央揃え

            Case "Rear" : S_RET_REAR()                '背面へ
            Case "Delete" : S_RET_DELETE()            '削除
            Case "LabelEdit" : S_RET_LABELEDIT()      '文章修正

            Case "ImageAdd" : S_RET_IMAGEADD()          '画像項目の追加
            Case "ImageSetting" : S_RET_IMAGESETTING()  '画像項目の設定

            Case "Save" : S_RET_SAVE()                '保存
            Case "Close"
                ' Dispose follows Close to release the form's resources.
                Close()
                Dispose()
        End Select
        ' Keeps normal completion from running into the error handler.
        Exit Sub
Err_Renamed:
        MsgBox("FUNCTION-ERR:" + Err.Description)
    End Sub
End Class
