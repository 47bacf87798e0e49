' Sets up a card-layout editing screen as a borderless child of FMMain. It builds a function menu
' and a context menu from the DspMessage XML and the decimal-mask table, and draws a 10 mm grid
' behind a picture box that hosts a ShapeContainer of rectangle shapes. A shape counts as selected
' when its BorderColor equals PD_TARGETCOLOR, and its numeric Tag indexes PD_CARD_CONTROL, whose
' positions the arrow-key handler moves and whose types the context menu inspects. Every wired
' menu click, from either menu, goes through fncMenu_Click, which passes the item's Tag to
' S_FUNCTION_RET.
Imports Microsoft.VisualBasic.PowerPacks
Partial Public Class fSCset
    Inherits System.Windows.Forms.Form

    '========================================================================================
    ' キー押下
    '========================================================================================
#Region "キー押下"
    ''' <summary>
    ''' Moves every selected shape's PD_CARD_CONTROL entry by a step taken from the modifier key,
    ''' then draws one dotted box around all moved entries. The box is drawn with millimetre page
    ''' units, so the sCTL values are used as millimetres. Delete is handed to S_RET_DELETE and
    ''' other keys do nothing here.
    ''' </summary>
    Private Sub S_PICT_PreviewKeyDown(sender As Object, e As Windows.Forms.PreviewKeyDownEventArgs)
        Debug.Print("S_PICT_PreviewKeyDown")
        Dim WK_MOVEWIDTH As Single = 0
        Dim WK_MOVEFLG As Boolean = False
        Dim WK_INDEX As Integer = 0
        ' Select Case on e.Modifiers compares the whole value, so Shift and Control pressed
        ' together match neither case and fall to the default step of 1.
        Select Case e.Modifiers
            Case Keys.Shift
                WK_MOVEWIDTH = 0.1F
            Case Keys.Control
                WK_MOVEWIDTH = 10
            Case Else
                WK_MOVEWIDTH = 1
        End Select
        Select Case e.KeyCode
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                ' Single.MaxValue is the starting value for the running minimum. If no selected item
                ' is found, top or left is still Single.MaxValue and the routine exits before drawing.
                Dim WK_TOP As Single = Single.MaxValue
                Dim WK_LEFT As Single = Single.MaxValue
                Dim WK_HEIGHT As Single = 0
                Dim WK_WIDTH As Single = 0
                For Each Shp As Shape In S_CONT.Shapes
                    If Not TypeOf (Shp) Is RectangleShape Then Continue For
                    With DirectCast(Shp, RectangleShape)
                        ' Shapes without a numeric Tag have no PD_CARD_CONTROL entry and are
                        ' skipped; the non-null check must come first because IsNumeric is called
                        ' on Tag.ToString.
                        If .Tag Is Nothing Then Continue For
                        If Not IsNumeric(.Tag.ToString) Then Continue For
                        ' Only selected shapes move; selection is shown and detected purely by the
                        ' border colour.
                        If Not .BorderColor = BasConst.PD_TARGETCOLOR Then Continue For
                        WK_INDEX = CType(.Tag, Integer)
                        With BasConst.PD_CARD_CONTROL(WK_INDEX)
                            Select Case e.KeyCode
                                Case Keys.Left
                                    .sCTLLEFT = .sCTLLEFT - WK_MOVEWIDTH
                                    ' Left and Up clamp at 0 so an entry cannot move past the
                                    ' panel origin; Right and Down have no upper limit.
                                    If .sCTLLEFT < 0 Then .sCTLLEFT = 0
                                Case Keys.Right
                                    .sCTLLEFT = .sCTLLEFT + WK_MOVEWIDTH
                                Case Keys.Up
                                    .sCTLTOP = .sCTLTOP - WK_MOVEWIDTH
                                    If .sCTLTOP < 0 Then .sCTLTOP = 0
                                Case Keys.Down
                                    .sCTLTOP = .sCTLTOP + WK_MOVEWIDTH
                            End Select
                            ' Keeps a running union of the moved entries: smallest top and left,
                            ' largest bottom and right edge. Example: tops 5 and 12 with heights
                            ' 10 and 4 give WK_TOP 5 and bottom 16, later turned into a height of
                            ' 11.
                            If WK_TOP > .sCTLTOP Then WK_TOP = .sCTLTOP
                            If WK_LEFT > .sCTLLEFT Then WK_LEFT = .sCTLLEFT
                            If WK_HEIGHT < .sCTLTOP + .sCTLHEIGHT Then WK_HEIGHT = .sCTLTOP + .sCTLHEIGHT
                            If WK_WIDTH < .sCTLLEFT + .sCTLWIDTH Then WK_WIDTH = .sCTLLEFT + .sCTLWIDTH
                        End With
                    End With
                Next
                If (WK_TOP = Single.MaxValue Or WK_LEFT = Single.MaxValue) Then Exit Sub
                Dim Pen = New System.Drawing.Pen(Brushes.Black, 0.1F)
                Pen.DashStyle = Drawing2D.DashStyle.Dot
                Dim Rect As New RectangleF
                ' Converts the far edges into a width and height measured from the smallest
                ' corner.
                WK_WIDTH = WK_WIDTH - WK_LEFT
                WK_HEIGHT = WK_HEIGHT - WK_TOP
                Rect = New RectangleF
                Rect.X = WK_LEFT
                Rect.Y = WK_TOP
                Rect.Width = WK_WIDTH
                Rect.Height = WK_HEIGHT
                ' Refresh repaints the panel first so the previous box disappears; the box itself
                ' is drawn straight to the screen and is erased again by the next repaint.
                S_PICT.Refresh()
                Dim PrintPict As Graphics
                PrintPict = S_PICT.CreateGraphics()
                ' With millimetre page units the control coordinates and the 0.1 pen width are
                ' both interpreted in millimetres.
                PrintPict.PageUnit = GraphicsUnit.Millimeter
                PrintPict.DrawRectangle(Pen, Rect.X, Rect.Y, Rect.Width, Rect.Height)
                PrintPict.Dispose()
                Pen.Dispose()
                ' Marks that the layout has changed since the move altered PD_CARD_CONTROL.
                S_CHANGE = True
            Case Keys.Delete
                S_RET_DELETE()
        End Select
        ' Marking the key as an input key lets arrow keys reach the handler instead of moving
        ' focus; it is set for every key, not only arrows.
        e.IsInputKey = True

    End Sub
