' Lists the fields of an external data source picked in a combo box and lets the user drop them as
' rectangle shapes onto the capture picture of the owner form. Load reads the form text, controls,
' popup menu and list headings from XML settings, then binds the combo to PD_DATATABLE_OUTLINK. A
' combo change fills listOutSide from a database table. A right-click on a selected row opens the
' popup, and its FieldAdd or LabelAdd item (or a double-click) runs an add routine. Each add
' routine places a new shape in the first ShapeContainer under picBox/picCps and hands its
' position and settings to PD_PRINTIMAGE_SET, so csOwForm must be set before any add.
Imports Microsoft.VisualBasic.PowerPacks

Public Class dSPrintOutSideField
    ''' <summary>
    ''' Owner form. Both add routines look up its "picBox" panel and the "picCps" picture box inside
    ''' it by name, so it must be assigned before a field or label is added; if it is Nothing the
    ''' lookup fails and the routine's error handler takes over.
    ''' </summary>
    Public Property csOwForm As Form = Nothing
    ''' <summary>
    ''' Filled only when control setup fails on load, to supply the text, style and title of the
    ''' error box.
    ''' </summary>
    Private sMsg As PD_XML_MSGBOX_TYPE = Nothing
#Region "******** FORMロード ********"
    ''' <summary>
    ''' Each setup stage (controls, popup menu, column headings) has its own Try, so a failure in
    ''' one shows a message and the next stage still runs. The combo binding comes last and is
    ''' outside any Try.
    ''' </summary>
    Private Sub dSPrintOutSideField_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim IwTmp As Integer


        Me.KeyPreview = True
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")
        Me.Font = PD_FONT_POPUP
        'Form のコントロール・属性設定
        Try
            ' On a False result, the error text comes from the ErrMessage XML, and the form name
            ' is appended to the title so the failing form can be identified.
            If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) = False Then
                sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage",
                                       "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
                MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        'ポップアップメニューの設定
        Try
            ' Clearing first means a repeated load does not duplicate menu entries.
            popMenu.Items.Clear()
            Dim Items As Xml.XmlNodeList
            Dim Item As Xml.XmlElement
            Dim MenuName As String = ""
            Items = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "PopMenu", "Item")

            'アイテム登録
            Dim i0 As Integer
            Dim Cnt As Integer
            Dim ia As Integer
            Dim Node As Xml.XmlNode
            Dim NodeName As String
            Dim NewItem As ToolStripMenuItem

            ' The Index attribute of each Item element becomes both Name and Tag. popMenu_Click
            ' dispatches on Name, so only an Index of "FieldAdd" or "LabelAdd" produces an action.
            For Cnt = 0 To Items.Count - 1
                Item = Items(Cnt)
                MenuName = Item.GetAttribute("Index") 'Indexでアイテムを登録する

                ' Any Index whose first nine characters are "Separator" (for example "Separator2")
                ' becomes a separator line instead of a clickable item.
                If Strings.Left(MenuName, 9) = "Separator" Then
                    Dim separater As New ToolStripSeparator
                    separater.Tag = MenuName
                    separater.Name = MenuName
                    separater.ForeColor = SystemColors.ControlDark
                    separater.Height = 4
                    popMenu.Items.Add(separater)
                Else
                    NewItem = New System.Windows.Forms.ToolStripMenuItem
                    NewItem.Tag = MenuName
                    NewItem.Name = MenuName
                    For i0 = 0 To Items(Cnt).ChildNodes.Count - 1
                        Node = Items(Cnt).ChildNodes(i0)
                        NodeName = Node.Name

                        Select Case NodeName
                            ' A Name child is accepted but ignored, because the Index attribute
                            ' already supplied the name.
                            Case "Name"

                            Case "Text"
                                NewItem.Text = Node.InnerText

                            Case "KeyCode"
                                ' The inner text is converted implicitly to a Keys value. Text
                                ' that cannot be converted throws, and the outer Catch then skips
                                ' the rest of the menu, including the handler wiring below.
                                NewItem.ShortcutKeys = Items(Cnt).ChildNodes(i0).InnerText

                            Case "ToolTip"
                                NewItem.ToolTipText = Node.InnerText

                            ' A DropDownItem child becomes a submenu entry named by its own Index
                            ' attribute, and only its Text and ToolTip children are read. Item is
                            ' pointed at this child here, but the outer loop reassigns it before
                            ' the next Item is processed.
                            Case "DropDownItem"
                                Dim DropItem As ToolStripMenuItem

                                DropItem = New ToolStripMenuItem
                                Item = Items(Cnt).ChildNodes(i0)
                                DropItem.Name = Item.GetAttribute("Index")
                                DropItem.Tag = DropItem.Name

                                For ia = 0 To Node.ChildNodes.Count - 1
                                    Select Case Node.ChildNodes(ia).Name
                                        Case "Text"
                                            DropItem.Text = Node.ChildNodes(ia).InnerText
                                        Case "ToolTip"
                                            DropItem.ToolTipText = Node.ChildNodes(ia).InnerText
                                    End Select
                                Next
                                NewItem.DropDownItems.Add(DropItem)

                        End Select
                        Node = Nothing
                    Next
                    popMenu.Items.Add(NewItem)
                End If
            Next

            'イベントハンドラの追加
            With popMenu

                ' Handlers are wired only after every item exists. Each top-level
                ' ToolStripMenuItem and each of its direct dropdown items goes to popMenu_Click;
                ' separators are skipped.
                For iwTmp = 0 To .items.Count - 1
                    If TypeOf (.Items.Item(iwTmp)) Is ToolStripMenuItem Then
                        AddHandler .Items.Item(iwTmp).Click, AddressOf popMenu_Click
                        For ia = 0 To CType(.Items.Item(iwTmp), ToolStripMenuItem).DropDownItems.Count - 1
                            AddHandler CType(.Items.Item(iwTmp), ToolStripMenuItem).DropDownItems.Item(ia).Click, AddressOf popMenu_Click
                        Next
                    End If
                Next

            End With
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        ' Kept outside the Try so the value from one Field carries over to the next when a Field
        ' has no Text child.
        Dim sColumnHead As String = ""
        'リストの項目名設定
        Try
            Dim ListNode As Xml.XmlNodeList
            ' The nth Field node configures the nth list column, so the XML Field order must match
            ' the designer's column order.
            ListNode = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & PF_XMLSTRING_INDEX("listKihon"), "Field")
            Dim intDigit As Integer
            Dim ia As Integer
            If ListNode.Count > 0 Then
                For iwTmp = 0 To ListNode.Count - 1
                    ' Only Text and Digit are read. intDigit also keeps the previous Field's value
                    ' when a Field lacks a Digit child.
                    For ia = 0 To ListNode.Item(iwTmp).ChildNodes.Count - 1
                        Select Case ListNode.Item(iwTmp).ChildNodes(ia).Name
                            Case "Text"
                                sColumnHead = ListNode.Item(iwTmp).ChildNodes(ia).InnerText
                            Case "Digit"
                                intDigit = ListNode.Item(iwTmp).ChildNodes(ia).InnerText
                        End Select
                    Next
                    listOutSide.Columns(iwTmp).Text = sColumnHead
                    ' A Digit of 0 hides the column by giving it zero width; any other value keeps
                    ' the designer width.
                    If intDigit = 0 Then
                        listOutSide.Columns(iwTmp).Width = 0
                    End If
                Next

            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        ' ValueMember and DisplayMember are set before DataSource. Assigning the source can raise
        ' SelectedValueChanged, which then fills the list for the first row.
        comboFieldSelect.ValueMember = "SetFNo"
        comboFieldSelect.DisplayMember = "SetFName"
        comboFieldSelect.DataSource = PD_DATATABLE_OUTLINK

    End Sub
