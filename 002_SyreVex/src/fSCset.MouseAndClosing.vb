' Lets the user select, drag and arrow-key re-place rectangle shapes on the picture surface
' S_PICT, numbers grid row headers, and saves and returns to the menu when the form closes. A
' shape counts as selected when its BorderColor equals PD_TARGETCOLOR, and each selected shape
' gets a transparent PictureBox named "Move" plus the shape name, laid over it to catch mouse
' input. A press on a shape or overlay records the start point in S_ORIGINALPOINT, overlay moves
' draw a dashed box for the whole selection, and the left release shifts every selected shape by
' the cursor offset, writes the scaled position into PD_CARD_CONTROL and sets S_CHANGE. Dragging
' on empty surface draws a blue rubber band that selects touched shapes and adds their overlays.
' FormClosing saves only when S_CHANGE is set and S_CHECK is False, before FormClosed shows FMMenu
' and refreshes PD_SYSTEM_SETTING.sOriginalForm.
Partial Public Class fSCset
    Inherits System.Windows.Forms.Form

    Private Sub itmShp_MouseDown(sender As Object, e As MouseEventArgs)
        Debug.Print("itmShp_MouseDown")
        Dim wI = 0
        Dim wX = 0
        Dim wShp As PowerPacks.RectangleShape = DirectCast(sender, PowerPacks.RectangleShape)
        Dim wMove As Boolean = False
        Dim wLike As String = Nothing

        If e.Button = Windows.Forms.MouseButtons.Left Then
            S_MOUSEDOWN = wShp.Name
            Dim wNothing As Integer = 0 'フォーム上のオブジェクト数
            ' A shape that is already selected returns at once, so the current selection and its
            ' overlays are kept as they are.
            If wShp.BorderColor = PD_TARGETCOLOR Then
                Return
            End If

            ' Without Ctrl held, every other shape goes back to its stored border color and every
            ' overlay except the clicked shape's own is removed; with Ctrl the new shape is added
            ' to the selection.
            If Not Control.ModifierKeys = Keys.Control Then
                For Each oneShape As PowerPacks.Shape In S_CONT.Shapes
                    If S_MOUSEDOWN = oneShape.Name Then
                    Else
                        With DirectCast(oneShape, PowerPacks.RectangleShape)
                            .BorderColor = PD_CARD_CONTROL(.Tag.ToString).sBORDERCOLOR
                        End With
                    End If
                Next oneShape

                '2020/02/27 Point追加 (Start)
                wI = 0
                ' Overlay names are first gathered into a comma list and disposed in a second
                ' loop, because disposing a control removes it from S_PICT.Controls while that
                ' collection is being enumerated.
                For Each c As Control In S_PICT.Controls
                    '2020/04/22 ドラッグ中の形が描画されなくなるため、Move削除 (Start)
                    If ("Move" & S_MOUSEDOWN) = c.Name Then
                        Continue For
                    End If
                    '2020/04/22 ドラッグ中の形が描画されなくなるため、Move削除 (End)
                    If c.Name.Contains("Move") Then
                        wLike = wLike & c.Name & ","
                    Else
                    End If
                Next c

                ' Comparing a string with Nothing treats Nothing as an empty string, so this is
                ' true only when at least one overlay name was collected.
                If Nothing <> wLike Then
                    Dim mS = wLike.Split(","c)

                    For wX = 0 To mS.Length - 1
                        ' The list always ends with a comma, so Split yields an empty last
                        ' element, which is skipped here.
                        If "" <> mS(wX) Then
                            S_PICT.Controls(mS(wX)).Dispose()
                        End If
                    Next wX
                End If
            End If

            With wShp
                .BorderColor = PD_TARGETCOLOR
                S_ORIGINALNAME = .Name
                ' S_ORIGINALPOINT is taken in S_PICT client coordinates, the same space the move
                ' and up handlers use to work out the drag offset.
                S_ORIGINALSIZE = New Size(e.X, e.Y)
                With S_PICT
                    S_ORIGINALPOINT = New Point(S_PICT.PointToClient(Cursor.Position).X, S_PICT.PointToClient(Cursor.Position).Y)
                End With
                Dim mMOVE As New PictureBox
                mMOVE.Name = "Move" & .Name 'ID
                mMOVE.BackColor = Color.Transparent
                mMOVE.Parent = S_PICT
                ' The overlay is inset by one pixel on each side, so the shape's highlighted
                ' border stays visible around it.
                mMOVE.Size = New Size(.Size.Width - 2, .Size.Height - 2)
                mMOVE.Location = New Point(.Location.X + 1, .Location.Y + 1)
                mMOVE.BringToFront()
                AddHandler mMOVE.MouseDown, AddressOf movectl_MouseDown
                AddHandler mMOVE.MouseUp, AddressOf movectl_MouseUp
                ' RemoveHandler before AddHandler keeps the shape to a single KeyUp subscription
                ' however many times it is clicked; removing a handler that was never added does
                ' nothing.
                RemoveHandler .KeyUp, AddressOf S_PICT_KeyUp
                AddHandler .KeyUp, AddressOf S_PICT_KeyUp
            End With
        End If
    End Sub

    '2020/04/22 Move削除 (Start)
    Private Sub movectl_MouseDown(sender As Object, e As MouseEventArgs)
        Dim lS_X As Integer = 0
        Dim lS_I As Integer = 0, lS_J As Integer = 0, lS_K As Integer = 0
        Dim lS_Y As Integer = 0, lS_Z As Integer = 0

        Debug.Print("movectl_MouseDown")
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                With DirectCast(sender, PictureBox)
                    S_ORIGINALNAME = .Name
                    S_ORIGINALSIZE = New Size(e.X, e.Y)
                    With S_PICT
                        S_ORIGINALPOINT = New Point(S_PICT.PointToClient(Cursor.Position).X, S_PICT.PointToClient(Cursor.Position).Y)
                    End With
                    ' MouseMove is attached only once a left press has happened, so the dashed
                    ' preview runs only during a drag; the remove-then-add pair prevents duplicate
                    ' handlers.
                    RemoveHandler .MouseMove, AddressOf movectl_MouseMove
                    AddHandler .MouseMove, AddressOf movectl_MouseMove
                    RemoveHandler .KeyUp, AddressOf S_PICT_KeyUp
                    AddHandler .KeyUp, AddressOf S_PICT_KeyUp
                    .BringToFront()
                End With
            Case Else
        End Select
    End Sub
    Private Sub movectl_MouseMove(sender As Object, e As MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                If TypeOf sender Is PictureBox Then
                    Dim wP As New Point
                    Dim wperiod As New Pen(Brushes.Black, 0.5)
                    wperiod.DashStyle = Drawing2D.DashStyle.Dash
                    Dim wT As Integer = -999
                    Dim wL As Integer = -999
                    Dim wB As Integer = 0
                    Dim wR As Integer = 0
                    Dim myRect As Rectangle
                    ' If the cursor has not moved from the press point there is nothing to
                    ' preview, so the surface is not repainted.
                    If S_PICT.PointToClient(Cursor.Position).X = S_ORIGINALPOINT.X And _
                        S_PICT.PointToClient(Cursor.Position).Y = S_ORIGINALPOINT.Y Then
                        Return
                    End If

                    ' Builds the bounding box of all selected shapes; -999 marks top and left as
                    ' not yet set, while bottom and right start at 0 and grow.
                    For Each oneShape As PowerPacks.Shape In S_CONT.Shapes
                        If TypeOf oneShape Is PowerPacks.RectangleShape Then
                            With DirectCast(oneShape, PowerPacks.RectangleShape)
                                If .BorderColor = PD_TARGETCOLOR Then
                                    If wT = -999 OrElse wT > .Top Then
                                        wT = .Top
                                    End If
                                    If wL = -999 OrElse wL > .Left Then
                                        wL = .Left
                                    End If
                                    If wB < .Bottom Then
                                        wB = .Bottom
                                    End If
                                    If wR < .Right Then
                                        wR = .Right
                                    End If
                                End If
                            End With
                        End If
                    Next

                    ' The box is moved by the cursor offset since the press. For example, a
                    ' selection spanning left 10 to 60 and top 20 to 50, dragged from (100,100) to
                    ' (130,90), previews at (40,10) with size 50 by 30.
                    wP = New Point(wL + S_PICT.PointToClient(Cursor.Position).X - S_ORIGINALPOINT.X, _
                        wT + S_PICT.PointToClient(Cursor.Position).Y - S_ORIGINALPOINT.Y)
                    myRect = New Rectangle
                    myRect.X = wP.X
                    myRect.Y = wP.Y
                    myRect.Width = wR - wL
                    myRect.Height = wB - wT
                    ' Refresh erases the previous preview before the new one is drawn; because it
                    ' is drawn through CreateGraphics, the next repaint removes it.
                    S_PICT.Refresh()
                    Dim g As Graphics = S_PICT.CreateGraphics()
                    g.DrawRectangle(wperiod, myRect)
                    g.Dispose()
                End If
        End Select
    End Sub
    Private Sub movectl_MouseUp(sender As Object, e As MouseEventArgs)
        Dim wP As New Point
        Dim oneCtl As Control
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right

                If Not TypeOf sender Is PictureBox Then
                    Exit Sub
                End If
                With DirectCast(sender, PictureBox)
                    Dim wID As String = Nothing
                    If Nothing Is .Name Then
                        Exit Sub
                    End If
                    ' The four-character "Move" prefix is cut off to get the shape name, e.g.
                    ' "Move12" gives "12"; PadRight(4) makes a shorter name yield an empty string
                    ' instead of throwing.
                    wID = .Name.PadRight(4).Substring(4)

                    For Each oneShape As PowerPacks.Shape In S_CONT.Shapes
                        If Nothing Is oneShape.Name Then
                            Continue For
                        End If
                        If oneShape.Name = wID Then
                            With DirectCast(oneShape, PowerPacks.RectangleShape)
                                If .BorderColor = PD_TARGETCOLOR Then
                                    ' The context menu opens only when the right-clicked overlay
                                    ' belongs to a selected shape, and only once.
                                    popMenu.Show(Cursor.Position)
                                    Exit For      '2020/03/12 For追加
                                End If
                            End With
                        End If
                    Next
                End With

            Case Windows.Forms.MouseButtons.Left
                If TypeOf sender Is PictureBox Then
                    ' When the release comes from a different overlay than the one pressed, the
                    ' pressed overlay found in S_CONT.Controls loses its drag handler and the
                    ' recorded name is cleared.
                    If S_ORIGINALNAME <> DirectCast(sender, PictureBox).Name Then
                        For Each oneCtl In S_CONT.Controls
                            If TypeOf oneCtl Is PictureBox Then
                                If DirectCast(oneCtl, PictureBox).Name = S_ORIGINALNAME Then
                                    With DirectCast(oneCtl, PictureBox)
                                        RemoveHandler .MouseMove, AddressOf movectl_MouseMove
                                    End With
                                    S_ORIGINALNAME = ""
                                End If
                            End If
                        Next
                    End If
                End If


                ' S_ORIGINALPOINT is reset to an empty point at the end of this block, so a later
                ' release without a new press changes nothing.
                If Not S_ORIGINALPOINT.IsEmpty Then
                    Dim wID As Integer = 0
                    For Each oneShape As PowerPacks.Shape In S_CONT.Shapes
                        If TypeOf oneShape Is PowerPacks.RectangleShape Then
                            With DirectCast(oneShape, PowerPacks.RectangleShape)
                                If .Tag Is Nothing Then
                                    Continue For
                                End If
                                wID = .Tag.ToString
                                If .BorderColor = PD_TARGETCOLOR Then
                                    '移動分の座標をShapeに設定する
                                    wP = New Point(.Left + S_PICT.PointToClient(Cursor.Position).X - S_ORIGINALPOINT.X, _
                                        .Top + S_PICT.PointToClient(Cursor.Position).Y - S_ORIGINALPOINT.Y)
                                    '念のため座標範囲チェック (X)
                                    If 0 > wP.X Then wP.X = 0
                                    '念のため座標範囲チェック (Y)
                                    If 0 > wP.Y Then wP.Y = 0
                                    ' Every selected shape moves by the same cursor offset, so the
                                    ' group keeps its layout; negative results are clamped to 0 so
                                    ' no shape leaves the top or left edge.
                                    .Location = wP
                                    ' The stored position is the pixel offset multiplied by
                                    ' PD_PIXELSMM_X or PD_PIXELSMM_Y; S_PICT_KeyUp divides by the
                                    ' same factors to turn it back into pixels.
                                    PD_CARD_CONTROL(wID).sCTLLEFT = .Left * PD_PIXELSMM_X
                                    PD_CARD_CONTROL(wID).sCTLTOP = .Top * PD_PIXELSMM_Y
                                    '座標を変更したコントロールを移動
                                    S_PICT.Controls("Move" & .Name).Top = .Top + 1
                                    S_PICT.Controls("Move" & .Name).Left = .Left + 1
                                End If
                            End With
                        End If
                    Next
                    ' S_CHANGE makes FormClosing save the layout.
                    S_CHANGE = True
                    S_RET_PICPRINT()
                    S_PICT.Refresh()

                    S_ORIGINALPOINT = New System.Drawing.Point()
                    S_ORIGINALSIZE = New System.Drawing.Size
                    ' An empty rectangle releases any cursor clipping and leaves the cursor free.
                    Cursor.Clip = New Rectangle()
                End If
        End Select
    End Sub
    '2020/04/22 Move削除 (End)

    Private Sub dgvMultiple_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        ' Only row header cells qualify: the header column has index -1, and row -1 is the column
        ' header row.
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim indexRect As Rectangle = e.CellBounds
            indexRect.Inflate(-2, -2)
            ' Row numbers are one-based, so row index 0 shows "1", right-aligned inside the cell
            ' shrunk by 2 pixels on each side.
            TextRenderer.DrawText(e.Graphics, _
                                  (e.RowIndex + 1).ToString(), _
                                  e.CellStyle.Font, _
                                  indexRect, _
                                  e.CellStyle.ForeColor, _
                                  TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            ' Handled stops the grid from painting the cell again over the drawn number.
            e.Handled = True
        End If
    End Sub

    'マウスダウン
    Private Sub S_PICT_MouseDown(sender As Object, e As MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                S_ORIGINALSIZE = New Size(e.X, e.Y)
                With S_PICT
                    ' Start and end are set to the same point, so the rubber band starts with zero
                    ' size until the mouse moves.
                    S_MAINPANELSTART = New Point(S_PICT.PointToClient(Cursor.Position).X, S_PICT.PointToClient(Cursor.Position).Y)
                    S_MAINPANELEND = New Point(S_PICT.PointToClient(Cursor.Position).X, S_PICT.PointToClient(Cursor.Position).Y)
                    ' Without Ctrl, a press on empty surface clears the whole selection and
                    ' disposes each overlay; a missing overlay makes the lookup fail, and the Try
                    ' block ignores that.
                    If Not Control.ModifierKeys = Keys.Control Then
                        S_MOUSEDOWN = ""          '2020/02/27 初期化
                        For Each oneShape As PowerPacks.Shape In S_CONT.Shapes
                            With DirectCast(oneShape, PowerPacks.RectangleShape)
                                If .Tag Is Nothing Then
                                    Continue For
                                End If
                                ' Only shapes with a numeric Tag are reset, because the Tag is the
                                ' key into PD_CARD_CONTROL.
                                If Not IsNumeric(.Tag.ToString) Then
                                    Continue For
                                End If
                                If .BorderColor = PD_TARGETCOLOR Then
                                    .BorderColor = PD_CARD_CONTROL(oneShape.Tag).sBORDERCOLOR

                                    Try
                                        S_PICT.Controls("Move" & .Name).Dispose()
                                    Catch ex As Exception

                                    End Try
                                End If
                            End With
                        Next oneShape
                    End If
                End With
            Case Else
        End Select
    End Sub
    'マウスムーブ
    Private Sub S_PICT_MouseMove(sender As Object, e As MouseEventArgs)
        Dim wX As Integer = 0
        Dim wY As Integer = 0
        Dim wW As Integer = 0
        Dim wH As Integer = 0

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Dim g As Graphics = S_PICT.CreateGraphics()
                Dim penSelect As New Pen(Color.Blue, 1)
                penSelect.DashStyle = Drawing2D.DashStyle.Dash
                With S_PICT
                    S_MAINPANELEND = New Point(S_PICT.PointToClient(Cursor.Position).X, S_PICT.PointToClient(Cursor.Position).Y)
                End With

                ' The band is normalized so width and height are never negative. For example,
                ' start (80,30) and end (20,50) give x 20, width 60, y 30, height 20.
                If S_MAINPANELSTART.X < S_MAINPANELEND.X Then
                    '始点よりも後方にドラッグした場合
                    wX = S_MAINPANELSTART.X
                    wW = S_MAINPANELEND.X - S_MAINPANELSTART.X
                Else
                    '始点よりも前方にドラッグした場合
                    wX = S_MAINPANELEND.X
                    wW = S_MAINPANELSTART.X - S_MAINPANELEND.X
                End If
                If S_MAINPANELSTART.Y < S_MAINPANELEND.Y Then
                    '始点よりも後方にドラッグした場合
                    wY = S_MAINPANELSTART.Y
                    wH = S_MAINPANELEND.Y - S_MAINPANELSTART.Y
                Else
                    '始点よりも前方にドラッグした場合
                    wY = S_MAINPANELEND.Y
                    wH = S_MAINPANELSTART.Y - S_MAINPANELEND.Y
                End If
                For Each oneShape As PowerPacks.Shape In S_CONT.Shapes
                    If Not TypeOf oneShape Is PowerPacks.RectangleShape Then
                        Continue For
                    End If
                    With DirectCast(oneShape, PowerPacks.RectangleShape)
                        ' Each pair of tests compares against the larger or smaller of the two
                        ' corners, so this is an inclusive overlap test between the shape and the
                        ' band. Shapes are only ever added here, so shrinking the band does not
                        ' deselect them.
                        If (.Top <= S_MAINPANELEND.Y Or .Top <= S_MAINPANELSTART.Y) And _
                            (.Top + .Height >= S_MAINPANELEND.Y Or .Top + .Height >= S_MAINPANELSTART.Y) And _
                            (.Left <= S_MAINPANELEND.X Or .Left <= S_MAINPANELSTART.X) And _
                            (.Left + .Width >= S_MAINPANELEND.X Or .Left + .Width >= S_MAINPANELSTART.X) Then
                            ' Shapes already selected are skipped, so repeated mouse moves do not
                            ' stack duplicate overlays.
                            If .BorderColor <> PD_TARGETCOLOR Then
                                .BorderColor = PD_TARGETCOLOR

                                '2020/04/22 ドラッグ中の形が描画されなくなるため、Move削除 (Start)
                                Dim mMOVE As New PictureBox
                                mMOVE.Name = "Move" & .Name 'ID
                                mMOVE.BackColor = Color.Transparent
                                mMOVE.Parent = S_PICT
                                mMOVE.Size = New Size(.Size.Width - 2, .Size.Height - 2)
                                mMOVE.Location = New Point(.Location.X + 1, .Location.Y + 1)
                                mMOVE.BringToFront()
                                AddHandler mMOVE.MouseDown, AddressOf movectl_MouseDown
                                AddHandler mMOVE.MouseUp, AddressOf movectl_MouseUp
                                '2020/04/22 ドラッグ中の形が描画されなくなるため、Move削除 (End)

                            End If
                        End If

                    End With
                Next oneShape
                ' S_CHANGE is set on every left-drag move, whether or not any shape was selected.
                S_CHANGE = True
                ' Refresh clears the old band before the new one is drawn on top.
                S_PICT.Refresh()
                g.DrawRectangle(penSelect, wX, wY, wW, wH)
                g.Dispose()
                penSelect.Dispose()

        End Select
    End Sub

    'マウスアップ
    Private Sub S_PICT_MouseUp(sender As Object, e As MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' Repainting at release wipes the last rubber band, which was drawn straight onto
                ' the surface.
                S_PICT.Refresh()
        End Select
    End Sub

    'フォームをクリックしたきもち
    Private Sub fSCset_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim wID As Integer = 0

        ' Goes through CS_PANEL controls with a numeric Tag, skipping the one named in
        ' S_ORIGINALNAME.
        For Each c As Control In Me.Controls
            If TypeOf c Is CS_PANEL Then
                With DirectCast(c, CS_PANEL)
                    If .Tag Is Nothing Then
                        Continue For
                    End If
                    If Not IsNumeric(.Tag.ToString) Then
                        Continue For
                    End If
                    If .Name = S_ORIGINALNAME Then

                    Else
                        '枠の色、幅を戻す
                        wID = .Tag.ToString
                        ' Color and width are both restored only when both still hold the
                        ' selection values.
                        If .CustomBorderColor = PD_TARGETCOLOR And .CustomBorderWidth = PD_TARGETBORDERWIDTH Then
                            .CustomBorderColor = PD_CARD_CONTROL(wID).sBORDERCOLOR
                            .CustomBorderWidth = PD_CARD_CONTROL(wID).sBORDERWIDTH
                        End If
                    End If
                End With
            End If
        Next
    End Sub

    Private Sub fSCset_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        '画面を閉じる時の処理　呼ばれ方が異なる
        Me.WindowState = FormWindowState.Normal
        ' FormClosing has already run and any save is done, so the record count below includes the
        ' saved layout.
        Call PS_FORM_FUNCTIONSET()
        '終了時メニューへ
        FMMenu.Show()
        PD_SQLWORK = "Select Count(*) As 件数 From SMCARDFORM"
        ' sOriginalForm becomes True when SMCARDFORM holds at least one row and False when it is
        ' empty.
        If 0 < CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) Then
            PD_SYSTEM_SETTING.sOriginalForm = True
        Else
            PD_SYSTEM_SETTING.sOriginalForm = False
        End If
    End Sub

    Private Sub fSCset_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A save happens only when S_CHECK is False and a drag or move has set S_CHANGE.
        If S_CHECK = False Then
            If S_CHANGE Then
                S_RET_SAVE()
            End If
        End If
    End Sub

    '2020/02/11 TAB判定をキー判定に変更
    Private Sub S_PICT_KeyUp(sender As Object, e As KeyEventArgs)
        Debug.Print("S_PICT_KeyUp")
        Dim wI = 0
        Dim wX = 0
        Dim wY = 0
        Dim wStr As String = ""

        Select Case e.KeyCode
            ' Arrow keys re-place each selected shape at the position stored in PD_CARD_CONTROL,
            ' converted back to pixels. This handler does not change the stored position, so any
            ' shift caused by the key itself is replaced by the stored one.
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                For Each oneShape As PowerPacks.Shape In S_CONT.Shapes
                    If TypeOf oneShape Is PowerPacks.RectangleShape Then
                        With DirectCast(oneShape, PowerPacks.RectangleShape)
                            If .Tag Is Nothing Then
                                Continue For
                            End If
                            If Not IsNumeric(.Tag.ToString) Then
                                Continue For
                            End If
                            If .BorderColor = PD_TARGETCOLOR Then
                                wI = CInt(.Tag)
                                wX = CInt(PD_CARD_CONTROL(wI).sCTLLEFT / PD_PIXELSMM_X)
                                wY = CInt(PD_CARD_CONTROL(wI).sCTLTOP / PD_PIXELSMM_Y)
                                .Left = wX
                                .Top = wY

                                wStr = "Move" & .Name.ToString
                                ' The overlay is moved to one pixel inside the shape and shown
                                ' again; if a shape has no overlay, the failed lookup is ignored.
                                Try
                                    With DirectCast(S_PICT.Controls(wStr), PictureBox)
                                        .Location = New Point(wX + 1, wY + 1)
                                        .Visible = True

                                    End With
                                Catch ex As Exception

                                End Try

                            End If
                        End With
                    End If
                Next
                ' Runs once, after all selected shapes have been re-placed.
                S_RET_PICPRINT()

            Case Else
        End Select

    End Sub
End Class