#End Region

    '========================================================================================
    ' Initial
    '========================================================================================
#Region "Initial"
    ''' <summary>
    ''' Builds the screen once: fits it into FMMain, builds both menus and wires their clicks, sizes
    ''' the panels, paints the grid, loads the saved or default card form into S_CONT and wires its
    ''' shapes. ControlAdded and Resize are attached only at the end, so shapes and sizing done
    ''' during setup do not raise them.
    ''' </summary>
    Private Sub fSCset_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim WI As Integer = 0
        Dim WS As Integer = 0
        Dim WS2 As Integer = 0
        Dim WS_ToolItem As String = ""
        Dim popItem As ToolStripMenuItem
        Dim popItemSub As ToolStripMenuItem
        Dim WK_NODELIST As Xml.XmlNodeList
        Dim WK_ELEMENT As Xml.XmlElement
        '============================================================
        '   フォーム初期処理
        '============================================================
        'MDIフォームの子フォームとして、ボーダーなし最大化表示
        ' Mono raises Load again when the MdiParent set below recreates the window; the screen is built once.
        If Me.RecreatingHandle Then Exit Sub
        ' The size is copied from the parent client area, and Dock Fill keeps it matched
        ' afterwards.
        Me.MdiParent = FMMain
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None                     '最大化表示
        Me.Size = FMMain.ClientSize
        Me.Dock = DockStyle.Fill

        ' The caption is looked up in the DspMessage XML under this form's name.
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.Font = BasConst.PD_FONT_CARD   'フォント

        '============================================================
        '   ファンクションメニュー登録
        '============================================================
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, "", FMMain.FncMenu, False)
        ' Each top-level function item and each first-level drop-down item gets fncMenu_Click;
        ' deeper levels are not wired. The CType assumes every top-level item is a
        ' ToolStripMenuItem.
        With FMMain.FncMenu
            For WI = 0 To .Items.Count - 1
                AddHandler .Items(WI).Click, AddressOf Me.fncMenu_Click
                If .Items(WI).Name = "GridSet" Then
                    ' The GridSet function stays enabled only when sLinesCheck is set.
                    If Not PD_SYSTEM_SETTING.sLinesCheck Then
                        .Items(WI).Enabled = False
                    End If
                End If
                For WS = 0 To CType(.Items(WI), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(WI), ToolStripMenuItem).DropDownItems(WS).Click, AddressOf Me.fncMenu_Click
                Next
            Next
        End With
        '============================================================
        '   コンテキストメニューイベント集約
        '============================================================
        '項目数取得 
        WK_NODELIST = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "PopMenu", "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' One popup item is built per XML Item node. Name and Tag both take the Index attribute,
        ' so that attribute is the function key later passed to S_FUNCTION_RET.
        For WI = 0 To WK_NODELIST.Count - 1
            popItem = New ToolStripMenuItem
            WK_ELEMENT = CType(WK_NODELIST(WI), Xml.XmlElement)
            popItem.Name = WK_ELEMENT.GetAttribute("Index")
            popItem.Tag = WK_ELEMENT.GetAttribute("Index")
            WS = 0
            With WK_NODELIST(WI)
                For WS2 = 0 To .ChildNodes.Count - 1
                    Select Case .ChildNodes(WS2).Name
                        Case "Name"
                            WS_ToolItem = .ChildNodes(WS2).InnerText
                        Case "Text"
                            popItem.Text = .ChildNodes(WS2).InnerText
                        Case "KeyCode"
                            ' KeyCode holds an integer Keys value, parsed with CInt and cast to
                            ' Keys.
                            popItem.ShortcutKeys = CType(CInt(.ChildNodes(WS2).InnerText), Keys)
                        Case "ToolTip"
                            popItem.ToolTipText = .ChildNodes(WS2).InnerText
                        Case "DropDownItem"
                            'メニューアイテムの作成
                            popItemSub = New ToolStripMenuItem
                            ' WK_ELEMENT is reused here for the DropDownItem node so its own Index
                            ' attribute becomes the sub-item's Name and Tag.
                            WK_ELEMENT = CType(.ChildNodes(WS2), Xml.XmlElement)
                            popItemSub.Name = WK_ELEMENT.GetAttribute("Index")
                            popItemSub.Tag = popItemSub.Name
                            With .ChildNodes(WS2)
                                For WS = 0 To .ChildNodes.Count - 1
                                    Select Case .ChildNodes(WS).Name
                                        Case "Text"
                                            popItemSub.Text = .ChildNodes(WS).InnerText
                                        Case "ToolTip"
                                            popItemSub.ToolTipText = .ChildNodes(WS).InnerText
                                    End Select
                                Next
                            End With
                            popItem.DropDownItems.Add(popItemSub)
                    End Select
                Next
            End With
            popMenu.Items.Add(popItem)
        Next
        ' Adds one extra popup item per mask row whose F_Setting contains one of the three
        ' keywords; they are tested in order, so a setting containing more than one keyword gets
        ' the first match. Rows with none add nothing.
        Dim DtMskDecimal As New DataTable                                          '小数点情報テーブル
        Dim WK_SETTING As String = Nothing
        DtMskDecimal = BasConst.PD_DATATABLE_MASKDBL
        For WJ As Integer = 0 To DtMskDecimal.Rows.Count - 1
            WK_SETTING = DtMskDecimal.Rows(WJ)("F_Setting").ToString
            '参照設定
            If InStr(WK_SETTING, "参照") Then
                popItem = New ToolStripMenuItem
                ' CInt normalises F_No, e.g. "03" becomes "Grid_Reference3". The "Grid" prefix
                ' makes popMenu_Opening treat these as grid-line items.
                popItem.Name = "Grid_Reference" & CInt(DtMskDecimal.Rows(WJ)("F_No").ToString)
                popItem.Tag = "Grid_Reference" & CInt(DtMskDecimal.Rows(WJ)("F_No").ToString)
                popItem.Text = "参照設定(" & DtMskDecimal.Rows(WJ)("F_Name").ToString & ")"
                popMenu.Items.Add(popItem)
                '外参設定
            ElseIf InStr(WK_SETTING, "外参") Then
                popItem = New ToolStripMenuItem
                popItem.Name = "Grid_Reference" & CInt(DtMskDecimal.Rows(WJ)("F_No").ToString)
                popItem.Tag = "Grid_Reference" & CInt(DtMskDecimal.Rows(WJ)("F_No").ToString)
                popItem.Text = "外参設定(" & DtMskDecimal.Rows(WJ)("F_Name").ToString & ")"
                popMenu.Items.Add(popItem)
                '荷参設定
            ElseIf InStr(WK_SETTING, "荷参") Then
                popItem = New ToolStripMenuItem
                popItem.Name = "Grid_Reference" & CInt(DtMskDecimal.Rows(WJ)("F_No").ToString)
                popItem.Tag = "Grid_Reference" & CInt(DtMskDecimal.Rows(WJ)("F_No").ToString)
                popItem.Text = "荷参設定(" & DtMskDecimal.Rows(WJ)("F_Name").ToString & ")"
                popMenu.Items.Add(popItem)
            Else

            End If
        Next
        DtMskDecimal.Dispose()
        ' Handlers are attached only after both the XML items and the Grid_Reference items exist,
        ' so all of them route to fncMenu_Click.
        With popMenu
            For WI = 0 To .Items.Count - 1
                AddHandler .Items(WI).Click, AddressOf Me.fncMenu_Click
                For WS = 0 To CType(.Items(WI), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(WI), ToolStripMenuItem).DropDownItems(WS).Click, AddressOf Me.fncMenu_Click
                Next
            Next
        End With
        '============================================================
        '   各パネル　配置、サイズ
        '============================================================
        '-------------------------------------------------------------------------
        '   メインサイド配置・サイズ
        '-------------------------------------------------------------------------
        With picBox
            ' The outer box is offset by 19 and shrunk by 18 from the form's client size.
            .Top = 19
            .Left = 19
            .Height = ClientSize.Height - 18
            .Width = ClientSize.Width - 18
        End With
        '-------------------------------------------------------------------------
        '   ①MAINPANEL配置・サイズ
        '-------------------------------------------------------------------------
        S_PICT = picCps
        ' picCps becomes S_PICT and is placed inside picBox; its size is each constant times the
        ' DPI factor, rounded by CInt.
        With S_PICT
            .Parent = picBox
            .Name = "MAINPANEL"
            .Top = 0
            .Left = 0
            .Width = CInt(19.881890062375557 * BasConst.PD_SIZE_DPIX)
            .Height = CInt(39.173228934779566 * BasConst.PD_SIZE_DPIY)
        End With
        AddHandler S_PICT.MouseDown, AddressOf S_PICT_MouseDown      '押下イベント
        AddHandler S_PICT.MouseMove, AddressOf S_PICT_MouseMove      '移動イベント
        AddHandler S_PICT.MouseUp, AddressOf S_PICT_MouseUp          '開放イベント
        AddHandler S_PICT.PreviewKeyDown, AddressOf S_PICT_PreviewKeyDown
        AddHandler S_PICT.KeyUp, AddressOf S_PICT_KeyUp              'キーイベント
        ' The blank bitmap is the same size as the panel.
        S_PICTBMP = New System.Drawing.Bitmap(S_PICT.Width, S_PICT.Height)           '印字データ用空白ビットマップ作成
        '-------------------------------------------------------------------------
        '   ガイド描画
        '-------------------------------------------------------------------------
        S_GUIDE()
        '-------------------------------------------------------------------------
        '   罫線描画
        '-------------------------------------------------------------------------
        S_PICT.BackgroundImage = New System.Drawing.Bitmap(S_PICT.Width, S_PICT.Height)
        ' The grid is painted into BackgroundImage rather than on screen, so it survives the
        ' Refresh calls that clear the selection box.
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(S_PICT.BackgroundImage)
        Dim p As New System.Drawing.Pen(System.Drawing.Color.SkyBlue, 0.1F)
        '＋方向(１０ｍｍ罫線縦)
        g.PageUnit = GraphicsUnit.Millimeter
        ' Vertical lines every 10 mm from 10 to 500 mm, each 1000 mm long; horizontal lines every
        ' 10 mm from 10 to 990 mm, each 510 mm wide.
        For WI = 1 To 50
            g.DrawLine(p, WI * 10, 0, WI * 10, 1000)

        Next
        '＋方向(１０ｍｍ罫線横)
        For WI = 1 To 99
            g.DrawLine(p, 0, WI * 10, 510, WI * 10)
        Next
        g.Dispose()
        ' FMMenu is closed and disposed once this screen has been built.
        FMMenu.Close()
        FMMenu.Dispose()


        ' The container must exist before the card form is loaded, because the wiring loop below
        ' walks its shapes.
        S_CONT = New ShapeContainer
        S_CONT.Parent = S_PICT

        '-------------------------------------------------------------------------
        '   カードフォーム情報
        '-------------------------------------------------------------------------
        PD_SQLWORK = "Select Count(*) As 件数 From SMCARDFORM"
        ' Any row in SMCARDFORM selects the saved form; an empty table falls back to the default
        ' layout.
        If CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) > 0 Then
            '最新のカードフォームからデータセット
            F_FORMORIGINAL_EDIT()
        Else
            F_FORMDEFAULT_EDIT()
        End If
        ' Wires shapes created during loading, because ControlAdded is not attached yet.
        ' DirectCast assumes every shape in the container is a RectangleShape.
        For WJ As Integer = 0 To S_CONT.Shapes.Count - 1
            With DirectCast(S_CONT.Shapes(WJ), RectangleShape)
                AddHandler .MouseDown, AddressOf itmShp_MouseDown
                AddHandler .PreviewKeyDown, AddressOf S_PICT_PreviewKeyDown
            End With
        Next
        '-------------------------------------------------------------------------
        '   ユーザーコントロール描画
        '-------------------------------------------------------------------------
        AddHandler S_CONT.ControlAdded, AddressOf S_CONT_ControlAdded
        ' Focus goes to the panel so its PreviewKeyDown sees arrow keys.
        S_PICT.Focus()
        ' Stores the same size given to picBox above.
        S_PANELWIDTH = ClientSize.Width - 18
        S_PANELHEIGHT = ClientSize.Height - 18
        ' Resize is attached last so the sizing done during load does not raise it.
        AddHandler Me.Resize, AddressOf fSCset_Resize
    End Sub
