' Lets the user edit print-item layouts on a paper preview, saves them to the WarifuImage table
' and handles the form's life-cycle and keyboard events. Load must run first: it sets up picCps
' and creates S_SHAPECONTAINER on it, sets the paper size and builds the menus from the message
' XML. Each RectangleShape in the container holds in its Tag an index into S_PRINTIMAGE, and that
' array is the item data all these handlers read and write. Arrow keys move selected items in
' S_PRINTIMAGE, reposition their rectangles and set S_EDITCHECK. FormClosing then calls
' S_RET_SAVE, which rewrites the table from S_PRINTIMAGE and clears the flag.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports VB = Microsoft.VisualBasic
Imports System.Xml

Partial Public Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

    '*-------------------------------------------------------------------------------
    '*  機能      : 実行処理
    '*
    '*  返り値    :
    '*  機能説明  :
    '*  備考      :
    '*-------------------------------------------------------------------------------
    Private Sub S_RET_SAVE()
        ' Asks for confirmation, makes sure WarifuImage exists with every column, empties it, then
        ' inserts one row for each RectangleShape whose name starts with picImg.
        Dim iSetData As Integer               '現在レコード（項目情報テーブル読込）
        Dim sTable As String                  '更新テーブル名
        Dim sValue As String                  '更新レコード（項目情報テーブル読込）
        Dim iImage As Integer                 '項目情報テーブル面番号
        Dim iCommonNo As Integer              '項目データテーブル設定箇所

        '実行確認
        If MsgBoxResult.No = BasXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & BasXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & BasXML.PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
            ' Answering No returns without clearing S_EDITCHECK. The closing event never cancels,
            ' so the form still closes and the edits are not written.
            Exit Sub
        End If

        ' A table created here already has every column, including the ones added by the Else
        ' branch. It starts empty, so only the Else path needs the column upgrade and the delete.
        If PF_TABLEEXISTS("WarifuImage", 2, Nothing, False) = False Then '項目情報テーブルが存在しない場合
            PD_SQLWORK = "CREATE TABLE WarifuImage " &
                         "(AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY," &
                         "ImgTop REAL Default 0," &
                         "ImgLeft Real Default 0," &
                         "ImgHeight Real Default 0," &
                         "ImgWidth Real Default 0," &
                         "ImgType Tinyint Default 0," &
                         "ImgDataNo Integer Default 0," &
                         "Lengs Integer Default 0," &
                         "ImgText NVARCHAR(255) NULL," &
                         "ImgFontName NVARCHAR(255) NULL," &
                         "ImgFontSize Real Default 0," &
                         "ImgBold Bit Default 0," &
                         "ImgItalic bit Default 0," &
                         "ImgUnderL bit Default 0," &
                         "ImgStrike bit Default 0," &
                         "ImgColor Integer Default 0," &
                         "ImgAlign Tinyint Default 0," &
                         "ImgHenpei Integer Default 0," &
                         "ImgBmpFile NVARCHAR(255) NULL," &
                         "ImgAutoSet Tinyint Default 0," &
                         "ImgKakudo Integer Default 0," &
                         "ImgBmpHeight Real Default 0," &
                         "ImgBmpWidth Real Default 0)"
            PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
        Else
            'Add Bmp 2008/10/06
            If PF_TABLE_FIELDCHECK("WarifuImage", "ImgBmpFile", 2, Nothing) = False Then
                ' Only the presence of ImgBmpFile decides whether the five later columns are
                ' added, and all five are added together in one pass.
                PD_SQLWORK = "Alter TABLE WarifuImage Add Column ImgBmpFile NVARCHAR(255) NULL"
                PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
                'Add Angle 2008/10/08
                PD_SQLWORK = "Alter TABLE WarifuImage Add Column ImgAutoSet Tinyint Default 0"
                PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
                PD_SQLWORK = "Alter TABLE WarifuImage Add Column ImgKakudo Integer Default 0"
                PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
                PD_SQLWORK = "Alter TABLE WarifuImage Add Column ImgBmpHeight Real Default 0"
                PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
                PD_SQLWORK = "Alter TABLE WarifuImage Add Column ImgBmpWidth Real Default 0"
                PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
            End If
            ' All existing rows are removed first, so a save replaces the table's contents rather
            ' than merging. If no picImg shapes exist, the table is left empty.
            PD_SQLWORK = "Delete * From WarifuImage"
            PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
        End If

        '項目情報テーブル読込
        iSetData = 0
        ' The order of this column list must match the order in which values are appended below.
        ' For example, ImgFontName is fifth, so the font name is appended right after the four
        ' position and size values.
        sTable = "INSERT INTO WarifuImage (ImgTop,ImgLeft,ImgHeight,ImgWidth,ImgFontName,ImgFontSize,ImgType,ImgDataNo,"
        sTable &= "ImgAlign,ImgHenpei,ImgBold,ImgText,ImgColor,ImgItalic,ImgUnderL,ImgStrike,Lengs,ImgBmpFile,ImgAutoSet,ImgKakudo,ImgBmpHeight,ImgBmpWidth ) "
        iImage = 0
        iCommonNo = 0
        sValue = ""
        For Each ct As Shape In S_SHAPECONTAINER.Shapes
            If TypeOf ct Is RectangleShape Then
                '段項目の設定
                Dim crt = CType(ct, RectangleShape)
                ' In Visual Basic, comparing a string to Nothing with = also matches an empty
                ' string, so both unnamed and empty-named shapes are skipped.
                If crt.Name.ToString = Nothing Then Continue For
                '印字項目
                If crt.Name.PadRight(6).Substring(0, 6) <> "picImg" Then Continue For
                ' The Tag is implicitly converted to Integer and used as the index into
                ' S_PRINTIMAGE.
                iCommonNo = crt.Tag
                sValue = "Values("

                With S_PRINTIMAGE(iCommonNo)

                    ' The clamp writes through With into the stored record, so negative positions
                    ' are corrected in memory as well as in the saved row.
                    If .sRECTTOP < 0 Then .sRECTTOP = 0
                    sValue = sValue & .sRECTTOP & ","
                    If .sRECTLEFT < 0 Then .sRECTLEFT = 0
                    sValue = sValue & .sRECTLEFT & ","
                    sValue = sValue & .sRECTHEIGHT & ","
                    sValue = sValue & .sRECTWIDTH & ","
                    ' Vertical GDI fonts are stored with an "@" prefix on the font name, e.g. a
                    ' font named F is saved as '@F'.
                    If .sFONT.GdiVerticalFont = True Then
                        sValue = sValue & "'@" & .sFONT.Name & "',"
                    Else
                        sValue = sValue & "'" & .sFONT.Name & "',"
                    End If
                    sValue = sValue & .sFONT.Size & ","
                    sValue = sValue & .sDATATYPE & "," '０：名称、１：項目値、２：固定値
                    sValue = sValue & .sFILDSNO & "," '項目データテーブルNo
                    sValue = sValue & .sALIGNMENT & "," '左寄せ、右寄せ、中央寄せ
                    sValue = sValue & .sSCALING & ","
                    ' Concatenating a Boolean yields the text True or False, and that text is what
                    ' goes into the bit columns.
                    sValue = sValue & .sFONT.Bold & ","
                    ' Single quotes are doubled so the text stays inside the SQL literal, e.g.
                    ' it's becomes 'it''s'.
                    sValue = sValue & "'" & Replace(.sTEXT, "'", "''") & "',"
                    ' The colour is stored as a signed ARGB integer, e.g. opaque black gives
                    ' -16777216.
                    sValue = sValue & .sFONTCOLOR.ToArgb() & ","
                    sValue = sValue & .sFONT.Italic & ","
                    sValue = sValue & .sFONT.Underline & ","
                    sValue = sValue & .sFONT.Strikeout & ","
                    sValue = sValue & .sLENG & ","
                    sValue = sValue & "'" & Replace(.sIMAGEFILE, "'", "''") & "',"
                    sValue = sValue & .sAUTOSET & "," 'Add 2008/10/08
                    sValue = sValue & .sANGLE & "," 'Add 2008/10/08
                    sValue = sValue & .sIMAGEHEIGHT & "," 'Mod 2010/02/21
                    sValue = sValue & .sIMAGEWIDTH & ")"
                    PF_EXECUTENONQUERY(sTable & sValue, 2, False)

                    iImage = iImage + 1
                End With
                crt = Nothing
            End If
        Next
        ' Clearing the flag marks the data as saved, so the next FormClosing does not call the
        ' save again.
        S_EDITCHECK = False
    End Sub

    Private Sub dRSectionWarifuEdit_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' If another MDI child named fSIset is still open, nothing is restored. Otherwise every
        ' fSPset child is returned to Normal window state and the main menu is enabled again.
        Dim blChildForm As Boolean
        blChildForm = False
        'チェック
        For Each ctItem As Form In FMMain.MdiChildren
            If ctItem IsNot Me Then
                If ctItem.Name = "fSIset" Then
                    blChildForm = True
                End If
            End If
        Next
        If blChildForm = True Then
            Exit Sub
        End If
        For Each ctItem As Form In FMMain.MdiChildren
            If ctItem.Name = "fSPset" Then
                ctItem.WindowState = FormWindowState.Normal
            End If
        Next
        FMMain.FncMenu.Enabled = True
    End Sub

    '---------------------------------------------------------------------------------------
    '   機能：グラフクロージング処理
    '   備考：
    '---------------------------------------------------------------------------------------
    Private Sub dRSectionWarifuEdit_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A save is attempted only when a paper height has been set, as Load does, and only when
        ' edits are pending. The event never sets e.Cancel, so closing goes ahead whatever the
        ' save prompt returns.
        If S_PAPERSIZE_HEIGHT = 0 Then
        Else
            If S_EDITCHECK = True Then '情報編集中の場合、更新確認メッセージ
                S_RET_SAVE()
            End If
        End If
    End Sub

    Private Sub dRSectionWarifuEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' The step per key press, in the same units as sRECTLEFT and sRECTTOP, is 0.1 with Shift,
        ' 10 with Ctrl and 1 otherwise.
        Dim iMoveValue As Single = 0
        Dim blExistsBorder As Boolean = False
        Dim iCommon As Integer = 0
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim sSelImage As String
        Dim namImg() As String
        Dim t As Integer
        'キー操作による、項目の移動
        '移動条件（選択枠の存在と画面の最上段（タイトルバーの下）

        Select Case e.Modifiers
            ' Modifiers must equal Shift exactly, so Shift+Ctrl falls through to Case Else and
            ' moves by 1.
            Case Keys.Shift
                iMoveValue = 0.1
            Case Keys.Control
                iMoveValue = 10
            Case Else
                iMoveValue = 1
        End Select
        '選択枠チェック（ボーダースタイルが選択枠印でなければ実行）

        For Each ct As Shape In S_SHAPECONTAINER.Shapes
            If TypeOf ct Is RectangleShape Then
                Dim crt = CType(ct, RectangleShape)
                If crt.Tag Is Nothing Then Continue For
                If Not IsNumeric(crt.Tag.ToString) Then Continue For
                If crt.BorderStyle <> 0 Then Continue For
                blExistsBorder = True
                Exit For
            End If
        Next

        Select Case e.KeyCode
            Case Keys.Subtract
                If e.Modifiers <> Keys.Control Then Exit Sub
                ' Ctrl+Subtract halves S_RATE only while it is above 0.25, so from 1 it steps to
                ' 0.5, then 0.25, then stops. Ctrl+Add doubles it only while it is below 4: 1, 2,
                ' 4. Both then redraw the paper, resize the shapes and re-render the items, in
                ' that order.
                If S_RATE > 0.25 Then
                    S_RATE *= 0.5
                    S_PAPERDISPLAY()
                    S_RET_SHPRESIZE()
                    S_RET_PICPRINT()
                End If

            Case Keys.Add
                If e.Modifiers <> Keys.Control Then Exit Sub
                If S_RATE < 4 Then
                    S_RATE *= 2
                    S_PAPERDISPLAY()
                    S_RET_SHPRESIZE()
                    S_RET_PICPRINT()
                End If

            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                ' The names of selected, unlocked rectangles are gathered first and moved in a
                ' second pass. If none qualify, the handler exits before the edit flag is set.
                sSelImage = Nothing
                For Each ct As Shape In S_SHAPECONTAINER.Shapes
                    If TypeOf ct Is RectangleShape Then
                        Dim crt = CType(ct, RectangleShape)
                        If crt.Tag Is Nothing Then Continue For
                        If Not IsNumeric(crt.Tag.ToString) Then Continue For
                        iCommon = CInt(crt.Tag)
                        If S_PRINTIMAGE(iCommon).sLOCK = True Then Continue For '移動ロックの項目は除く
                        If crt.BorderStyle <> 0 Then Continue For
                        sSelImage &= "," & crt.Name.ToString
                        crt = Nothing
                    End If
                Next
                If sSelImage = Nothing Then Exit Sub
                ' The leading comma left by the first append is removed, e.g. ",picImg1,picImg2"
                ' becomes "picImg1,picImg2".
                sSelImage = sSelImage.Substring(1)
                namImg = sSelImage.Split(","c)
                For t = 0 To namImg.Length - 1 '移動対象マクロリスト

                    For Each ct As Shape In S_SHAPECONTAINER.Shapes
                        If ct.Name Is Nothing Then Continue For
                        If ct.Name <> namImg(t) Then Continue For '印字項目選択枠コントロール名
                        ' The cast relies on the named shape being a RectangleShape, which holds
                        ' because the names were collected only from rectangles.
                        Dim crt = CType(ct, RectangleShape)
                        iCommon = CInt(crt.Tag) '印字項目テーブルarrayNo設定
                        S_NAM = "Move" & crt.Name.ToString  '印字枠の移動枠名を設定
                        With S_PRINTIMAGE(iCommon) '移動対象の、印字項目テーブルを参照する

                            Select Case e.KeyCode
                                Case Keys.Left
                                    ' Left and Up stop at 0. Right and Down have no upper limit.
                                    .sRECTLEFT = .sRECTLEFT - iMoveValue
                                    If .sRECTLEFT < 0 Then .sRECTLEFT = 0
                                Case Keys.Right
                                    .sRECTLEFT = .sRECTLEFT + iMoveValue
                                Case Keys.Up
                                    .sRECTTOP = .sRECTTOP - iMoveValue
                                    If .sRECTTOP < 0 Then .sRECTTOP = 0
                                Case Keys.Down
                                    .sRECTTOP = .sRECTTOP + iMoveValue
                            End Select

                            ' The screen position is (offset + margin) / PD_PIXELSMM * S_RATE,
                            ' rounded when assigned to Integer. For instance, a left of 10, a
                            ' margin of 0, a PD_PIXELSMM_X of 0.5 and a rate of 2 give x = 40.
                            x = (S_PRINTIMAGE(iCommon).sRECTLEFT + S_PAPERMARGIN_LEFT) / PD_PIXELSMM_X * S_RATE
                            y = (S_PRINTIMAGE(iCommon).sRECTTOP + S_PAPERMARGIN_TOP) / PD_PIXELSMM_Y * S_RATE
                            crt.Left = x
                            crt.Top = y
                            crt = Nothing

                            Try
                            Catch ex As Exception

                            End Try
                        End With
                        ' Only the first shape with a matching name is moved for each collected
                        ' name.
                        Exit For
                    Next
                Next
                ' The items are re-rendered once after all moves, and the change is flagged so
                ' FormClosing will save it.
                S_RET_PICPRINT()
                S_EDITCHECK = True ' 情報変更フラグ（True:変更）
            Case Keys.Delete
                If blExistsBorder = True Then
                    ' Delete runs only when at least one rectangle is selected.
                    S_RET_DELETE()
                End If
        End Select
    End Sub

    Private Sub dRSectionWarifuEdit_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                ' On release of an arrow key, every selected rectangle (locked ones included) is
                ' snapped back to the position stored in its record. Its matching "Move" picture
                ' box is shown at that spot, offset by one pixel on each axis.
                S_MOV = 0   '移動距離初期化 
                Dim iCommonNo As Integer = 0
                Dim x As Integer = 0
                Dim y As Integer = 0

                For Each ct As Shape In S_SHAPECONTAINER.Shapes
                    If TypeOf ct Is RectangleShape Then
                        Dim crt = CType(ct, RectangleShape)
                        If crt.Tag Is Nothing Then Continue For '印字項目選択枠
                        If Not IsNumeric(crt.Tag.ToString) Then Continue For '印字項目選択枠
                        If crt.BorderStyle <> 0 Then Continue For '印字項目実行枠
                        iCommonNo = CInt(crt.Tag) '印字項目テーブルarrayNo設定

                        x = (S_PAPERMARGIN_LEFT + S_PRINTIMAGE(iCommonNo).sRECTLEFT) / PD_PIXELSMM_X * S_RATE
                        y = (S_PAPERMARGIN_TOP + S_PRINTIMAGE(iCommonNo).sRECTTOP) / PD_PIXELSMM_Y * S_RATE
                        crt.Left = x
                        crt.Top = y

                        S_NAM = "Move" & crt.Name.ToString  '印字枠の移動枠名を設定

                        crt = Nothing
                        Try
                            ' If no control has that name, Item returns Nothing and the access
                            ' throws. The empty Catch ignores this so the loop continues with the
                            ' next rectangle.
                            With CType(S_MAINPICTUREBOX.Controls.Item(S_NAM), PictureBox)
                                .Location = New Point(x + 1, y + 1)
                                .Visible = True
                            End With

                        Catch ex As Exception

                        End Try
                        '名称枠（移動枠）の位置を設定する
                    End If
                Next

                ' The items are re-rendered once, after all rectangles and move boxes have been
                ' repositioned.
                Call S_RET_PICPRINT()  '印字項目の再表示
        End Select

    End Sub

    Private Sub dRSectionWarifuEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim iCount As Integer = 0                                         'カウンター
        ' The order of setup matters: picCps is configured and given its handlers, the shape
        ' container is created on it, and the paper values are set before S_PAPERDISPLAY draws
        ' them.
        Dim v As System.Drawing.Size = Me.ClientSize             '-Table-
        ' （このフォームのタイトルバーを除く画面サイズ）
        Me.StartPosition = FormStartPosition.CenterParent
        'メニュー、ツールバーの初期化
        '******************************************************************

        Dim ct As ToolStripMenuItem
        Dim ctItem As ToolStripMenuItem
        Dim sep As ToolStripSeparator
        Dim iItem As Integer = 0
        Dim iSubItem As Integer = 0
        Dim sFunc As String = ""

        '***************************************************************
        '****************************************
        '　メニュー表示設定 
        '****************************************
        Text = BasXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        Font = PD_FONT_POPUP

        Me.DoubleBuffered = True
        ' With KeyPreview off, the form's own key handlers fire only while the form itself has
        ' focus. Keys pressed on picCps go to picImg_PreviewKeyDown and picImg_KeyUp instead.
        KeyPreview = False

        'ピクチャーパネルの再設定（） 2011/01/17
        picBox.Top = fncMenu.Height

        S_MAINPICTUREBOX = picCps '  印刷結果を表示するコントロール
        With S_MAINPICTUREBOX
            .BackgroundImageLayout = ImageLayout.None
            .SizeMode = PictureBoxSizeMode.AutoSize '　イメージのサイズに合わせてコントロールのサイズが自動設定される
            ' The initial bounds come from the guide controls, so the box matches the guides
            ' before the paper is drawn.
            .SetBounds(0, 0, picGuideX.Width, picGuideY.Height) '　この値で初期設定（用紙は非表示）

            AddHandler .MouseDown, AddressOf MAINPANEL_MouseDown
            AddHandler .MouseMove, AddressOf MAINPANEL_MouseMove
            AddHandler .MouseUp, AddressOf MAINPANEL_MouseUp
            AddHandler .PreviewKeyDown, AddressOf picImg_PreviewKeyDown
            AddHandler .KeyUp, AddressOf picImg_KeyUp
        End With

        S_SHAPECONTAINER = New ShapeContainer '　Shapeコントロールをいれるためのコンテナー
        With S_SHAPECONTAINER
            .Name = "cvsShp"
            .Parent = picCps
        End With

        'グラフの初期設定
        S_PAPERSIZE_WIDTH = 55   ' 用紙幅 (mm)
        ' A non-zero height here is what later allows FormClosing to save.
        S_PAPERSIZE_HEIGHT = 100   ' 用紙高 (mm)
        S_PAPERMARGIN_LEFT = 0   ' 使用可能最左段のスタート位置（transfer左端からのguideX[mm]）
        S_PAPERMARGIN_LEFT_P = 0
        S_PAPERMARGIN_TOP = 0   ' 使用可能最上段のスタート位置（topnote上端からのguideY[mm)
        S_PAPERMARGIN_TOP_P = 0

        '用紙の描画（１枚目）

        Call S_PAPERDISPLAY()
        'メニューバー再表示
        BasForm.PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu, False)
        ' メニューと、ツールバーの設定（全てのメニュー、ツールにイベント設定）
        With fncMenu

            ' fncMenu_Click is attached to each top-level item and to its direct drop-down items
            ' only, so deeper levels get no handler. The cast requires every top-level item to be
            ' a ToolStripMenuItem.
            For iCount = 0 To .Items.Count - 1
                AddHandler .Items(iCount).Click, AddressOf fncMenu_Click
                For iItem = 0 To CType(.Items.Item(iCount), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(iCount), ToolStripMenuItem).DropDownItems(iItem).Click, AddressOf fncMenu_Click
                Next
            Next
        End With
        '***************************************************************
        ' メニューと、ツールバーの設定(PopMenu)
        '***************************************************************
        '印字枠のポップメニュー
        popMenu.Items.Clear()
        Dim xeItem As Xml.XmlElement
        ' Each XML Item becomes a separator when its Index attribute starts with "Separator".
        ' Otherwise it becomes a menu item built from its Text, KeyCode and ToolTip children, with
        ' each DropDownItem child added as a sub-item. Name children are ignored.
        Dim xeSpot As XmlNodeList = BasXML.PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "PopMenu", "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        For iCount = 0 To xeSpot.Count - 1
            xeItem = xeSpot(iCount)
            sFunc = xeItem.GetAttribute("Index")
            If VB.Left(sFunc, 9) = "Separator" Then
                'セパレーター
                sep = New ToolStripSeparator
                sep.Tag = sFunc
                sep.Name = sFunc
                sep.ForeColor = SystemColors.ControlDark
                sep.Height = 4
                popMenu.Items.Add(sep)
            Else
                'メニューアイテム
                ct = New ToolStripMenuItem
                ct.Tag = sFunc
                ct.Name = sFunc
                With xeSpot.Item(iCount)
                    For iItem = 0 To .ChildNodes.Count - 1
                        Select Case .ChildNodes(iItem).Name
                            Case "Name"
                            Case "Text"
                                ct.Text = .ChildNodes(iItem).InnerText
                            Case "KeyCode"
                                ' The KeyCode text is parsed as an Integer and used directly as
                                ' the Keys value for the shortcut.
                                ct.ShortcutKeys = CType(.ChildNodes(iItem).InnerText, Integer)
                            Case "ToolTip"
                                ct.ToolTipText = .ChildNodes(iItem).InnerText
                            Case "DropDownItem"
                                ctItem = New ToolStripMenuItem
                                xeItem = .ChildNodes(iItem)
                                ctItem.Name = xeItem.GetAttribute("Index")
                                ctItem.Tag = ctItem.Name
                                For iSubItem = 0 To .ChildNodes(iItem).ChildNodes.Count - 1
                                    Select Case .ChildNodes(iItem).ChildNodes(iSubItem).Name
                                        Case "Text"
                                            ctItem.Text = .ChildNodes(iItem).ChildNodes(iSubItem).InnerText
                                        Case "ToolTip"
                                            ctItem.ToolTipText = .ChildNodes(iItem).ChildNodes(iSubItem).InnerText
                                    End Select
                                Next
                                ct.DropDownItems.Add(ctItem)
                        End Select
                    Next
                    popMenu.Items.Add(ct)
                End With
            End If
        Next
        With popMenu
            For iCount = 0 To .Items.Count - 1
                ' Separators fail the TypeOf test and get no handler. Only menu items and their
                ' direct sub-items are wired.
                If TypeOf .Items(iCount) Is ToolStripMenuItem Then
                    AddHandler .Items(iCount).Click, AddressOf fncMenu_Click
                    For iItem = 0 To CType(.Items.Item(iCount), ToolStripMenuItem).DropDownItems.Count - 1
                        AddHandler CType(.Items(iCount), ToolStripMenuItem).DropDownItems(iItem).Click, AddressOf fncMenu_Click
                    Next
                End If
            Next
        End With
        ' Sending the menu to the back changes its z-order among the form's controls.
        fncMenu.SendToBack()
    End Sub
End Class