#End Region

#Region "******** リストビュー内のマウスオペレーション ********"
    ''' <summary>
    ''' リストビュー内のマウスオペレーション( 左シングルクリック, 右シングルクリック )
    ''' </summary>
    Private Sub list_MouseUp(sender As Object, e As MouseEventArgs) Handles listOutSide.MouseUp
        'リスト未選択時 終了

        If listOutSide.SelectedItems.Count = 0 Then Exit Sub

        ' A left click does nothing. A right click opens the popup at the cursor. Because of the
        ' selection check above, the menu actions can always read SelectedItems(0).
        Select Case e.Button
            Case MouseButtons.Left    '左ボタンがクリックされたとき
            Case MouseButtons.Right   '右ボタンがクリックされたとき
                popMenu.Show(System.Windows.Forms.Cursor.Position)
        End Select

    End Sub
    ''' <summary>
    ''' メニュー　選択処理( アイテム、フィールド追加, ラベル追加 )
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    Public Sub popMenu_Click(eventSender As Object, eventArgs As EventArgs)
        ' DirectCast requires a ToolStripMenuItem sender, which holds for every handler attached
        ' on load. A parent item that owns a dropdown matches neither case below and does nothing.
        Dim MenuName As String = DirectCast(eventSender, ToolStripMenuItem).Name

        On Error GoTo ErrorHandle
        Select Case MenuName
            Case "FieldAdd"
                'アイテム、フィールド追加
                S_RET_IMAGE_FIELDADD()
            Case "LabelAdd"
                'ラベル追加
                S_RET_IMAGE_LABELADD()
        End Select

        Exit Sub
ErrorHandle:
        ' Any error raised inside either add routine that escapes its own handler ends up here as
        ' a message box.
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' アイテムをキャプチャ領域に追加
    ''' </summary>
    Private Sub S_RET_IMAGE_FIELDADD()

        ' Adds one rectangle per comma-separated entry in the selected link's GetOutLink value.
        ' Each rectangle is stacked under the last one and described to PD_PRINTIMAGE_SET as data
        ' type 21, 22 and so on.
        On Error GoTo ErrorHandle
        Dim ImgNo As Integer = 0
        Dim iLeft As Integer = 0
        Dim iTop As Integer = 0
        Dim iLoopC1 As Integer = 0
        Dim iLoopC2 As Integer = 0
        Dim bDataCheck As Boolean = False
        Dim sDataName As String = ""
        Dim iLenght As Integer = 0
        Dim iFildSNo As Integer = -1
        Dim iAlignMent As Integer = 0
        Dim iSelCount As Integer = 0
        Dim iBaikaSuu As Integer = 0

        Dim FormImage As Form = New Form
        Dim pictureWk As PictureBox = New PictureBox
        Dim curShape As RectangleShape
        Dim ImageInfo As PC_PRINTIMAGE_CONTEXT = New PC_PRINTIMAGE_CONTEXT
        Dim DrawFONT As Font = PD_FONT_PRINT
        Dim brush As Brush
        Dim ex_sf = New StringFormat

        'フォーム上にイメージ作成
        ex_sf.FormatFlags = StringFormatFlags.FitBlackBox
        ' The real drawing surface is found by name on the owner form, replacing the placeholder
        ' PictureBox created above.
        pictureWk = CType(CType(csOwForm.Controls("picBox"), Panel).Controls("picCps"), PictureBox)

        'DB于集手入力の場所判定
        Dim dmyRows() As DataRow
        Dim ItemVal As String
        ' The combo's SelectedValue picks the link row, and dmyRows(0) is read directly. For
        ' example, GetOutLink "a,b,c" gives iBaikaSuu 3, while a value without a comma gives 1.
        dmyRows = PD_DATATABLE_OUTLINK.Select("SetFNo='" & comboFieldSelect.SelectedValue.ToString & "'")
        ItemVal = dmyRows(0).Item("GetOutLink").ToString

        If -1 = ItemVal.IndexOf(","c) Then
            iBaikaSuu = 1
        Else
            Dim sWorkMojis() As String = ItemVal.Split(",")
            iBaikaSuu = sWorkMojis.Length
        End If
        With listOutSide
            'フォームでアイテム選択時のアイテムNo、アイテムデータを変数に格納
            iFildSNo = CInt(.Items(.SelectedItems(0).Index).SubItems(0).Text) + CInt(comboFieldSelect.SelectedValue.ToString) * 1000
            sDataName = .Items(.SelectedItems(0).Index).SubItems(1).Text
            iLenght = CInt(.Items(.SelectedItems(0).Index).SubItems(2).Text)

            ' The type text in column 3 selects the alignment code: 0, 1 and 2 for the first three
            ' types, 4 for either spelling of the memo-image type, and 0 for anything else.
            Select Case .Items(.SelectedItems(0).Index).SubItems(3).Text
                Case "文字列"
                    iAlignMent = 0
                Case "数値"
                    iAlignMent = 1
                Case "日付"
                    iAlignMent = 2
                Case "メモ画像", "ﾒﾓ画像"
                    iAlignMent = 4
                    ' For the memo-image type, the column text itself is stored as the image file
                    ' value.
                    ImageInfo.sIMAGEFILE = .Items(.SelectedItems(0).Index).SubItems(3).Text
                Case Else
                    iAlignMent = 0
            End Select

        End With
        For iLoopC2 = 1 To iBaikaSuu
            curShape = New RectangleShape
            ' Each copy gets its own data type: 21 for the first, 22 for the second, and so on.
            ImageInfo.sDATATYPE = 20 + iLoopC2 'アイテム：21
            '外部リンク記述
            ImageInfo.sFILDSNO = iFildSNo
            ' A single copy keeps the plain name with a line index of 0. Multiple copies are
            ' suffixed, so the second copy of "Price" becomes "Price[2]" with sLinesCountE 2.
            If iBaikaSuu = 1 Then
                ImageInfo.sTEXT = sDataName
                ImageInfo.sLinesCountE = 0
            Else
                ImageInfo.sTEXT = sDataName & "[" & CStr(iLoopC2) & "]"
                ImageInfo.sLinesCountE = iLoopC2
            End If

            ImageInfo.sLENG = iLenght
            ImageInfo.sFONT = DrawFONT
            ImageInfo.sFONTCOLOR = Color.FromArgb(CInt("-16777216"))
            ImageInfo.sALIGNMENT = iAlignMent
            brush = New SolidBrush(ImageInfo.sFONTCOLOR)

            '図形の左・上の算出とオブジェクトの属性設定
            For ImgNo = 0 To pictureWk.Controls.Count - 1
                If TypeOf pictureWk.Controls(ImgNo) Is ShapeContainer Then
                    'シェイプコンテナコントロール順に処理
                    With CType(pictureWk.Controls(ImgNo), ShapeContainer)
                        'シェイプコンテナ上の図形を処理
                        For iLoopC1 = 0 To .Shapes.Count - 1
                            If TypeOf (.Shapes(iLoopC1)) Is RectangleShape Then
                                With CType(.Shapes(iLoopC1), RectangleShape)
                                    ' PadRight(6) keeps Substring(0, 6) from throwing on names
                                    ' shorter than six characters.
                                    If .Name.ToString.PadRight(6).Substring(0, 6) = "picImg" Then
                                        ' iSelCount is not reset between copies. The shape added
                                        ' by the previous copy already sits in the container with
                                        ' Tag iSelCount+1, so the next copy finds it and stacks
                                        ' below it.
                                        If CInt(.Tag) > iSelCount Then '最近追加したイメージ
                                            iSelCount = .Tag     'インデックス
                                            iLeft = .Left        'アイテムの最後選択項目を取得
                                            iTop = .Top + .Height
                                        End If
                                    End If
                                End With
                            End If
                        Next

                        '作成イメージへ設定                    図形の属性設定
                        curShape.Parent = CType(pictureWk.Controls(ImgNo), ShapeContainer)
                        CType(pictureWk.Controls(ImgNo), ShapeContainer).Font = New System.Drawing.Font("メイリオ", 11)
                        Exit For     '選択したイメージにオブジェクト作成終了
                    End With
                End If
            Next        'SheypeContainerSearch

            '最後に追加されたＰＩＣ矩形選択を削除
            For ImgNo = 0 To pictureWk.Controls.Count - 1
                If TypeOf pictureWk.Controls(ImgNo) Is ShapeContainer Then
                    'シェイプコンテナ名が同じならば、その図形を共通処理
                    With CType(pictureWk.Controls(ImgNo), ShapeContainer)
                        'シェイプコンテナ上の図形を処理
                        For iLoopC1 = 0 To .Shapes.Count - 1
                            If TypeOf (.Shapes(iLoopC1)) Is RectangleShape Then
                                '図形が四角ならば、共通処理
                                With CType(.Shapes(iLoopC1), RectangleShape)
                                    If .Name.ToString.PadRight(6).Substring(0, 6) = "picImg" Then
                                        If .BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid Then
                                            .BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
                                            If bDataCheck = False Then
                                                iLeft = .Left
                                                iTop = .Top + .Height
                                                bDataCheck = True
                                            Else
                                                If iTop < .Top + .Height Then
                                                    iLeft = .Left
                                                    iTop = .Top + .Height
                                                End If
                                            End If
                                        End If
                                    End If
                                End With
                            End If
                        Next
                    End With
                End If
            Next        'SheypeContainerSearch

            'ShapeContainerに図形を追加
            curShape.Name = "picImg" & CStr(iSelCount + 1)
            curShape.Tag = iSelCount + 1 'インデックス（透明の四角にTagプロパティが無いから）

            ' When no picImg shape with a positive Tag exists, the shape starts at 18,18
            ' regardless of what the second pass found.
            If iSelCount = 0 Then

                curShape.Location = New Point(18, 18)

            Else
                curShape.Location = New Point(iLeft, iTop)

            End If
            ' A default size is set first, then replaced by PF_STRINGSIZE using the field length
            ' and an empty text.
            curShape.Size = New Size(100, 25)
            curShape.Size = PF_STRINGSIZE(curShape, DrawFONT, iLenght, "")
            curShape.BackColor = Color.Transparent
            curShape.BorderStyle = Drawing2D.DashStyle.DashDotDot '線の種類
            curShape.BorderColor = PD_PRINTIMAGE_COLOR_OUTSIDE '線の色（暗い黄色）
            curShape.SelectionColor = Color.Transparent

            ' Screen coordinates are scaled by the PD_PIXELSMM factors before being stored in the
            ' image context.
            ImageInfo.sRECTTOP = curShape.Top * PD_PIXELSMM_Y       '図形外形上DOT
            ImageInfo.sRECTLEFT = curShape.Left * PD_PIXELSMM_X      '図形外形左DOT
            ImageInfo.sRECTHEIGHT = curShape.Height * PD_PIXELSMM_Y    '図形外形高さDOT ,Sheight
            ImageInfo.sRECTWIDTH = curShape.Width * PD_PIXELSMM_X    '図形外形幅DOT
            ' Only the memo-image alignment code (4) also records an image size, equal to the
            ' scaled shape size.
            If ImageInfo.sALIGNMENT > 3 Then
                ImageInfo.sIMAGEHEIGHT = curShape.Height * PD_PIXELSMM_Y '画像サイズDOT)
                ImageInfo.sIMAGEWIDTH = curShape.Width * PD_PIXELSMM_X  '画像サイズDOT)
            End If
            ' PD_PRINTIMAGE_SET is assigned once per copy, with the context values for that copy.
            PD_PRINTIMAGE_SET = ImageInfo

            ' Only the local reference is dropped. The shape stays on screen because its Parent is
            ' the container.
            curShape = Nothing
            brush.Dispose()


            ' A throwaway TextBox named after the new index is added to the panel and removed
            ' again at once, so the panel raises its control-added and control-removed events. The
            ' "picbox" key still matches because control-collection key lookup ignores case.
            Dim DmyControl As TextBox = New TextBox
            DmyControl.Name = "DmyPic" & CStr(iSelCount + 1)
            CType(csOwForm.Controls("picbox"), Panel).Controls.Add(DmyControl)
            CType(csOwForm.Controls("picbox"), Panel).Controls.Remove(DmyControl)
        Next
        Exit Sub