#End Region

    '-----------------------------------------------------------------------
    ' ポップアップメニュー制御
    '-----------------------------------------------------------------------
#Region "ポップアップメニュー制御"
    ''' <summary>
    ''' Counts the selected shapes and records which control types are among them, then shows, hides
    ''' or enables popup items, or cancels the menu.
    ''' </summary>
    Private Sub popMenu_Opening(sender As Object, e As ComponentModel.CancelEventArgs) Handles popMenu.Opening
        Dim WK_COUNT As Integer = 0
        Dim WK_TEXT As Boolean = False
        Dim WK_REFER As Boolean = False
        Dim WK_MULTI As Boolean = False
        Dim WK_LINES As Boolean = False
        Dim WK_INDEX As Integer = 0
        For Each Shp As Shape In S_CONT.Shapes
            If Not TypeOf (Shp) Is RectangleShape Then Continue For
            With DirectCast(Shp, RectangleShape)
                If .BorderColor = BasConst.PD_TARGETCOLOR Then
                    WK_COUNT = WK_COUNT + 1
                    ' Assumes every selected shape carries a numeric Tag. Grid frame shapes carry
                    ' 999, so they are looked up as PD_CARD_CONTROL(999).
                    WK_INDEX = CType(.Tag.ToString, Integer)
                    Select Case BasConst.PD_CARD_CONTROL(WK_INDEX).sTYPE
                        Case 0
                            WK_TEXT = True
                        Case 2, 3   '複数行テキスト
                            WK_MULTI = True
                        Case 6, 7, 8, 9
                            WK_REFER = True
                        Case 110    '罫線
                            WK_LINES = True
                        Case 1
                        Case 4
                        Case 5
                    End Select
                End If
            End With
        Next
        '---選択数が１の場合、罫線以外はテキスト,参照,複数行を選択内容で制御
        If WK_COUNT = 1 Then
            If Not WK_LINES Then
                popMenu.Items.Item("Position").Enabled = False
                popMenu.Items.Item("Text").Enabled = WK_TEXT                                    'テキスト
                popMenu.Items.Item("Reference").Enabled = WK_REFER                              '参照
                If WK_TEXT Then
                    popMenu.Items.Item("MultiLine").Enabled = False
                Else
                    popMenu.Items.Item("MultiLine").Enabled = Not WK_MULTI                              '複数行
                End If

                For Each toolItem As System.Windows.Forms.ToolStripItem In popMenu.Items   '(罫線メニューは非表示）
                    If InStr(toolItem.Name, "Grid") > 0 Then
                        toolItem.Visible = False
                    Else
                        toolItem.Visible = True
                    End If
                Next
            Else
                For Each toolItem As System.Windows.Forms.ToolStripItem In popMenu.Items   '(罫線メニューのみ表示)
                    If toolItem.Name.Contains("Grid") Then
                        toolItem.Visible = True
                    Else
                        toolItem.Visible = False
                    End If
                Next

            End If

        Else
            '罫線を含む場合ポップアップメニュー非表示
            If WK_LINES Then
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "PopMenu", "MsgBox" & PF_XMLSTRING_INDEX("Multiple"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Cancelling after the message keeps the menu from opening on a selection mixing
                ' lines with other controls.
                e.Cancel = True
            Else

                ' Item visibility is reset in this branch: grid-line items are hidden and the
                ' others are shown.
                For Each toolItem As System.Windows.Forms.ToolStripItem In popMenu.Items
                    toolItem.Visible = Not toolItem.Name.Contains("Grid")
                Next
                popMenu.Items.Item("Position").Enabled = True
                popMenu.Items.Item("Text").Enabled = False                                    'テキスト
                popMenu.Items.Item("Reference").Enabled = False                              '参照
                popMenu.Items.Item("MultiLine").Enabled = Not WK_MULTI                              '複数行
            End If
        End If

    End Sub
#End Region

    '=======================================================================
    '   シェイプコンテナー関連
    '=======================================================================
#Region "シェイプコンテナー関連"
    ''' <summary>
    ''' Links controls added to the container after load to their shapes and then redraws the card
    ''' via S_RET_PICPRINT.
    ''' </summary>
    Private Sub S_CONT_ControlAdded(sender As Object, e As ControlEventArgs)
        Dim WI As Integer
        '-------------------------------------------------------------------------
        '   PictureBoxイベント集約
        '-------------------------------------------------------------------------
        If e.Control.Name.PadRight(6).Substring(0, 6) = "DmyPic" Then
            WI = CType(e.Control.Name.PadRight(6).Substring(6), Integer)
            For Each Shp As Shape In S_CONT.Shapes
                If Not TypeOf (Shp) Is RectangleShape Then Continue For
                With DirectCast(Shp, RectangleShape)
                    If .Name = "CTL" & WI Then
                        AddHandler .MouseDown, AddressOf itmShp_MouseDown
                        AddHandler .PreviewKeyDown, AddressOf S_PICT_PreviewKeyDown
                        ' Stops at the first shape with the matching name, so it is wired only
                        ' once.
                        Exit For
                    End If
                End With
            Next
        ElseIf e.Control.Name = "CTL" & 999 Then
            Dim WK_Grid As CS_DATAGRIDVIEW = DirectCast(e.Control, CS_DATAGRIDVIEW)
            Dim WK_Shape As New RectangleShape With {
                .Name = "dgv" & WK_Grid.Name,
                .Tag = 999,
                .BorderColor = Color.Black,
                .BorderStyle = Drawing2D.DashStyle.Solid,
                .BorderWidth = 1,
                .SelectionColor = Color.Transparent,
                .BackStyle = BackStyle.Transparent,
                .Size = New Size(WK_Grid.Width + 2, WK_Grid.Height + 2),
                .Location = New Point(WK_Grid.Left - 1, WK_Grid.Top - 1),
                .Parent = S_CONT
            }
            AddHandler WK_Shape.MouseDown, AddressOf itmShp_MouseDown
            AddHandler WK_Shape.PreviewKeyDown, AddressOf S_PICT_PreviewKeyDown
            WK_Grid = Nothing
        End If
        '-------------------------------------------------------------------------
        '   カードフォーム表示イベント集約
        '-------------------------------------------------------------------------
        S_RET_PICPRINT()

    End Sub
#End Region

    '=========================================================================================
    '   ファンクション発行処理
    '=========================================================================================
#Region "ファンクション発行処理"
    ''' <summary>
    ''' Assumes the sender is a ToolStripMenuItem with a non-null Tag; the Tag text selects the
    ''' function in S_FUNCTION_RET.
    ''' </summary>
    Private Sub fncMenu_Click(Sender As Object, e As EventArgs)

        S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)

    End Sub
#End Region

End Class
