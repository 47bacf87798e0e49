' Lets the user select, move and zoom print items on this form's layout canvas. Each print item is
' a rectangle shape whose numeric Tag indexes S_PRINTIMAGE. A Solid border is the selection flag
' that the key, mouse and menu handlers all test, and a Dot border means unselected. Mouse down
' selects a shape (Ctrl keeps the others) and lays a transparent "Move" picture box over it;
' dragging S_SHAPEMOVE and releasing shifts every selected unlocked shape and writes its position
' back into S_PRINTIMAGE. Arrow keys change the stored positions and draw a dashed preview, Ctrl
' with plus or minus zooms, and the context menu enables its items by what is selected.
Imports System.Drawing.Drawing2D

Partial Public Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

#Region "キー操作移動"
    ''' <summary>
    ''' Wired to each print shape in picBox_ControlAdded. It works on the selected items (numeric
    ''' Tag, Solid border): arrows nudge the stored positions, Ctrl+Subtract and Ctrl+Add zoom, and
    ''' Delete removes items through S_RET_DELETE. Setting IsInputKey at the end lets arrow and
    ''' Delete keys reach the key events instead of moving focus. The paths that Exit Sub early skip
    ''' that step.
    ''' </summary>
    Private Sub picImg_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)

        Dim sWork As Single = 0             '移動量
        Dim bSet As Boolean = False         '項目有り
        Dim sGetNo As Integer = 0           '配列番号
        Dim [sTop] As Integer = 0             '上余白
        Dim sLeft As Integer = 0            '左余白

        '移動モード分岐
        Select Case e.Modifiers
            ' Step size: Shift gives 0.1, Ctrl gives 10 and no modifier gives 1. Modifiers is
            ' compared as a whole, so Shift+Ctrl or Alt falls to Else and moves by 1.
            Case Keys.Shift
                sWork = 0.1
            Case Keys.Control
                sWork = 10
            Case Else
                sWork = 1
        End Select

        '項目存在有無
        '移動チェック
        For Each shp_Inp As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
            ' This pass only sets bSet, the flag Delete needs. It becomes true once any rectangle
            ' with a numeric Tag is selected, whether locked or not.
            If Not TypeOf shp_Inp Is PowerPacks.RectangleShape Then

            Else
                '印刷項目
                Dim shp_InpP As PowerPacks.RectangleShape = CType(shp_Inp, PowerPacks.RectangleShape)
                If shp_InpP.Tag Is Nothing Then Continue For
                If Not IsNumeric(shp_InpP.Tag.ToString) Then Continue For
                If shp_InpP.BorderStyle <> DashStyle.Solid Then Continue For                             '移動可能項目（選択実線状態）
                bSet = True
                Exit For
            End If
        Next

        Debug.Print("CtlPreviewKeyDown")

        '移動モード分岐
        Select Case e.KeyCode
            Case Keys.Subtract
                '縮小
                If e.Modifiers <> Keys.Control Then
                    Exit Sub
                End If
                ' Zoom out halves S_RATE only while it is above 0.25, so 0.5 becomes 0.25 and then
                ' nothing changes. The three calls redraw the paper, rescale the shapes and
                ' repaint, in that order.
                If S_RATE > 0.25 Then
                    S_RATE *= 0.5
                    S_PAPERDISPLAY()
                    S_RET_SHPRESIZE()
                    S_RET_PICPRINT()
                End If
            Case Keys.Add
                '拡大
                If e.Modifiers <> Keys.Control Then
                    Exit Sub
                End If
                ' Zoom in doubles S_RATE only while it is below 4, so 2 to 4 is the last step.
                If S_RATE < 4 Then
                    S_RATE *= 2
                    S_PAPERDISPLAY()
                    S_RET_SHPRESIZE()
                    S_RET_PICPRINT()
                End If
            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down

                ' Sentinels for the bounding box of the moved shapes: the top-left starts very
                ' high and the bottom-right starts at 0, so the first shape sets them. A top-left
                ' still at the sentinel after the loop means no shape was handled.
                Dim SGL_PWSY As Integer = 2147483646
                Dim SGL_PWSX As Integer = 2147483646
                Dim SGL_PWEY As Integer = 0
                Dim SGL_PWEX As Integer = 0

                For Each shp_Inp As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                    If Not TypeOf shp_Inp Is PowerPacks.RectangleShape Then

                    Else
                        '印刷項目
                        Dim shp_InpP As PowerPacks.RectangleShape = CType(shp_Inp, PowerPacks.RectangleShape)
                        If shp_InpP.Tag Is Nothing Then Continue For
                        If Not IsNumeric(shp_InpP.Tag.ToString) Then Continue For
                        If shp_InpP.BorderStyle <> DashStyle.Solid Then Continue For                             '移動可能項目（選択実線状態）
                        sGetNo = shp_InpP.Tag
                        With S_PRINTIMAGE(sGetNo)
                            ' Locked items are skipped before the bounding-box update below, so
                            ' they neither move nor widen the outline.
                            If .sLOCK = True Then Continue For                                                   'ロックされていたらだめ
                            Select Case e.KeyCode
                                ' Only the stored S_PRINTIMAGE position changes here; the shape's
                                ' own Location is not touched in this method. Left and up clamp at
                                ' 0, while right and down have no upper limit here.
                                Case Keys.Left
                                    '左を押したとき
                                    .sRECTLEFT = .sRECTLEFT - sWork
                                    If .sRECTLEFT < 0 Then .sRECTLEFT = 0
                                Case Keys.Right
                                    '右を押したとき
                                    .sRECTLEFT = .sRECTLEFT + sWork
                                Case Keys.Up
                                    '上を押したとき
                                    .sRECTTOP = .sRECTTOP - sWork
                                    If .sRECTTOP < 0 Then .sRECTTOP = 0
                                Case Keys.Down
                                    '下を押したとき
                                    .sRECTTOP = .sRECTTOP + sWork
                            End Select
                        End With

                        ' The box uses the shapes' current pixel bounds, so the preview starts
                        ' from where they are drawn now.
                        If SGL_PWSY > shp_InpP.Top Then
                            SGL_PWSY = shp_InpP.Top
                        End If
                        If SGL_PWSX > shp_InpP.Left Then
                            SGL_PWSX = shp_InpP.Left
                        End If
                        If SGL_PWEY < shp_InpP.Bottom Then
                            SGL_PWEY = shp_InpP.Bottom
                        End If
                        If SGL_PWEX < shp_InpP.Right Then
                            SGL_PWEX = shp_InpP.Right
                        End If

                        shp_InpP = Nothing
                        '位置移動
                        Try
                            ' Hides the picture box named by S_NAM inside the main canvas. Any
                            ' exception, such as when no control has that name, is swallowed so
                            ' the key handling goes on.
                            Dim dmyPic As PictureBox = CType(S_MAINPICTUREBOX.Controls(S_NAM), PictureBox)
                            dmyPic.Visible = False
                            dmyPic = Nothing
                        Catch ex As Exception

                        End Try
                    End If
                Next

                Dim map As New System.Drawing.Pen(System.Drawing.Brushes.Black, 0.5F) ' 破線を描く
                map.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

                Dim rect As New Rectangle

                ' Refresh repaints the canvas and wipes the outline drawn by the previous key
                ' press before the new one is drawn.
                S_MAINPICTUREBOX.Refresh()

                ' With no unlocked selected shape there is nothing to preview, so the pen is
                ' disposed and the method leaves without setting IsInputKey.
                If SGL_PWSY = 2147483646 OrElse
                   SGL_PWSX = 2147483646 Then
                    map.Dispose()
                    Exit Sub
                End If

                ' S_MOV keeps a running total of steps across key presses. Both axes add into this
                ' one total, and whichever axis the current key moves receives it below.
                Select Case e.KeyCode
                    Case Keys.Left
                        '左を押したとき
                        S_MOV -= sWork
                    Case Keys.Right
                        '右を押したとき
                        S_MOV += sWork
                    Case Keys.Up
                        '上を押したとき
                        S_MOV -= sWork
                    Case Keys.Down
                        '下を押したとき
                        S_MOV += sWork
                End Select

                ' Turns the right and bottom edges into width and height, e.g. left 40 and right
                ' 100 give width 60, before the left or top is shifted.
                SGL_PWEX -= SGL_PWSX
                SGL_PWEY -= SGL_PWSY
                Select Case e.KeyCode
                    Case Keys.Left, Keys.Right
                        ' The total offset is divided by PD_PIXELSMM_X to get pixels and rounded
                        ' by CInt, which rounds halves to even (2.5 gives 2, 3.5 gives 4). The
                        ' outline is then kept no further left than S_PAPERMARGIN_LEFT_P.
                        SGL_PWSX += CInt(S_MOV / BasConst.PD_PIXELSMM_X)
                        If SGL_PWSX < S_PAPERMARGIN_LEFT_P Then
                            SGL_PWSX = S_PAPERMARGIN_LEFT_P
                        End If
                    Case Else
                        SGL_PWSY += CInt(S_MOV / BasConst.PD_PIXELSMM_Y)
                        If SGL_PWSY < S_PAPERMARGIN_TOP_P Then
                            SGL_PWSY = S_PAPERMARGIN_TOP_P
                        End If
                End Select

                rect = New Rectangle
                rect.X = SGL_PWSX
                rect.Y = SGL_PWSY
                rect.Width = SGL_PWEX
                rect.Height = SGL_PWEY

                ' The dashed outline is drawn straight onto the canvas, so it is not kept; the
                ' next Refresh or repaint removes it.
                Dim myGraph As Graphics = S_MAINPICTUREBOX.CreateGraphics()
                myGraph.DrawRectangle(map, rect)
                myGraph.Dispose()
                map.Dispose()

                ' Marks the layout as edited.
                S_EDITCHECK = True ' 変更あり
            Case Keys.Delete
                ' Delete acts only when the first pass found a selected item.
                If bSet = True Then S_RET_DELETE()
        End Select
        e.IsInputKey = True

    End Sub
#End Region

#Region "マウス操作移動"
    ''' <summary>
    ''' A left click selects the clicked shape. Without Ctrl it first deselects every other shape
    ''' and disposes the other Move and Mark overlays; with Ctrl the current selection is kept,
    ''' giving multi-select. Unless the item is locked, it records the grab point and places a
    ''' transparent Move picture box over the shape, with ctl_MouseDown and ctl_MouseUp wired to it.
    ''' </summary>
    Private Sub picImg_MouseDown(sender As Object, e As MouseEventArgs)

        Activate()

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim shpWork As PowerPacks.RectangleShape = CType(sender, PowerPacks.RectangleShape)
            Dim BlnGET As Boolean = False
            Dim CtlGet As PictureBox = Nothing
            Dim TypGet As BasConst.PC_PRINTIMAGE_CONTEXT = Nothing
            Dim shpSize As Size = New Size(S_MARKWIDTH, S_MARKHEIGHT)
            Dim clrObj As Color = Color.Red
            ' Tag is converted implicitly to the S_PRINTIMAGE index.
            Dim sGetNo As Integer = shpWork.Tag
            Dim movName As String = Nothing
            Dim conName As String = Nothing
            Dim dataName As String = Nothing
            Dim cname() As String

            '選択マウス位置を取得
            Dim shpPos As Point = Cursor.Position
            ' S_MOUSEDOWN remembers which shape was pressed; picImg_MouseUp clears it.
            S_MOUSEDOWN = shpWork.Name

            If Control.ModifierKeys = Keys.Control Then

            Else
                For Each shp_Inp As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                    ' Every other shape with a numeric Tag is set to Dot, which deselects it.
                    ' Image items (type 7) also get a transparent border.
                    If S_MOUSEDOWN <> shp_Inp.Name Then
                        Dim shp_InpP As PowerPacks.RectangleShape = CType(shp_Inp, PowerPacks.RectangleShape)
                        If shp_InpP.Tag Is Nothing Then Continue For
                        If Not IsNumeric(shp_InpP.Tag.ToString) Then Continue For                                      '印刷項目
                        shp_InpP.BorderStyle = Drawing2D.DashStyle.Dot
                        If S_PRINTIMAGE(shp_InpP.Tag).sDATATYPE = 7 Then shp_InpP.BorderColor = Color.Transparent
                        shp_InpP = Nothing
                    End If
                Next
                movName = "Move" + S_MOUSEDOWN

                For Each ctl_Del As Control In S_MAINPICTUREBOX.Controls
                    ' The clicked shape's own Move overlay is kept. In VB a string compared with
                    ' Nothing counts as equal when it is empty, so unnamed controls are skipped.
                    If movName = ctl_Del.Name Then

                    ElseIf ctl_Del.Name.ToString = Nothing Then

                    Else
                        '選択項目以外の移動用・マーク用コントロールをカット
                        conName = ctl_Del.Name.PadRight(4).Substring(0, 4)
                        Select Case conName
                            Case "Move"
                                dataName += "," + ctl_Del.Name.ToString
                            Case "Mark"
                                dataName += "," + ctl_Del.Name.ToString
                            Case Else

                        End Select
                    End If
                Next

                ' Names are gathered first and disposed afterwards, because disposing a child
                ' removes it from the Controls collection being enumerated. The list starts with a
                ' comma that Substring(1) drops, e.g. ",MoveA,Mark3" becomes "MoveA,Mark3".
                If dataName <> Nothing Then
                    dataName = dataName.Substring(1)
                    cname = dataName.Split(","c)
                    For kj As Integer = 0 To cname.Length - 1
                        S_MAINPICTUREBOX.Controls(cname(kj)).Dispose()
                    Next
                End If
            End If
            'マウスと接点がある項目を選択実線とする
            shpWork.BorderStyle = DashStyle.Solid
            'ロックがかかっていたお仕舞い
            If S_PRINTIMAGE(sGetNo).sLOCK = True Then Exit Sub
            '選択項目が印刷予定画像ならボーダーラインを消す 位置あわせしやすいように
            With shpWork
                If S_PRINTIMAGE(sGetNo).sDATATYPE = 7 Then .BorderColor = Color.Transparent
                ' The grab offset inside the shape goes to S_ORIGINALSIZE and the cursor in canvas
                ' client coordinates goes to S_ORIGINALPOINT. A locked item has already returned
                ' above, Solid but without these values or an overlay.
                S_ORIGINALNAME = .Name
                S_ORIGINALSIZE = New Size(e.X, e.Y)
                S_ORIGINALPOINT = New Point(S_MAINPICTUREBOX.PointToClient(shpPos).X, S_MAINPICTUREBOX.PointToClient(shpPos).Y)

                Dim pix As PictureBox = New PictureBox
                pix.Name = "Move" + .Name
                pix.Size = .Size
                pix.Location = .Location
                ' Overlay sizing: image items with graphic type 0 get an overlay one pixel larger
                ' on every side, so 100×50 at (10,20) becomes 102×52 at (9,19). Other image types
                ' match the shape exactly. All other items are inset one pixel, giving 98×48 at
                ' (11,21) and leaving the shape's edge uncovered.
                Select Case S_PRINTIMAGE(sGetNo).sDATATYPE
                    Case 7
                        Select Case S_PRINTIMAGE(sGetNo).sGRAPHICTYPE
                            Case 0
                                pix.Left = pix.Left - 1
                                pix.Top = pix.Top - 1
                                pix.Width = pix.Width + 2
                                pix.Height = pix.Height + 2
                            Case Else
                                pix.Left = pix.Left
                                pix.Top = pix.Top
                                pix.Width = pix.Width
                                pix.Height = pix.Height
                        End Select
                    Case Else
                        pix.Left = pix.Left + 1
                        pix.Top = pix.Top + 1
                        pix.Width = pix.Width - 2
                        pix.Height = pix.Height - 2
                End Select
                pix.BackColor = Color.Transparent
                Dim TTSTR As String = Nothing
                '項目がラベルかデータか
                Select Case S_PRINTIMAGE(sGetNo).sDATATYPE
                    ' Tooltip prefix: type 0 shows as a label and every other type as a category
                    ' item, followed by the item's text.
                    Case 0
                        TTSTR = "ラベル："
                    Case Else
                        TTSTR = "区分項目："
                End Select
                ToolTip1.SetToolTip(pix, TTSTR + S_PRINTIMAGE(sGetNo).sTEXT)

                ' Adding the overlay to the main canvas and bringing it to the front places it
                ' above the shape.
                pix.Parent = S_MAINPICTUREBOX
                AddHandler pix.MouseDown, AddressOf ctl_MouseDown
                AddHandler pix.MouseUp, AddressOf ctl_MouseUp
                pix.BringToFront()

            End With
        End If
    End Sub

    ''' <summary>
    ''' On the first move after a reset (S_PICIMGSIZE empty), the grab offset inside the box and the
    ''' start cursor in picCps coordinates are stored. Every move then places the box at the cursor
    ''' minus that offset, so the grab point stays under the cursor; a grab at (5,8) with the cursor
    ''' at (120,60) puts the box at (115,52).
    ''' </summary>
    Private Sub S_SHAPEMOVE_MouseMove(sender As Object, e As MouseEventArgs)

        If S_PICIMGSIZE.IsEmpty Then
            S_PICIMGSIZE = New Size(e.X, e.Y)
            S_PICIMGPOINT = New Point(picCps.PointToClient(Cursor.Position).X, picCps.PointToClient(Cursor.Position).Y)
        End If

        With CType(sender, PictureBox)
            .Location = picCps.PointToClient(Cursor.Position) - S_PICIMGSIZE
        End With

    End Sub

    ''' <summary>
    ''' On release, the cursor's distance from the drag start saved by S_SHAPEMOVE_MouseMove is
    ''' applied to every selected unlocked shape and to the Mark boxes of unlocked items. The new
    ''' shape positions are written back to S_PRINTIMAGE. For example, a start of (50,40) and a
    ''' release at (80,35) move everything 30 right and 5 up.
    ''' </summary>
    Private Sub S_SHAPEMOVE_MouseUp(sender As Object, e As MouseEventArgs)
        Dim shpLoc As Point = Nothing
        Dim ptSpace As Point = picCps.PointToClient(Cursor.Position)
        Dim minusX As Integer = ptSpace.X - S_PICIMGPOINT.X
        Dim minusY As Integer = ptSpace.Y - S_PICIMGPOINT.Y
        Dim sGetNo As Integer = 0

        ' The drag box is hidden first, whether or not a drag start was saved.
        S_SHAPEMOVE.Visible = False

        ' An empty start point means no MouseMove stored one. A start at exactly (0,0) also counts
        ' as empty, and then nothing moves.
        If S_PICIMGPOINT.IsEmpty = False Then

            For Each shp_Inp As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                If Not TypeOf shp_Inp Is PowerPacks.RectangleShape Then

                Else
                    '印刷項目
                    Dim shp_InpP As PowerPacks.RectangleShape = CType(shp_Inp, PowerPacks.RectangleShape)
                    If shp_InpP.Tag Is Nothing Then Continue For
                    If Not IsNumeric(shp_InpP.Tag.ToString) Then Continue For                              '印刷項目
                    If shp_InpP.BorderStyle <> DashStyle.Solid Then Continue For                           '移動不可項目

                    sGetNo = shp_InpP.Tag
                    If S_PRINTIMAGE(sGetNo).sLOCK = True Then Continue For                                 'ロックされていたらだめ
                    shpLoc = New Point(shp_InpP.Left + minusX, shp_InpP.Top + minusY)
                    shp_InpP.Location = shpLoc

                    ' Stored position equals pixel coordinate times PD_PIXELSMM minus the paper
                    ' margin. This is the inverse of the units divided by PD_PIXELSMM conversion
                    ' used for the key preview.
                    S_PRINTIMAGE(sGetNo).sRECTTOP = shp_InpP.Top * BasConst.PD_PIXELSMM_Y - S_PAPERMARGIN_TOP
                    S_PRINTIMAGE(sGetNo).sRECTLEFT = shp_InpP.Left * BasConst.PD_PIXELSMM_X - S_PAPERMARGIN_LEFT
                    shp_InpP = Nothing
                End If
            Next

            For Each ctl_Inp As Control In S_MAINPICTUREBOX.Controls
                If Not TypeOf ctl_Inp Is PictureBox Then

                Else
                    Dim pic_Inp As PictureBox = CType(ctl_Inp, PictureBox)

                    If pic_Inp.Name.ToString = Nothing Then
                        Continue For
                    Else
                        ' Mark boxes follow the same offset, and their Tag is the S_PRINTIMAGE
                        ' index used for the lock test. Every other picture box, Move overlays
                        ' included, stays where it is.
                        Select Case pic_Inp.Name.PadRight(4).Substring(0, 4)
                            Case "Mark"
                                sGetNo = pic_Inp.Tag
                                If S_PRINTIMAGE(sGetNo).sLOCK = True Then Continue For                              'ロックされていたらだめ

                                shpLoc = New Point(pic_Inp.Left + minusX, pic_Inp.Top + minusY)
                                pic_Inp.Location = shpLoc
                                pic_Inp.BringToFront()
                                pic_Inp = Nothing
                            Case Else
                                Continue For
                        End Select
                    End If
                End If
            Next
            ' Resetting both to empty makes the next MouseMove record a fresh start.
            S_PICIMGSIZE = Nothing
            S_PICIMGPOINT = Nothing
            S_MAINPICTUREBOX.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Leaving the drag box hides it without moving anything; the saved start point stays until the
    ''' next release.
    ''' </summary>
    Private Sub S_SHAPEMOVE_MouseLeave(sender As Object, e As EventArgs)
        S_SHAPEMOVE.Visible = False
    End Sub

    ''' <summary>
    ''' A left release clears S_MOUSEDOWN when it names a shape still in the container, and it
    ''' releases any cursor clip. A right release opens popMenu at the cursor only when the clicked
    ''' shape is selected (Solid).
    ''' </summary>
    Private Sub picImg_MouseUp(sender As Object, e As MouseEventArgs)
        Dim shName As String = Nothing

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                If S_MOUSEDOWN <> "" Then
                    For kj As Integer = 0 To S_SHAPECONTAINER.Shapes.Count - 1
                        shName = CType(S_SHAPECONTAINER.Shapes.Item(kj), PowerPacks.Shape).Name.ToString
                        If shName = S_MOUSEDOWN Then
                            S_MOUSEDOWN = ""
                            Exit For
                        End If
                    Next
                End If
                Cursor.Clip = Nothing
                Exit Sub

            Case Windows.Forms.MouseButtons.Right
                If CType(sender, PowerPacks.Shape).BorderStyle = Drawing2D.DashStyle.Solid Then
                    popMenu.Show(Cursor.Position)
                End If
                Exit Sub

        End Select
    End Sub
#End Region

#Region "コントロール項目追加"
    ''' <summary>
    ''' Runs when a control named "DmyPic" plus a number is added to picBox. It finds the shape
    ''' "picImg" with the same number and resets its S_PRINTIMAGE entry to PD_PRINTIMAGE_SET. It
    ''' then divides the stored position by S_RATE, subtracts the paper margins, scales the shape by
    ''' S_RATE and wires the item handlers. For example, at S_RATE 2 with a left margin of 5, a
    ''' stored left of 40 becomes 15 and a width of 30 becomes 60.
    ''' </summary>
    Private Sub picBox_ControlAdded(sender As Object, e As ControlEventArgs) Handles picBox.ControlAdded
        If e.Control.Name.ToString = Nothing Then
            Exit Sub
        ElseIf e.Control.Name.Substring(0, 6) <> "DmyPic" Then
            Exit Sub
        Else
            ' The text after "DmyPic" is converted implicitly to the index, so "DmyPic12" gives
            ' 12.
            Dim picNum As Integer = e.Control.Name.Substring(6)

            For Each shp_Inp As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                If Not TypeOf shp_Inp Is PowerPacks.RectangleShape Then

                Else
                    Dim shp_InpP As PowerPacks.RectangleShape = CType(shp_Inp, PowerPacks.RectangleShape)
                    If shp_InpP.Name = "picImg" & picNum Then
                        S_PRINTIMAGE(picNum) = BasConst.PD_PRINTIMAGE_SET
                        '位置(ミリからピクセルへ)
                        With S_PRINTIMAGE(picNum)
                            .sRECTLEFT = (.sRECTLEFT / S_RATE) - S_PAPERMARGIN_LEFT   '/拡大率で標準倍率へ
                            .sRECTTOP = (.sRECTTOP / S_RATE) - S_PAPERMARGIN_TOP      '/拡大率で標準倍率へ
                        End With
                        '大きさ(ミリからピクセルへ)
                        shp_InpP.Width = shp_InpP.Width * S_RATE
                        shp_InpP.Height = shp_InpP.Height * S_RATE
                        AddHandler shp_InpP.MouseDown, AddressOf picImg_MouseDown
                        AddHandler shp_InpP.MouseUp, AddressOf picImg_MouseUp
                        AddHandler shp_InpP.PreviewKeyDown, AddressOf picImg_PreviewKeyDown
                        AddHandler shp_InpP.KeyUp, AddressOf picImg_KeyUp
                        S_EDITCHECK = True
                        Exit For
                    Else
                        shp_InpP = Nothing
                    End If
                End If
            Next


            ' Repaints even when no matching shape was found.
            S_RET_PICPRINT()
        End If

    End Sub

#End Region


#Region "ポップアップメニュー表示ON/OFF"
    ''' <summary>
    ''' Counts the selected items (pa) and notes their kinds: type 0 is a label, 11 or 12 a category
    ''' item, anything else an image. If any selected item is locked, only "UnLock" stays enabled.
    ''' Otherwise every item starts enabled. With exactly one selection, Align is off, Font and
    ''' FontWidth are off for a category item, LabelEdit is on only for a label and imageSetting
    ''' only for a category item. With several, Align is on and LabelEdit is off, and with none
    ''' everything stays enabled.
    ''' </summary>
    Private Sub popMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles popMenu.Opening
        Dim lable As Integer = 0      '文字数
        Dim setteing As Integer = 0   '文字数
        Dim pa As Integer = 0         '選択項目数


        Dim labelSET As Boolean = False
        Dim kubunSET As Boolean = False
        Dim shasinSET As Boolean = False

        Dim sLockFLG As Boolean = False
        Dim sOnly As Boolean = False
        Dim LockSET As Boolean = False


        Dim sGetNo As Integer = 0

        For Each shp_Inp As PowerPacks.Shape In S_SHAPECONTAINER.Shapes
            If Not TypeOf shp_Inp Is PowerPacks.RectangleShape Then

            Else
                Dim shp_InpP As PowerPacks.RectangleShape = CType(shp_Inp, PowerPacks.RectangleShape)
                '印刷項目
                If shp_InpP.Tag Is Nothing Then Continue For
                If Not IsNumeric(shp_InpP.Tag.ToString) Then Continue For
                If shp_InpP.BorderStyle <> DashStyle.Solid Then Continue For

                pa += 1
                sGetNo = shp_InpP.Tag
                shp_InpP = Nothing
                With S_PRINTIMAGE(sGetNo)
                    Select Case .sDATATYPE
                        Case 0
                            labelSET = True
                        Case 11, 12
                            kubunSET = True
                        Case Else
                            shasinSET = True
                    End Select

                    If .sLOCK = True Then
                        LockSET = True
                        ' The first locked item ends the scan, so pa and the kind flags may be
                        ' incomplete; they are read only when nothing is locked.
                        Exit For
                    End If
                End With
            End If
        Next

        If LockSET = True Then
            For Each menu_Inp As ToolStripItem In popMenu.Items
                If "UnLock" = menu_Inp.Name.ToString Then
                    menu_Inp.Enabled = True
                Else
                    menu_Inp.Enabled = False
                End If
            Next
        Else
            For Each menu_Inp As ToolStripItem In popMenu.Items
                menu_Inp.Enabled = True
            Next

            If pa = 1 Then

                popMenu.Items("Align").Enabled = False
                popMenu.Items("Font").Enabled = Not (kubunSET Or sLockFLG)
                popMenu.Items("FontWidth").Enabled = Not (kubunSET Or sLockFLG)
                popMenu.Items("LabelEdit").Enabled = labelSET
                popMenu.Items("imageSetting").Enabled = kubunSET
            Else
                popMenu.Items("Align").Enabled = True
                popMenu.Items("LabelEdit").Enabled = False
            End If
        End If
    End Sub
#End Region

End Class