' An error in any copy shows its message and skips the remaining copies.
ErrorHandle:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' ラベルをキャプチャ領域に追加
    ''' </summary>
    Private Sub S_RET_IMAGE_LABELADD()

        ' Adds one label shape for the selected row: data type 0, scaling 100, a Dash border in
        ' the label colour and a transparent fill. The field number is used as listed, without the
        ' 1000-based link offset used for fields.
        On Error GoTo ErrorHandle
        Dim ImgNo As Integer = 0
        Dim iLeft As Integer = 0
        Dim iTop As Integer = 0
        Dim iLoopC1 As Integer = 0
        Dim iLoopC2 As Integer = 0
        Dim bDataCheck As Boolean = False
        Dim sDataName As String = ""
        Dim iLenght As Integer = 0
        Dim iFildSNo As Integer = -1

        Dim FormImage As Form = New Form
        Dim pictureWk As PictureBox = New PictureBox
        Dim curShape As RectangleShape = New RectangleShape
        Dim DrawFONT As Font = PD_FONT_PRINT
        Dim ImageInfo As PC_PRINTIMAGE_CONTEXT
        Dim brush As Brush
        Dim ex_sf = New StringFormat

        ex_sf.FormatFlags = StringFormatFlags.FitBlackBox
        pictureWk = CType(CType(csOwForm.Controls("picBox"), Panel).Controls("picCps"), PictureBox)


        'フォームでアイテム選択時のアイテムNo、アイテムデータを変数に格納
        With listOutSide
            iFildSNo = CInt(.Items(.SelectedItems(0).Index).SubItems(0).Text)
            sDataName = .Items(.SelectedItems(0).Index).SubItems(1).Text
            ' The stored length is the byte count of the name as reported by P_SJis, not its
            ' character count.
            iLenght = P_SJis.GetByteCount(sDataName)
        End With
        ImageInfo.sDATATYPE = 0 'ラベル：0
        '外部リンク記述
        ImageInfo.sFILDSNO = iFildSNo
        ImageInfo.sTEXT = sDataName
        ImageInfo.sLENG = iLenght
        ImageInfo.sFONT = DrawFONT
        ImageInfo.sFONTCOLOR = Color.FromArgb(CInt("-16777216"))
        ImageInfo.sALIGNMENT = 0
        ImageInfo.sSCALING = 100
        brush = New SolidBrush(ImageInfo.sFONTCOLOR)

        '図形の左・上の算出とオブジェクトの属性設定
        For ImgNo = 0 To pictureWk.Controls.Count - 1
            If TypeOf pictureWk.Controls(ImgNo) Is ShapeContainer Then
                'シェイプコンテナコントロール順に処理
                With CType(pictureWk.Controls(ImgNo), ShapeContainer)
                    'シェイプコンテナ上の図形を処理
                    For iLoopC1 = 0 To .Shapes.Count - 1
                        If TypeOf (.Shapes(iLoopC1)) Is RectangleShape Then
                            With CType(.Shapes(iLoopC1), RectangleShape)
                                If .Name.ToString.PadRight(6).Substring(0, 6) = "picImg" Then
                                    ' iLoopC2 serves here as the highest Tag found, playing the
                                    ' role iSelCount plays in the field routine.
                                    If CInt(.Tag) > iLoopC2 Then '最近追加したイメージ
                                        iLoopC2 = CInt(.Tag)    'インデックス
                                        iLeft = .Left        'アイテムの最後選択項目を取得
                                        iTop = .Top + .Height
                                    End If
                                End If
                            End With
                        End If
                    Next

                    '作成イメージへ設定                    図形の属性設定
                    curShape.Parent = CType(pictureWk.Controls(ImgNo), ShapeContainer)
                    CType(pictureWk.Controls(ImgNo), ShapeContainer).Font = New System.Drawing.Font("メイリオ", 11)
                    Exit For     '選択したイメージにオブジェクト作成終了
                End With
            End If
        Next        'SheypeContainerSearch

        '最後に追加されたＰＩＣ矩形選択を削除
        For ImgNo = 0 To pictureWk.Controls.Count - 1
            If TypeOf pictureWk.Controls(ImgNo) Is ShapeContainer Then
                'シェイプコンテナ名が同じならば、その図形を共通処理
                With CType(pictureWk.Controls(ImgNo), ShapeContainer)
                    'シェイプコンテナ上の図形を処理
                    For iLoopC1 = 0 To .Shapes.Count - 1
                        If TypeOf (.Shapes(iLoopC1)) Is RectangleShape Then
                            '図形が四角ならば、共通処理
                            With CType(.Shapes(iLoopC1), RectangleShape)
                                If .Name.ToString.PadRight(6).Substring(0, 6) = "picImg" Then
                                    If .BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid Then
                                        .BorderStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
                                        If bDataCheck = False Then
                                            iLeft = .Left
                                            iTop = .Top + .Height
                                            bDataCheck = True
                                        Else
                                            If iTop < .Top + .Height Then
                                                iLeft = .Left
                                                iTop = .Top + .Height
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Next
                End With
            End If
        Next        'SheypeContainerSearch

        'ShapeContainerに図形を追加
        curShape.Name = "picImg" & CStr(iLoopC2 + 1)
        curShape.Tag = iLoopC2 + 1 'インデックス（透明の四角にTagプロパティが無いから）

        If iLoopC2 = 0 Then

            curShape.Location = New Point(18, 18)

        Else
            curShape.Location = New Point(iLeft, iTop)

        End If
        curShape.Size = New Size(100, 25)
        ' The size is computed from the label text itself, with a length of 0.
        curShape.Size = PF_STRINGSIZE(curShape, DrawFONT, 0, sDataName)
        curShape.BackColor = Color.Transparent
        curShape.BorderStyle = Drawing2D.DashStyle.Dash '線の種類
        curShape.BorderColor = PD_PRINTIMAGE_COLOR_LABEL '線の色（暗い黄色）
        curShape.SelectionColor = Color.Transparent
        curShape.FillStyle = FillStyle.Transparent

        ImageInfo.sRECTTOP = curShape.Top * PD_PIXELSMM_Y       '図形外形上DOT
        ImageInfo.sRECTLEFT = curShape.Left * PD_PIXELSMM_X      '図形外形左DOT
        ImageInfo.sRECTHEIGHT = curShape.Height * PD_PIXELSMM_Y    '図形外形高さDOT ,Sheight
        ImageInfo.sRECTWIDTH = curShape.Width * PD_PIXELSMM_X    '図形外形幅DOT

        PD_PRINTIMAGE_SET = ImageInfo

        'フォーム上にイメージ作成
        curShape = Nothing


        Dim DmyControl As TextBox = New TextBox
        DmyControl.Name = "DmyPic" & CStr(iLoopC2 + 1)
        CType(csOwForm.Controls("picbox"), Panel).Controls.Add(DmyControl)
        CType(csOwForm.Controls("picbox"), Panel).Controls.Remove(DmyControl)
        Exit Sub

' Unlike the field routine, errors are cleared silently with no message.
ErrorHandle:
        Err.Clear()
        Exit Sub
    End Sub
#End Region
#Region "**** フィールド設定部コンボボックス選択処理 ******************************************************"
    ''' <summary>
    ''' Rebuilds listOutSide for the link chosen in the combo, leaving it empty whenever a lookup
    ''' finds nothing.
    ''' </summary>
    Private Sub comboFieldSelect_SelectedValueChanged(sender As Object, e As EventArgs) Handles comboFieldSelect.SelectedValueChanged
        Dim iSetFno As Integer = 0
        Dim sSetNo As String
        Dim sFname As String
        Dim sFLeng As String
        Dim sFType As String
        Dim sFKubun As String
        Dim sWork As String
        Dim iLoopC1 As Integer
        Dim iLoopC2 As Integer

        'リストビューの画面削除
        listOutSide.Items.Clear()

        ' An empty combo text leaves the list cleared.
        If comboFieldSelect.Text = "" Then Exit Sub


        Dim dmyRows() As DataRow
        Dim ItemVal As String
        dmyRows = PD_DATATABLE_OUTLINK.Select("SetFNo='" & comboFieldSelect.SelectedValue.ToString & "'")
        If dmyRows.Length = 0 Then Exit Sub
        ' The next step takes the three characters following the 外部 marker in ItemVal, and CInt
        ' normalises them. For example, "外部012" looks up OutSideNo "12".
        ItemVal = dmyRows(0).Item("GetOutLink").ToString

        '▼項目検索
        sWork = ItemVal.Substring(ItemVal.IndexOf("外部") + 2, 3)
        '▼項目の実情報を取得
        dmyRows = PD_DATATABLE_OUTSIDE.Select("OutSideNo='" & CInt(sWork).ToString & "'")
        ' No matching external entry leaves the list empty.
        If dmyRows.Length = 0 Then Exit Sub

        '選択された外部データが存在している時
        If dmyRows(0).Item("FileCheck") Then
            ' When FileCheck is true, the data folder's .mdb named after OutsideName is opened,
            ' and its SMMask rows with F_Dnp False are read in F_NO order. Otherwise a FileNothing
            ' message is shown from the DspMessage XML.
            Dim OSLDB As OleDb.OleDbConnection
            Dim sCommand As OleDb.OleDbDataAdapter
            Dim sTable As DataTable
            Dim sNewItem As ListViewItem
            Dim sData() As String
            'データベース更新中、または、再起動後にスタート
            PD_SQLWORK = "SELECT * FROM SMMask Where F_Dnp = False ORDER BY F_NO"
            OSLDB = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & dmyRows(0).Item("OutsideName").ToString & ".mdb")
            sCommand = New OleDb.OleDbDataAdapter(PD_SQLWORK, OSLDB)
            sTable = New DataTable
            ' Fill opens and closes the connection by itself, so no explicit Open is needed.
            sCommand.Fill(sTable)
            sNewItem = New ListViewItem()

            sWork = dmyRows(0).Item("OutsideSQL").ToString
            ' A "D_No" prefix plus the following separator (five characters in all) is removed
            ' before the column list is split.
            If sWork.Substring(0, 4) = "D_No" Then
                sNewItem = New ListViewItem()
                With sNewItem
                    .Text = 0.ToString
                    .SubItems.Add("登録番号")
                    .SubItems.Add(8.ToString)
                    .SubItems.Add("数値")
                End With
                sWork = sWork.Substring(5)
            End If
            ' Only the number of comma entries matters: with three entries, rows 0 to 2 of the
            ' ordered table are listed, so the table must hold at least that many rows.
            sData = sWork.Split(",")
            With sTable
                For iLoopC1 = 0 To sData.Length - 1
                    sSetNo = .Rows(iLoopC1).Item("F_No").ToString
                    sFname = .Rows(iLoopC1).Item("F_Name").ToString
                    sFLeng = .Rows(iLoopC1).Item("F_Leng").ToString
                    sFType = .Rows(iLoopC1).Item("F_Type").ToString
                    sFKubun = .Rows(iLoopC1).Item("F_Section").ToString

                    ' The subitem order (number, name, length, type) is the column order that
                    ' S_RET_IMAGE_FIELDADD reads through SubItems 0 to 3.
                    sNewItem = New ListViewItem()
                    With sNewItem
                        .Text = sSetNo
                        .SubItems.Add(sFname)
                        .SubItems.Add(sFLeng)
                        .SubItems.Add(sFType)
                    End With
                    listOutSide.Items.Add(sNewItem)

                Next
            End With

            ' The table, adapter and connection are released before the handler returns.
            sTable.Dispose()
            sCommand.Dispose()
            OSLDB.Dispose()
        Else
            '外部がなければ、メッセージを表示
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form",
                                        "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"))
        End If

    End Sub

#End Region

    ''' <summary>
    ''' A double-click acts as the FieldAdd menu choice, adding the double-clicked row as a field.
    ''' </summary>
    Private Sub listOutSide_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles listOutSide.MouseDoubleClick
        S_RET_IMAGE_FIELDADD()
    End Sub
End Class
