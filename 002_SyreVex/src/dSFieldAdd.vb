' Lets the user pick a field, fixed item, memo or list entry from tabbed list views and adds it to
' the layout of the calling form as a new shape or picture box. ShowDialog records the owner,
' which decides between print-image mode and card-input mode. Load then fills the lists from the
' shared mask, memo and XML message tables. A double-click, a popup menu item or a function menu
' item calls one of the S_RET_* routines. In print-image mode these append a DataRow to
' csDATATABLE_ADDITEM, or fill a PC_PRINTIMAGE_CONTEXT when only the shape container is set; in
' card mode they fill a PD_CARD_CONTROL slot. Each routine sets S_ADD so that closing the dialog
' returns OK.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports SyreVex.basXML
Imports SyreVex.basOledb
Imports SyreVex.BasConst

''' <summary>
''' The caller must set Custom_FORM, and either Custom_PictureBox or Custom_CONT, before ShowDialog,
''' because Load and the add routines read these fields to find the design surface.
''' </summary>
Public Class dSFieldAdd
    ''' <summary>
    ''' Holds the owner's Name, set by ShowDialog(FormOwner); its value decides BolPrintImage.
    ''' </summary>
    Private FormOwnerName As String            '呼び出し元フォームの名称を記録
    Private FormOwnerForm As Form              '呼び出し元のフォームオブジェクト
    ''' <summary>
    ''' Shape container of the older design surface; the *_OLD routines, the warifu routine and the
    ''' card-mode routines scan its Shapes and add RectangleShapes to it.
    ''' </summary>
    Public Custom_CONT As Microsoft.VisualBasic.PowerPacks.ShapeContainer = Nothing  'フォームが使用するコンテナシェイプコントロール
    ''' <summary>
    ''' Target design form; its Name selects the warifu branches, and card mode takes its Font and
    ''' ClientSize for new controls.
    ''' </summary>
    Public Custom_FORM As Form = Nothing
    ''' <summary>
    ''' Panel of the picture-box surface; after each print-image addition a dummy TextBox is added
    ''' to it and removed again.
    ''' </summary>
    Public Custom_PANL As Panel = Nothing
    ''' <summary>
    ''' When this is set, the popup menu and double-click use the DataRow/PictureBox routines
    ''' instead of the *_OLD shape routines.
    ''' </summary>
    Public Custom_PictureBox As PictureBox = Nothing
    ''' <summary>
    ''' True means print-image mode: the function menu is shown, all tabs stay visible and the add
    ''' routines build print items. False means card-input mode, where the add routines go straight
    ''' to S_RET_FORM_*.
    ''' </summary>
    Private BolPrintImage As Boolean = False
    Private Const C_OBJ_NONSELECT As DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
    Private Const C_OBJ_RETSELECT As DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
    ''' <summary>
    ''' Set by every successful add in this dialog; FormClosing turns it into DialogResult.OK, so
    ''' the caller can tell whether anything was added.
    ''' </summary>
    Dim S_ADD As Boolean = False
    ''' <summary>
    ''' Pixel offsets of the printable origin on the design surface; new items start here when
    ''' nothing is selected, and the picture-box field routine subtracts them before converting to
    ''' print units.
    ''' </summary>
    Public Property csMarginTop() As Integer
    Public Property csMarginLeft() As Integer
    ''' <summary>
    ''' Item table of the picture-box surface. The code reads CtlDelete, ImgLock, CtlSelect and
    ''' CtlObj, and fills the Img*, Ctl*, Digit, Font and FontColor columns of new rows. Its row
    ''' count is the tag and name suffix of the next item.
    ''' </summary>
    Public csDATATABLE_ADDITEM As DataTable = Nothing
    Dim S_PRINTIMAGE(499) As PC_PRINTIMAGE_CONTEXT
    Dim sMsg As PD_XML_MSGBOX_TYPE = Nothing

    '******************************************************************
    '＊name           ： Sub ShowDialog
    '＊summary        ： 呼び出し元フォームを記録して項目追加一覧を表示
    '＊create date    ： 2010/10/014
    '******************************************************************
    Public Overloads Sub ShowDialog(ByVal FormOwner As Windows.Forms.Form)
        ' Any owner named other than "fSCset" switches the dialog into print-image mode. Only the
        ' name is compared, so two different forms sharing that name behave alike.
        FormOwnerName = FormOwner.Name
        FormOwnerForm = FormOwner
        If FormOwnerName <> "fSCset" Then
            BolPrintImage = True
        End If
        ' Calls the base modal ShowDialog; Load runs now, so BolPrintImage must already be set,
        ' because Load reads it for the title and the tabs.
        Me.ShowDialog()
    End Sub

    '******************************************************************
    '＊name           ： Sub SMenuBar
    '＊summary        ： メニューバー初期表示をするプロシージャです。
    '＊create date    ： 2009/12/24
    '******************************************************************
    Private Sub SMenuBar(Optional ByVal bolCls As Boolean = False)
        ' Errors while building the menu are ignored, so a failed Add leaves fewer items rather
        ' than stopping Load.
        On Error Resume Next
        Dim I As Integer = 0
        Dim sParentName As String = Nothing
        ' The item names popMenu0 and popMenu1 are the keys that PopMenu_Click dispatches on, and
        ' popMenu_Opening reaches the items by index 0 and 1, so the order and the names must stay
        ' in step with both.
        With popMenu
            .Items.Add("追加")
            .Items(0).Name = "popMenu0"
            .Items.Add("ラベル作成")
            .Items(1).Name = "popMenu1"
        End With

        With popMenu
            'ToolStripMenuItems OnClick
            For I = 0 To .Items.Count - 1
                ' Both items share one handler; the item's Name, not its text, picks the action.
                AddHandler .Items(I).Click, AddressOf PopMenu_Click
            Next
        End With
    End Sub
    '******************************************************************
    '＊name           ： Sub PopMenu_Click
    '＊summary        ： ポップアップメニューの設定
    '＊create date    ： 2010/10/12
    '******************************************************************
    Public Sub PopMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The sender is cast before On Error is active, so a sender that is not a
        ' ToolStripMenuItem raises an exception outside the handler.
        Dim Index As String = CType(eventSender, ToolStripMenuItem).Name
        ' The add routines called below have no handler of their own (the new picture-box ones) or
        ' their own (the *_OLD ones). Errors escaping them land here and are shown as a message
        ' box.
        On Error GoTo sPopMenu_Click_Err

        Select Case Index
            Case "popMenu0"         '項目追加
                ' Choosing by Custom_PictureBox keeps the menu on the same surface type as the
                ' caller: PictureBox and DataRow when it is set, RectangleShape in Custom_CONT
                ' otherwise.
                If Custom_PictureBox IsNot Nothing Then
                    S_RET_IMAGE_FIELDADD()
                Else
                    S_RET_IMAGE_FIELDADD_OLD()
                End If
            Case "popMenu1"
                If Custom_PictureBox IsNot Nothing Then
                    S_RET_IMAGE_LABELADD()
                Else
                    S_RET_IMAGE_LABELADD_OLD()
                End If
        End Select
Exit Sub
' Shows Err.Description and ends the handler; any partial addition made before the error is left
' as it is.
sPopMenu_Click_Err:
        MsgBox(Err.Description)
    End Sub

    '******************************************************************
    '＊name           ： Sub dSFieldAdd_FormClosing
    '＊create date    ： 2010/10/14
    '******************************************************************
    Private Sub dSFieldAdd_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Overrides whatever DialogResult closing would give, but only after an addition; with no
        ' addition the close keeps its own result, for example Cancel from the window's close box.
        If S_ADD Then Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    '******************************************************************
    '＊name           ： Sub dSFieldAdd_Load
    '＊summary        ： 含項目追加一覧表示準備
    '＊create date    ： 2010/10/014
    '******************************************************************
    Private Sub dSFieldAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fills the five list views. Rows of lstDFld1 to lstDFld3 are number, name, length and
        ' type, sometimes with a fifth "True" column. lstDFld4 holds memos and lstDFld5 the XML
        ' list entries. The tabs are then hidden as the mode requires, and the mouse handlers are
        ' attached.
        Dim intCNT As Integer = Nothing
        Dim strNo As String = Nothing
        Dim strName As String = Nothing
        Dim strLeng As String = Nothing
        Dim strType As String = Nothing
        Dim strSection As String = Nothing
        Dim Index1 As Integer = Nothing
        Dim P_Count As Integer = Nothing
        Dim iNode As XmlNodeList
        Dim sTAB() As String
        Dim lstD As New ListView
        Dim ioItem As ListViewItem
        Dim intI As Integer = Nothing
        ' Wraps tabSet; the indexes given to ChangeTabPageVisible below count the tab pages from
        ' 0, so pages 1 to 4 are every page after the first.
        Dim objTabFunc As New TabPageManager(tabSet)

        ' The font is set again further down. The form font is set first so that menu and title
        ' setup already use the popup font.
        Me.Font = PD_FONT_POPUP

        ' Print-image mode takes the "Print" title text and a function menu built from the XML;
        ' card mode takes the "Card" title text and hides that menu.
        If BolPrintImage Then
            Me.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Form", "Text" & PF_XMLSTRING_INDEX("Print"))
            ' PF_MENUSTRIPSET returning False only shows a message; the loop below still attaches
            ' handlers to whatever items are in fncMenu.
            If PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sDspMessageXML, Name, "", fncMenu, True) = False Then
                MsgBox("Function Set Err")
            End If
            With fncMenu
                For intI = 0 To .Items.Count - 1
                    AddHandler .Items(intI).Click, AddressOf fncMenu_Click
                    ' Both the top-level items and their drop-down children go to fncMenu_Click,
                    ' which dispatches on Tag, so a top-level item with no Tag is not handled.
                    For P_Count = 0 To CType(.Items(intI), ToolStripMenuItem).DropDownItems.Count - 1
                        AddHandler CType(.Items(intI), ToolStripMenuItem).DropDownItems(P_Count).Click, AddressOf fncMenu_Click
                    Next
                Next
                ' Sent to the back so that it does not cover the other controls docked on the
                ' form.
                .SendToBack()
            End With
        Else
            ' The function menu is hidden in card mode, so the LabelAdd/Close commands are
            ' reachable only in print-image mode.
            Me.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Form", "Text" & PF_XMLSTRING_INDEX("Card"))
            fncMenu.Visible = False
        End If
        '   メニューバーの表示
        SMenuBar()

        Me.Font = PD_FONT_POPUP
        tabSet.Font = PD_FONT_POPUP
        lstDFld1.Font = PD_FONT_POPUP

        ioItem = New ListViewItem
        iNode = Nothing

        ' Warifu forms get their own list and return early, so none of the mask, memo or list-view
        ' data below is loaded for them.
        If Custom_FORM IsNot Nothing Then
            If "dRSectionWarifuFormat" = Custom_FORM.Name OrElse "dRSectionWarifuEdit" = Custom_FORM.Name Then
                ' Only the first tab stays visible; S_RET_IMAGE_FIELDADD and S_RET_WARIFU_FEILDADD
                ' both read lstDFld1 in this mode.
                objTabFunc.ChangeTabPageVisible(1, False)
                objTabFunc.ChangeTabPageVisible(2, False)
                objTabFunc.ChangeTabPageVisible(3, False)
                objTabFunc.ChangeTabPageVisible(4, False)
                lstDFld1.Items.Clear()
                ' Each Item node's first child holds tab-separated text. The code uses at least
                ' four fields: field 3 is the item number, fields 0 to 2 are name, length and
                ' type, and a fixed "True" column is added.
                iNode = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Warifu", "Item")
                For P_Count = 0 To iNode.Count - 1
                    ' An entry with fewer than four tab-separated fields makes sTAB(3) throw; Load
                    ' has no error handler, so the exception leaves Load.
                    sTAB = Split(iNode.Item(P_Count).FirstChild.InnerText, vbTab)
                    ioItem = New ListViewItem
                    With ioItem
                        ' Field 3 is the display number; the warifu add routines subtract 1 from
                        ' it to get a zero-based field number.
                        .Text = sTAB(3)
                        .SubItems.Add(sTAB(0))
                        .SubItems.Add(sTAB(1))
                        .SubItems.Add(sTAB(2))
                        .SubItems.Add("True")
                    End With
                    lstDFld1.Items.Add(ioItem)
                Next
                'ListView イベント設定
                AddHandler lstDFld1.MouseDoubleClick, New MouseEventHandler(AddressOf lstDFld_MouseDoubleClick)
                AddHandler lstDFld1.MouseUp, New MouseEventHandler(AddressOf lstDFld_MouseUp)
                ' Returning here skips the handler wiring at the end of Load, so only lstDFld1
                ' reacts to the mouse on warifu forms.
                Return
            End If
        End If

        ' The registration-number row with number 0 is added first to lstDFld1 and lstDFld3; the
        ' card-mode field routine treats number 0 as a field that needs no mask setting lookup.
        ioItem = New ListViewItem
        'レイアウト設定がない場合
        With ioItem
            .Text = 0.ToString
            .SubItems.Add("登録番号")
            .SubItems.Add(8.ToString)
            .SubItems.Add("数値")
            .SubItems.Add("True")
        End With
        ' Clearing right before the first Add discards any rows the designer placed in the list.
        lstDFld1.Items.Clear()
        lstDFld1.Items.Add(ioItem)

        ' A separate ListViewItem is built for lstDFld3, because one item cannot belong to two
        ' list views at once.
        ioItem = New ListViewItem
        With ioItem
            .Text = 0.ToString
            .SubItems.Add("登録番号")
            .SubItems.Add(8.ToString)
            .SubItems.Add("数値")
            .SubItems.Add("True")
        End With
        ' lstDFld3 has the same leading row, then only the mask rows marked as sections.
        lstDFld3.Items.Clear()
        lstDFld3.Items.Add(ioItem)

        ' Every mask row goes to lstDFld1; a row goes to lstDFld3 only when F_Section reads
        ' "True". The inner loop builds a new item for each list for the reason given above.
        Dim P_DrMaskBas As DataTable = PD_DATATABLE_MASKBAS
        For intCNT = 0 To P_DrMaskBas.Rows.Count - 1
            strNo = P_DrMaskBas.Rows(intCNT).Item("F_No").ToString
            strName = P_DrMaskBas.Rows(intCNT).Item("F_Name").ToString
            strLeng = P_DrMaskBas.Rows(intCNT).Item("F_Leng").ToString
            strType = P_DrMaskBas.Rows(intCNT).Item("F_Type").ToString
            strSection = P_DrMaskBas.Rows(intCNT).Item("F_Section").ToString
            ' Index1 picks the target list: 1 adds to lstDFld1 always, and 2 adds to lstDFld3 only
            ' for section rows. A row with F_Section "False" is therefore built twice but added
            ' once.
            For Index1 = 1 To 2
                ioItem = New ListViewItem
                With ioItem
                    .Text = strNo
                    .SubItems.Add(strName)
                    .SubItems.Add(strLeng)
                    .SubItems.Add(strType)
                End With
                Select Case Index1
                    Case 1
                        lstDFld1.Items.Add(ioItem)
                    Case 2
                        ' The section flag is compared as text, so it must format as "True"
                        ' exactly; any other value, including DBNull, keeps the row out of
                        ' lstDFld3.
                        If P_DrMaskBas.Rows(intCNT).Item("F_Section").ToString = "True" Then
                            lstDFld3.Items.Add(ioItem)
                        End If
                End Select
            Next Index1
        Next
        P_DrMaskBas = Nothing

        ' Without the lines setting, lstDFld2 stays empty and its tab (index 1) is hidden, so the
        ' lines repeat in the add routines can only come from a visible tab.
        If PD_SYSTEM_SETTING.sLinesCheck Then
            Dim P_DrMaskDbl As DataTable = PD_DATATABLE_MASKDBL
            For intCNT = 0 To P_DrMaskDbl.Rows.Count - 1
                strNo = P_DrMaskDbl.Rows(intCNT).Item("F_No").ToString
                strName = P_DrMaskDbl.Rows(intCNT).Item("F_Name").ToString
                strLeng = P_DrMaskDbl.Rows(intCNT).Item("F_Leng").ToString
                strType = P_DrMaskDbl.Rows(intCNT).Item("F_Type").ToString
                ioItem = New ListViewItem
                With ioItem
                    .Text = strNo
                    .SubItems.Add(strName)
                    .SubItems.Add(strLeng)
                    .SubItems.Add(strType)
                End With
                lstDFld2.Items.Add(ioItem)
            Next
            P_DrMaskDbl = Nothing
        Else
            ' Hiding page 1 also keeps popMenu_Opening and the add routines from ever seeing
            ' "tabPage2" selected in this mode.
            objTabFunc.ChangeTabPageVisible(1, False)
        End If

        ' Only the row count of the all-fields table is used: the work serial row gets the next
        ' number after it, for example 37 rows give number 38.
        Dim P_DrMaskAll As DataTable = PD_DATATABLE_MASKALL
        ' This number is shown only; the add routines recognise the row by its name "作業連番" and
        ' store 501 for it.
        strNo = (P_DrMaskAll.Rows.Count + 1).ToString
        P_DrMaskAll = Nothing

        ioItem = New ListViewItem
        With ioItem
            .Text = strNo
            .SubItems.Add("作業連番")
            .SubItems.Add(8.ToString)
            .SubItems.Add("数値")
            .SubItems.Add("True")
        End With
        lstDFld1.Items.Add(ioItem)

        ' lngKmknbr is not declared in this method, so it must be a variable visible from the
        ' class. The loop adds five fixed items numbered 511 to 515 to both lstDFld1 and lstDFld3,
        ' each with its own name, length and type.
        For lngKmknbr = 511 To 515
            Select Case lngKmknbr
                Case 511
                    strNo = 511.ToString
                    strName = "区分番号".ToString
                    strLeng = "6"
                    strType = "数値"
                    strSection = "True"
                Case 512
                    strNo = 512.ToString
                    strName = "印刷順番".ToString
                    strLeng = "8"
                    strType = "数値"
                    strSection = "True"
                Case 513
                    strNo = 513.ToString
                    strName = "区分区切".ToString
                    strLeng = "6"
                    strType = "文字列"
                    strSection = "True"
                Case 514
                    strNo = 514.ToString
                    strName = "着店/仕分CD".ToString
                    strLeng = "7"
                    strType = "文字列"
                    strSection = "True"
                Case 515
                    strNo = 515.ToString
                    strName = "区分分類".ToString
                    strLeng = "6"
                    strType = "文字列"
                    strSection = "True"
            End Select

            ' As with the mask rows, a separate item is built for each list; here both lists
            ' always receive it.
            For Index1 = 1 To 2
                ioItem = New ListViewItem
                With ioItem
                    .Text = strNo
                    .SubItems.Add(strName)
                    .SubItems.Add(strLeng)
                    .SubItems.Add(strType)
                End With
                Select Case Index1
                    Case 1
                        lstDFld1.Items.Add(ioItem)
                    Case 2
                        lstDFld3.Items.Add(ioItem)
                End Select
            Next Index1
        Next lngKmknbr
        ' Memos fill lstDFld4: number, memo text, length and the MEM_FILE value in the type
        ' column. A non-empty MEM_FILE later makes the add routines treat the entry as a memo
        ' image.
        Dim P_DrMemo As DataTable = PD_DATATABLE_MEMO
        For intCNT = 0 To P_DrMemo.Rows.Count - 1
            strNo = P_DrMemo.Rows(intCNT).Item("MEM_NO").ToString
            strName = P_DrMemo.Rows(intCNT).Item("MEM_TEXT").ToString
            ' The length is the byte count of the text under P_SJis, not its character count, so
            ' double-byte characters count more than once.
            strLeng = P_SJis.GetByteCount(P_DrMemo.Rows(intCNT).Item("MEM_TEXT").ToString).ToString
            strType = P_DrMemo.Rows(intCNT).Item("MEM_FILE").ToString
            ioItem = New ListViewItem
            With ioItem
                .Text = strNo
                .SubItems.Add(strName)
                .SubItems.Add(strLeng)
                .SubItems.Add(strType)
            End With
            lstDFld4.Items.Add(ioItem)
        Next
        P_DrMemo = Nothing
        Index1 = 1

        ' List-view entries are numbered 1, 2, 3 and so on by position. Fields 0 to 3 of each
        ' tab-separated text fill subitems 1 to 4, and field 4, when present, fills subitem 5.
        iNode = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "ListView", "Item")
        For P_Count = 0 To iNode.Count - 1
            ioItem = New ListViewItem
            With ioItem
                ' The position number is only for display; the add routines read the field number
                ' from subitem 5 for this list.
                .Text = (P_Count + 1).ToString
                ' Tab-separated fields: 0 and 3 are display columns, 1 is the length, 2 the item
                ' text and 3 the type name. The add routines read them as SubItems(2), (3) and
                ' (4).
                sTAB = Split(iNode.Item(P_Count).FirstChild.InnerText, vbTab)
                .SubItems.Add(sTAB(0))
                .SubItems.Add(sTAB(1))
                .SubItems.Add(sTAB(2))
                .SubItems.Add(sTAB(3))
                ' Entries with only four fields get no subitem 5, yet both field-add routines read
                ' SubItems(5) for this list.
                If sTAB.Length > 4 Then .SubItems.Add(sTAB(4))
            End With
            lstDFld5.Items.Add(ioItem)
        Next
        ' In the MS8201 menu, the first entry whose field number (subitem 5) is "18" is removed,
        ' and the loop stops at once so that the removal does not shift indexes under it.
        If "MS8201" = PD_SYORI.sMenuRet Then
            For P_Count = 0 To lstDFld5.Items.Count - 1
                ' Reading SubItems(5) throws for an entry without a fifth field; such an entry
                ' before the match ends Load with an exception.
                If "18" = lstDFld5.Items(P_Count).SubItems(5).Text Then
                    lstDFld5.Items.RemoveAt(P_Count)
                    Exit For
                End If
            Next
        End If

        ' The number column is right-aligned in all five lists.
        lstDFld1.Columns(0).TextAlign = HorizontalAlignment.Right
        lstDFld2.Columns(0).TextAlign = HorizontalAlignment.Right
        lstDFld3.Columns(0).TextAlign = HorizontalAlignment.Right
        lstDFld4.Columns(0).TextAlign = HorizontalAlignment.Right
        lstDFld5.Columns(0).TextAlign = HorizontalAlignment.Right

        ' Card mode keeps only the first tab. The card-mode field and label routines read lstDFld1
        ' only.
        If BolPrintImage = False Then
            objTabFunc.ChangeTabPageVisible(1, False)
            objTabFunc.ChangeTabPageVisible(2, False)
            objTabFunc.ChangeTabPageVisible(3, False)
            objTabFunc.ChangeTabPageVisible(4, False)
        End If
        'ListView イベント設定
        AddHandler lstDFld1.MouseDoubleClick, New MouseEventHandler(AddressOf lstDFld_MouseDoubleClick)
        ' Double-click adds the selected field; right-button release opens the popup. Each handler
        ' reads the list from the selected tab, not from the sender.
        AddHandler lstDFld1.MouseUp, New MouseEventHandler(AddressOf lstDFld_MouseUp)
        AddHandler lstDFld2.MouseDoubleClick, New MouseEventHandler(AddressOf lstDFld_MouseDoubleClick)
        AddHandler lstDFld2.MouseUp, New MouseEventHandler(AddressOf lstDFld_MouseUp)
        AddHandler lstDFld3.MouseDoubleClick, New MouseEventHandler(AddressOf lstDFld_MouseDoubleClick)
        AddHandler lstDFld3.MouseUp, New MouseEventHandler(AddressOf lstDFld_MouseUp)
        AddHandler lstDFld4.MouseDoubleClick, New MouseEventHandler(AddressOf lstDFld_MouseDoubleClick)
        AddHandler lstDFld4.MouseUp, New MouseEventHandler(AddressOf lstDFld_MouseUp)
        AddHandler lstDFld5.MouseDoubleClick, New MouseEventHandler(AddressOf lstDFld_MouseDoubleClick)
        AddHandler lstDFld5.MouseUp, New MouseEventHandler(AddressOf lstDFld_MouseUp)

    End Sub

    ''' <summary>
    ''' Dispatches on each item's Tag as set by PF_MENUSTRIPSET; Tags other than "LabelAdd" and
    ''' "Close" do nothing.
    ''' </summary>
    Private Sub fncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' Tag.ToString throws on an item with no Tag; no error handler is active in this method.
        Select Case CType(Sender, ToolStripMenuItem).Tag.ToString
            Case "LabelAdd"
                S_RET_IMAGE_LABELNEW()
            ' Close runs FormClosing, so DialogResult becomes OK if something was added. The form
            ' is then disposed.
            Case "Close"
                Close()
                Dispose()
            Case Else
        End Select
    End Sub


    ''' <summary>
    ''' Opens the popup menu only on right-button release; popMenu_Opening then enables the items
    ''' from the selection on the current tab.
    ''' </summary>
    Private Sub lstDFld_MouseUp(sender As Object, e As MouseEventArgs)
        'ボタン判定
        Select Case e.Button
            ' The empty Right case falls through to showing the menu; every other button leaves
            ' through Case Else.
            Case System.Windows.Forms.MouseButtons.Right
            Case Else
                Exit Sub
        End Select

        'ポップアップメニューの表示
        popMenu.Show(Cursor.Position)

    End Sub

    ''' <summary>
    ''' リストビューでダブルクリックされた場合に入力項目を追加します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lstDFld_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        ' Only the warifu edit form routes to S_RET_WARIFU_FEILDADD. The warifu format form goes
        ' through S_RET_IMAGE_FIELDADD, which has its own warifu branch.
        If Custom_FORM IsNot Nothing Then
            If "dRSectionWarifuEdit" = Custom_FORM.Name Then
                S_RET_WARIFU_FEILDADD()
                Exit Sub
            End If
        End If
        ' Errors in these routines are not caught here: S_RET_IMAGE_FIELDADD has no handler, so
        ' its exceptions leave this event handler, while the *_OLD routines report theirs
        ' themselves.
        If Custom_PictureBox IsNot Nothing Then
            S_RET_IMAGE_FIELDADD()
        Else
            S_RET_IMAGE_FIELDADD_OLD()
        End If
    End Sub

    ''' <summary>
    ''' 画面イメージのでラベルを新規に作成します。
    ''' PictureBoxオブジェクトでデザインされた印刷イメージを操作します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub S_RET_IMAGE_LABELNEW()
        ' Opens dSLabel on the same surface as this dialog, passing the owner form, panel, margins
        ' and item table, so the new label is placed by the same rules.
        Dim dSLabel = New dSLabel()
        dSLabel.customOwner = Custom_FORM
        ' Only one surface is passed: the shape container when there is no picture box, otherwise
        ' the picture box.
        If Custom_PictureBox Is Nothing Then
            dSLabel.customConte = Custom_CONT
        Else
            dSLabel.customPictureBox = Custom_PictureBox
        End If

        dSLabel.customPanel = Custom_PANL
        dSLabel.csMarginLeft = csMarginLeft
        dSLabel.csMarginTop = csMarginTop
        dSLabel.csDATATABLE_ADDITEM = csDATATABLE_ADDITEM
        ' Only an OK result from dSLabel counts as an addition; any other result leaves S_ADD as
        ' it was.
        If dSLabel.ShowDialog() = Windows.Forms.DialogResult.OK Then
            S_ADD = True
        End If
    End Sub

    '******************************************************************
    '＊name           ： Sub S_RET_IMAGE_FIELDADD
    '＊summary        ： クリックしたフィールドと同フィールドタイフの項目を追加
    '＊remarks        ："Form":個々の入力項目 "ListView":入力項目一覧を選択された行
    '＊create date    ： 2011/10/04
    '******************************************************************
    Private Sub S_RET_IMAGE_FIELDADD()
        ' In card mode the field goes to the card layout instead; S_RET_FORM_FEILDADD always reads
        ' lstDFld1, which is the only tab visible in that mode.
        If BolPrintImage = False Then
            S_RET_FORM_FEILDADD()
            Exit Sub
        End If

        Dim lstD As New ListView
        Dim iMaxTag As Integer = -1
        Dim t_LEFT As Integer = csMarginLeft
        Dim t_TOP As Integer = csMarginTop
        Dim t_WIDTH As Integer = 0
        Dim t_HEIGHT As Integer = 0
        Dim t_TEXT As String = Nothing
        Dim t_LENG As Integer = 0
        Dim iFielNo As Integer = -1
        Dim iTimes As Integer = 0
        Dim iPosition As Integer = 0
        Dim iTyp As Integer = 0
        Dim pic As PictureBox
        Dim dr As DataRow
        Dim MappingInfomation As PC_PRINTIMAGE_CONTEXT
        MappingInfomation = Nothing
        Dim csFont As Font = PD_FONT_PRINT
        Dim Labformat As New StringFormat()
        Dim csBr As Brush
        Dim img As Image
        Dim sImgFile As String = Nothing
        Labformat.FormatFlags = StringFormatFlags.FitBlackBox

        ' Tags and names of new controls start at the current row count; with 12 rows the first
        ' new item is "picImg12" with tag 12.
        iMaxTag = csDATATABLE_ADDITEM.Rows.Count
        'もし選択された入力項目があれば、そこに作成
        Dim drRets() As DataRow = csDATATABLE_ADDITEM.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' The new item goes under the selected item whose bottom is lowest, aligned with its left
        ' edge. With margins 10/10 and selected bottoms 40 and 70, it starts at top 70, left of
        ' the second one. With no selection it starts at the margins.
        If 0 < drRets.Length Then
            For Each dr In drRets
                pic = dr("CtlObj")
                ' Only bottoms below the current t_TOP count, so a selected item above the top
                ' margin never moves the start point.
                If t_TOP < pic.Bottom Then
                    t_LEFT = pic.Left
                    t_TOP = pic.Bottom
                End If
            Next
        End If
        ' Tab 2 repeats the item sLinesCount times, one copy for each line, and the other tabs add
        ' one. If no case matches, lstD stays an empty new ListView, and reading its selection
        ' below throws.
        Select Case tabSet.SelectedTab.Name
            Case "tabPage1"
                lstD = lstDFld1
                iTimes = 1
            Case "tabPage2"
                lstD = lstDFld2
                iTimes = PD_SYSTEM_SETTING.sLinesCount
            Case "tabPage3"
                lstD = lstDFld3
                iTimes = 1
            Case "tabPage4"
                lstD = lstDFld4
                iTimes = 1
            Case "tabPage5"
                lstD = lstDFld5
                iTimes = 1

        End Select

        ' Warifu format items take their number from the display number minus 1, and only two
        ' alignment codes: 1 for "数値", 0 otherwise.
        If "dRSectionWarifuFormat" = Custom_FORM.Name Then
            '入力項目(Const取得)
            iPosition = Integer.Parse(lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(0).Text) - 1
            If lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(3).Text = "数値" Then
                iTyp = 1
            Else
                iTyp = 0
            End If
            '入力項目名称
            t_TEXT = lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(1).Text
            '入力項目桁数
            t_LENG = Integer.Parse(lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(2).Text)
        Else
            ' The field number comes from subitem 5 for list-view entries. The work-serial row
            ' always gets 501, whatever number it shows. Every other row uses its displayed
            ' number.
            If lstD.Name = "lstDFld5" Then
                iPosition = CType(lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(5).Text, Integer)
            Else
                '定数，作業連番以外の選択時は行選択
                If lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(1).Text = "作業連番" Then
                    ' 501 is the fixed field number used for the work serial; the card-mode
                    ' routines use the same value.
                    iPosition = 501
                Else
                    iPosition = Integer.Parse(lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(0).Text)
                End If
            End If
            '入力項目(Const取得)
            Select Case lstD.Name
                ' Memo entries: an empty memo text shows the NoMemory message and adds nothing.
                ' The length comes from the byte count stored in Load.
                Case "lstDFld4"
                    t_TEXT = lstD.Items(lstD.SelectedItems.Item(0).Index).SubItems(1).Text
                    If 0 = t_TEXT.Length Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("NoMemory"))
                        Exit Sub
                    End If
                    '入力項目データ型
                    t_LENG = Integer.Parse(lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(2).Text)
                    ' The comparison with Nothing is true for an empty string too, so a memo
                    ' without MEM_FILE is plain text (0), and one with a file is a memo image (4)
                    ' that keeps the file path.
                    If lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(3).Text = Nothing Then
                        iTyp = 0
                    Else
                        iTyp = 4
                        MappingInfomation.sIMAGEFILE = lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(3).Text
                        sImgFile = lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(3).Text
                    End If
                ' Type names map to alignment codes: "文字列" 0, "数値" 1, "日付" 2, both spellings of
                ' memo image 4, and anything else 0. For list-view entries the text is field 2 of
                ' the XML line and the type is field 3.
                Case "lstDFld5"
                    t_TEXT = lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(3).Text
                    t_LENG = CType(lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(2).Text, Integer)
                    '入力項目データ型
                    Select Case lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(4).Text
                        Case "文字列"
                            iTyp = 0
                        Case "数値"
                            iTyp = 1
                        Case "日付"
                            iTyp = 2
                        Case "メモ画像", "ﾒﾓ画像"
                            iTyp = 4
                        Case Else
                            iTyp = 0
                    End Select
                    ' Field numbers 11 and 12 of list-view entries are stored as 301 and 401;
                    ' every other number is used as read from subitem 5.
                    Select Case iPosition
                        Case 11
                            iPosition = 301
                        Case 12
                            iPosition = 401
                    End Select
                ' Lists 1 to 3 use name, length and type from columns 1 to 3; a length that is not
                ' an integer throws from CType.
                Case Else
                    t_TEXT = lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(1).Text
                    t_LENG = CType(lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(2).Text, Integer)
                    '入力項目データ型
                    Select Case lstD.Items.Item(lstD.SelectedItems.Item(0).Index).SubItems(3).Text
                        Case "文字列"
                            iTyp = 0
                        Case "数値"
                            iTyp = 1
                        Case "日付"
                            iTyp = 2
                        Case "メモ画像", "ﾒﾓ画像"
                            iTyp = 4
                        Case Else
                            iTyp = 0
                    End Select
            End Select
        End If

        ' The list's number comes from its name: "lstDFld" is 7 characters, so "lstDFld3" gives 3.
        ' This is stored as ImgType and picks the text and size rules below.
        Dim intFldCnt As Integer = Integer.Parse(lstD.Name.Substring(7))
        For intCnt As Integer = 1 To iTimes
            ' NewRow does not add the row to the table. Each copy is handed out through
            ' PD_ROWFORMAT at the end of the loop.
            Dim drNew As DataRow = csDATATABLE_ADDITEM.NewRow
            ' Columns of the five listed types are set to 0, "" or False, so code reading the row
            ' never meets DBNull in them. Columns of any other type, such as Font or CtlObj, are
            ' filled explicitly below.
            For P_i = 0 To drNew.Table.Columns.Count - 1
                Select Case drNew.Table.Columns(P_i).DataType.ToString
                    Case "System.Single"
                        drNew(drNew.Table.Columns(P_i).ColumnName) = CType(0, Single)
                    Case "System.String"
                        drNew(drNew.Table.Columns(P_i).ColumnName) = ""
                    Case "System.Byte"
                        drNew(drNew.Table.Columns(P_i).ColumnName) = CType(0, Byte)
                    Case "System.Boolean"
                        drNew(drNew.Table.Columns(P_i).ColumnName) = False
                    Case "System.Int32"
                        drNew(drNew.Table.Columns(P_i).ColumnName) = CType(0, Int32)
                End Select
            Next
            pic = New PictureBox

            ' ImgType holds the list number 1 to 5 and ImgDataNo the field number worked out
            ' above.
            drNew("ImgType") = intFldCnt
            drNew("ImgDataNo") = iPosition
            Select Case intFldCnt
                Case 1
                    If iTimes = 1 Then
                        drNew("ImgText") = t_TEXT
                        drNew("ImgLine") = 0
                    Else
                        drNew("ImgText") = t_TEXT & "[" & intCnt.ToString & "]"
                        drNew("ImgLine") = intCnt
                    End If
                Case 2
                    ' Memo-image items from lists 2 and 3 show the tab caption with the field
                    ' number in brackets instead of the item name.
                    If iTyp = 4 Then
                        If iTimes = 1 Then
                            drNew("ImgText") = tabPage2.Text & "(" & iPosition.ToString & ")"
                            drNew("ImgLine") = 0
                        Else
                            drNew("ImgText") = tabPage2.Text & "(" & iPosition.ToString & ")" & "[" & intCnt.ToString & "]"
                            drNew("ImgLine") = intCnt
                        End If
                    Else
                        If iTimes = 1 Then
                            drNew("ImgText") = t_TEXT
                            drNew("ImgLine") = 0
                        Else
                            drNew("ImgText") = t_TEXT & "[" & intCnt.ToString & "]"
                            drNew("ImgLine") = intCnt
                        End If
                    End If
                Case 3
                    If iTyp = 4 Then
                        If iTimes = 1 Then
                            drNew("ImgText") = tabPage3.Text & "(" & iPosition.ToString & ")"
                            drNew("ImgLine") = 0
                        Else
                            drNew("ImgText") = tabPage3.Text & "(" & iPosition.ToString & ")" & "[" & intCnt.ToString & "]"
                            drNew("ImgLine") = intCnt
                        End If
                    Else
                        If iTimes = 1 Then
                            drNew("ImgText") = t_TEXT
                            drNew("ImgLine") = 0
                        Else
                            drNew("ImgText") = t_TEXT & "[" & intCnt.ToString & "]"
                            drNew("ImgLine") = intCnt
                        End If
                    End If
                ' Lists 1, 4 and 5 use the item text. Only a memo with a file (from lstDFld4)
                ' carries an image path into ImgBmpFile.
                Case Else
                    If iTimes = 1 Then
                        drNew("ImgText") = t_TEXT
                        drNew("ImgLine") = 0
                        ' sImgFile is set only in the lstDFld4 branch; comparing it with Nothing
                        ' is false for both Nothing and "".
                        If Nothing <> sImgFile Then
                            drNew("ImgBmpFile") = MappingInfomation.sIMAGEFILE
                        End If
                    Else
                        drNew("ImgText") = t_TEXT & "[" & intCnt.ToString & "]"
                        drNew("ImgLine") = intCnt
                        If Nothing <> sImgFile Then
                            drNew("ImgBmpFile") = MappingInfomation.sIMAGEFILE
                        End If
                    End If
            End Select
            ' The digit count goes both to Digit and to the column named by
            ' PD_IMAGEDATAwFieldDigit.
            drNew("Digit") = t_LENG
            drNew(PD_IMAGEDATAwFieldDigit) = t_LENG
            drNew("Font") = csFont
            drNew("FontColor") = System.Drawing.Color.FromArgb(CType("-16777216", Integer))
            drNew("ImgAlign") = CType(iTyp, Byte)

            ' The name and tag share the counter, so the DataRow (CtlName, CtlTag) and the
            ' PictureBox identify each other.
            pic.Name = "picImg" & iMaxTag.ToString
            drNew("CtlName") = pic.Name
            pic.Tag = iMaxTag
            drNew("CtlTag") = iMaxTag
            csBr = New SolidBrush(MappingInfomation.sFONTCOLOR)
            csBr.Dispose()
            ' CtlTop and CtlLeft are read back from the control after placement, in surface
            ' pixels.
            pic.Location = New System.Drawing.Point(t_LEFT, t_TOP)
            drNew("CtlTop") = pic.Top
            drNew("CtlLeft") = pic.Left
            pic.Size = New System.Drawing.Size(100, 25)
            ' A memo image from list 4 takes the pixel size of its image file; the image is
            ' disposed at once so that the file is not held open. A missing or unreadable file
            ' throws here.
            If intFldCnt = 4 AndAlso iTyp = 4 Then
                img = System.Drawing.Image.FromFile(MappingInfomation.sIMAGEFILE)
                pic.Size = img.Size
                pic.BackgroundImageLayout = ImageLayout.Center
                img.Dispose()
            Else
                ' List 4 text is sized from its whole text. Other lists are sized from the digit
                ' count with empty text. A memo image outside list 4 gets a fixed box of 20 print
                ' units divided by PD_PIXELSMM on each axis.
                Select Case intFldCnt
                    Case 0, 4
                        pic.Size = PF_PRINTOBJSIZE(csFont, 0, drNew("ImgText"))
                    Case Else
                        If 4 = iTyp Then
                            pic.Size = New System.Drawing.Size(CInt(20 / PD_PIXELSMM_X), CInt(20 / PD_PIXELSMM_Y))
                        Else
                            pic.Size = PF_PRINTOBJSIZE(csFont, t_LENG, "")
                        End If
                End Select
            End If
            pic.BackColor = Color.Transparent
            drNew("CtlHeight") = pic.Height
            drNew("CtlWidth") = pic.Width
            ' Parenting to Custom_PictureBox puts the new control on the design surface; until
            ' then the location and size exist on the control only.
            pic.Parent = Custom_PictureBox
            pic.BringToFront()

            ' Print coordinates count from the margin origin: (pixel − margin) × PD_PIXELSMM. For
            ' example Top 110, margin 10 and factor 0.25 give ImgTop 25. Height and width are
            ' scaled without an offset.
            drNew("ImgTop") = (pic.Top - csMarginTop) * PD_PIXELSMM_Y
            drNew("ImgLeft") = (pic.Left - csMarginLeft) * PD_PIXELSMM_X
            drNew("ImgHeight") = pic.Height * PD_PIXELSMM_Y
            drNew("ImgBarHeight") = drNew("ImgHeight")
            drNew("ImgWidth") = pic.Width * PD_PIXELSMM_X
            ' Only alignment code 4 (memo image) also gets the bitmap size, equal to the box size.
            If 3 < CType(drNew("ImgAlign"), Byte) Then
                drNew("ImgBmpHeight") = pic.Height * PD_PIXELSMM_Y
                drNew("ImgBmpWidth") = pic.Width * PD_PIXELSMM_X
            End If
            drNew("CtlObj") = pic

            ' The next repeated copy starts right under this one, so the lines of tab 2 stack
            ' downward with no gap.
            t_TOP = t_TOP + pic.Height
            iMaxTag += 1
            ' Each copy is handed to PD_ROWFORMAT in turn, so the receiving code must take each
            ' row before the next iteration replaces it.
            PD_ROWFORMAT = drNew
            ' Adding and then removing a control raises the panel's ControlAdded and
            ' ControlRemoved events; the panel ends up without the TextBox.
            Dim DmyPic As New TextBox
            DmyPic.Name = "DmyPic" & iMaxTag
            Custom_PANL.Controls.Add(DmyPic)
            Custom_PANL.Controls.Remove(DmyPic)
        Next
        ' Set once after all copies; an exception in an earlier copy leaves this method before it
        ' is reached.
        S_ADD = True

    End Sub

    Private Sub S_RET_IMAGE_FIELDADD_OLD()
        ' Shape-container version of the field add. It follows the same list rules as
        ' S_RET_IMAGE_FIELDADD, but builds RectangleShapes and PC_PRINTIMAGE_CONTEXT records. Any
        ' error is shown as a message box.
        On Error GoTo PF_RET_IMAGE_FIELDADD_OLD_Err

        ' Card mode goes to the card layout routine, as in the picture-box version.
        If BolPrintImage = False Then
            S_RET_FORM_FEILDADD()
            Exit Sub
        End If

        Dim lstD As New ListView
        Dim i As Integer = -1
        Dim t_LEFT As Integer = 0
        Dim t_TOP As Integer = 0
        Dim t_WIDTH As Integer = 0
        Dim intShp As Integer = 0
        Dim chgflg As Boolean = False
        Dim t_TEXT As String = Nothing
        Dim t_LENG As Integer = 0
        Dim iFielNo As Integer = -1
        Dim intForCnt As Integer = 0
        Dim iTimes As Integer = 0
        Dim intNX As Integer = 0
        Dim pic As New PictureBox
        Dim br As Microsoft.VisualBasic.PowerPacks.RectangleShape
        Dim MappingInfomation As PC_PRINTIMAGE_CONTEXT
        MappingInfomation = Nothing
        Dim t_FONT As Font = PD_FONT_PRINT
        Dim Labformat As New StringFormat()
        Labformat.FormatFlags = StringFormatFlags.FitBlackBox
        Dim csBr As Brush
        Dim img As Image
        Dim rctShp As Microsoft.VisualBasic.PowerPacks.RectangleShape
        Dim DmyPic As TextBox
        ' Same tab-to-list mapping and repeat count as the picture-box version.
        Select Case tabSet.SelectedTab.Name
            Case "tabPage1"
                lstD = lstDFld1
                iTimes = 1
            Case "tabPage2"
                lstD = lstDFld2
                iTimes = PD_SYSTEM_SETTING.sLinesCount
            Case "tabPage3"
                lstD = lstDFld3
                iTimes = 1
            Case "tabPage4"
                lstD = lstDFld4
                iTimes = 1
            Case "tabPage5"
                lstD = lstDFld5
                iTimes = 1

        End Select
        ' Field number: subitem 5 for list-view entries, 501 for the work-serial row, otherwise
        ' the displayed number.
        With lstD
            If lstD.Name = "lstDFld5" Then
                iFielNo = CType(.Items(.SelectedItems.Item(0).Index).SubItems(5).Text, Integer)
            Else
                If .Items(.SelectedItems.Item(0).Index).SubItems(1).Text = "作業連番" Then
                    iFielNo = 501
                Else
                    iFielNo = CType(.Items(.SelectedItems.Item(0).Index).SubItems(0).Text, Integer)
                End If
            End If
        End With
        ' Type codes are worked out as in the picture-box version; here the code is held in
        ' intForCnt and becomes sALIGNMENT.
        Select Case lstD.Name
            Case "lstDFld4"
                With lstD
                    t_TEXT = .Items(.SelectedItems.Item(0).Index).SubItems(1).Text
                    t_LENG = CType(.Items(.SelectedItems.Item(0).Index).SubItems(2).Text, Integer)
                    ' Empty or missing MEM_FILE gives code 0; otherwise the file path is kept and
                    ' the code is 4.
                    If .Items(.SelectedItems.Item(0).Index).SubItems(3).Text = Nothing Then
                        intForCnt = 0
                    Else
                        intForCnt = 4
                        MappingInfomation.sIMAGEFILE = .Items(.SelectedItems.Item(0).Index).SubItems(3).Text
                    End If
                End With
            Case "lstDFld5"
                With lstD
                    t_TEXT = .Items(.SelectedItems.Item(0).Index).SubItems(3).Text
                    t_LENG = CType(.Items(.SelectedItems.Item(0).Index).SubItems(2).Text, Integer)
                    Select Case .Items(.SelectedItems.Item(0).Index).SubItems(4).Text
                        Case "文字列"
                            intForCnt = 0
                        Case "数値"
                            intForCnt = 1
                        Case "日付"
                            intForCnt = 2
                        Case "メモ画像", "ﾒﾓ画像"
                            intForCnt = 4
                        Case Else
                            intForCnt = 0
                    End Select
                End With
                ' Same renumbering as the picture-box version: 11 becomes 301 and 12 becomes 401.
                Select Case iFielNo
                    Case 11
                        iFielNo = 301
                    Case 12
                        iFielNo = 401
                End Select
            Case Else
                With lstD
                    t_TEXT = .Items(.SelectedItems.Item(0).Index).SubItems(1).Text
                    t_LENG = CType(.Items(.SelectedItems.Item(0).Index).SubItems(2).Text, Integer)
                    Select Case .Items(.SelectedItems.Item(0).Index).SubItems(3).Text
                        Case "文字列"
                            intForCnt = 0
                        Case "数値"
                            intForCnt = 1
                        Case "日付"
                            intForCnt = 2
                        Case "メモ画像", "ﾒﾓ画像"
                            intForCnt = 4
                        Case Else
                            intForCnt = 0
                    End Select
                End With
        End Select
        ' Each pass creates one shape; with iTimes above 1 the passes stack, because the second
        ' shape scan finds the shape added in the previous pass.
        For intNX = 1 To iTimes
            br = New Microsoft.VisualBasic.PowerPacks.RectangleShape
            '**************************************************************************************
            '印字イメージデータ設定
            '**************************************************************************************
            MappingInfomation.sDATATYPE = lstD.Name.Substring(7)
            ' sDATATYPE is the list number taken from the name, for example 2 for "lstDFld2"; it
            ' picks the text rules, the size rules and the border colour.
            MappingInfomation.sFILDSNO = iFielNo
            ' Unlike the picture-box version, memo-image items from list 1 also get the tab
            ' caption with the field number.
            Select Case MappingInfomation.sDATATYPE
                Case 1
                    If 4 = intForCnt Then
                        If 1 = iTimes Then
                            MappingInfomation.sTEXT = tabPage1.Text & "(" & MappingInfomation.sFILDSNO & ")"
                            MappingInfomation.sLinesCountE = 0
                        Else
                            MappingInfomation.sTEXT = tabPage1.Text & "(" & MappingInfomation.sFILDSNO & ")" & "[" & intNX & "]"
                            MappingInfomation.sLinesCountE = intNX
                        End If
                    Else
                        If 1 = iTimes Then
                            MappingInfomation.sTEXT = t_TEXT
                            MappingInfomation.sLinesCountE = 0
                        Else
                            MappingInfomation.sTEXT = t_TEXT & "[" & intNX & "]"
                            MappingInfomation.sLinesCountE = intNX
                        End If
                    End If
                Case 2
                    If 4 = intForCnt Then
                        If 1 = iTimes Then
                            MappingInfomation.sTEXT = tabPage2.Text & "(" & MappingInfomation.sFILDSNO & ")"
                            MappingInfomation.sLinesCountE = 0
                        Else
                            MappingInfomation.sTEXT = tabPage2.Text & "(" & MappingInfomation.sFILDSNO & ")" & "[" & intNX & "]"
                            MappingInfomation.sLinesCountE = intNX
                        End If
                    Else
                        If 1 = iTimes Then
                            MappingInfomation.sTEXT = t_TEXT
                            MappingInfomation.sLinesCountE = 0
                        Else
                            MappingInfomation.sTEXT = t_TEXT & "[" & intNX & "]"
                            MappingInfomation.sLinesCountE = intNX
                        End If
                    End If
                Case 3
                    If 4 = intForCnt Then
                        If 1 = iTimes Then
                            MappingInfomation.sTEXT = tabPage3.Text & "(" & MappingInfomation.sFILDSNO & ")"
                            MappingInfomation.sLinesCountE = 0
                        Else
                            MappingInfomation.sTEXT = tabPage3.Text & "(" & MappingInfomation.sFILDSNO & ")" & "[" & intNX & "]"
                            MappingInfomation.sLinesCountE = intNX
                        End If
                    Else
                        If 1 = iTimes Then
                            MappingInfomation.sTEXT = t_TEXT
                            MappingInfomation.sLinesCountE = 0
                        Else
                            MappingInfomation.sTEXT = t_TEXT & "[" & intNX & "]"
                            MappingInfomation.sLinesCountE = intNX
                        End If
                    End If
                Case Else
                    If 1 = iTimes Then
                        MappingInfomation.sTEXT = t_TEXT
                        MappingInfomation.sLinesCountE = 0
                    Else
                        MappingInfomation.sTEXT = t_TEXT & "[" & intNX & "]"
                        MappingInfomation.sLinesCountE = intNX
                    End If
            End Select
            MappingInfomation.sLENG = t_LENG
            MappingInfomation.sFONT = t_FONT
            MappingInfomation.sFONTCOLOR = System.Drawing.Color.FromArgb(CType("-16777216", Integer))
            MappingInfomation.sALIGNMENT = intForCnt
            csBr = New SolidBrush(MappingInfomation.sFONTCOLOR)
            ' First scan: among shapes whose names start with "picImg", find the highest numeric
            ' tag and take the position just below that shape. A tag that is not numeric makes
            ' CInt throw.
            With Custom_CONT
                For intShp = 0 To .Shapes.Count - 1
                    If TypeOf .Shapes(intShp) Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                        rctShp = CType(.Shapes(intShp), Microsoft.VisualBasic.PowerPacks.RectangleShape)
                        ' PadRight(6) lets names shorter than six characters reach Substring(0, 6)
                        ' without throwing; such names never match "picImg".
                        If rctShp.Name.PadRight(6).Substring(0, 6) = "picImg" Then
                            If CInt(rctShp.Tag.ToString) > i Then
                                i = CInt(rctShp.Tag.ToString)
                                t_LEFT = rctShp.Left
                                t_TOP = rctShp.Top + rctShp.Height
                            End If
                        End If
                        rctShp = Nothing
                    End If
                Next
            End With
            ' The new shape joins the container before the second scan. Its name is still empty,
            ' so the scan skips it.
            br.Parent = Custom_CONT
            Custom_CONT.Font = New Font("メイリオ", 11)
            ' Second scan: every solid-bordered "picImg" shape becomes dotted, and the position
            ' moves under the lowest of those. This overrides the first scan whenever a solid
            ' shape exists. A shape created in the previous pass is solid, so the next pass goes
            ' below it.
            With Custom_CONT
                For intShp = 0 To .Shapes.Count - 1
                    If TypeOf .Shapes(intShp) Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                        rctShp = CType(.Shapes(intShp), Microsoft.VisualBasic.PowerPacks.RectangleShape)
                        If rctShp.Name.PadRight(6).Substring(0, 6) = "picImg" Then
                            ' The solid border marks shapes as selected, as the dash-style
                            ' constants of this class suggest; the new shape is created solid, so
                            ' it is the selected one after this call.
                            If rctShp.BorderStyle = DashStyle.Solid Then
                                rctShp.BorderStyle = DashStyle.Dot
                                If chgflg = False Then
                                    t_LEFT = rctShp.Left
                                    t_TOP = rctShp.Top + rctShp.Height
                                    chgflg = True
                                Else
                                    If t_TOP < rctShp.Top + rctShp.Height Then
                                        t_LEFT = rctShp.Left
                                        t_TOP = rctShp.Top + rctShp.Height
                                    End If
                                End If
                            End If
                        End If
                        rctShp = Nothing
                    End If
                Next
            End With
            ' Named and tagged one past the highest tag found, so names stay unique only while
            ' tags are numbered without gaps.
            br.Name = "picImg" & (i + 1)
            br.Tag = i + 1
            ' -1 means the first scan found no "picImg" shape; the shape then starts at the
            ' margins, whatever the second scan found.
            If -1 = i Then
                br.Location = New System.Drawing.Point(csMarginLeft, csMarginTop)
            Else
                br.Location = New System.Drawing.Point(t_LEFT, t_TOP)
            End If

            ' The initial 100×25 is replaced below: a memo image in list 4 takes the image's pixel
            ' size, and other items are sized by PF_STRINGSIZE or the fixed 20-unit memo box.
            br.Size = New System.Drawing.Size(100, 25)
            '画像は専用の倍率計算
            If MappingInfomation.sDATATYPE = 4 AndAlso MappingInfomation.sALIGNMENT = 4 Then
                img = System.Drawing.Image.FromFile(MappingInfomation.sIMAGEFILE)
                br.Size = img.Size
                br.BackgroundImageLayout = ImageLayout.Center
                img.Dispose()
            Else
                Select Case MappingInfomation.sDATATYPE
                    Case 0, 4
                        br.Size = PF_STRINGSIZE(br, t_FONT, 0, MappingInfomation.sTEXT)
                    Case Else
                        If 4 = intForCnt Then
                            br.Size = New System.Drawing.Size(CInt(20 / PD_PIXELSMM_X), CInt(20 / PD_PIXELSMM_Y))
                        Else
                            br.Size = PF_STRINGSIZE(br, t_FONT, t_LENG, "")
                        End If
                End Select
                br.BackColor = Color.Transparent
                br.BorderStyle = DashStyle.Solid
                ' Border colours by list: 0 label, 1 basic, 2 lines, 3 the DA colour, 4 memo, 5
                ' const, anything else black. The lists here give 1 to 5.
                Select Case MappingInfomation.sDATATYPE
                    Case 0
                        br.BorderColor = PD_PRINTIMAGE_COLOR_LABEL
                    Case 1
                        br.BorderColor = PD_PRINTIMAGE_COLOR_KIHON
                    Case 2
                        br.BorderColor = PD_PRINTIMAGE_COLOR_LINES
                    Case 3
                        br.BorderColor = PD_PRINTIMAGE_COLOR_DA
                    Case 4
                        br.BorderColor = PD_PRINTIMAGE_COLOR_MEMO
                    Case 5
                        br.BorderColor = PD_PRINTIMAGE_COLOR_CONST
                    Case Else
                        br.BorderColor = Color.Black
                End Select
                br.SelectionColor = Color.Transparent
            End If

            br.BringToFront()

            '取得した値をＰｒｉｎｔ　Ｉｍａｇｅクラスに設定
            MappingInfomation.sRECTTOP = br.Top * PD_PIXELSMM_Y
            ' Print coordinates here are pixel × PD_PIXELSMM with no margin subtracted, unlike the
            ' picture-box version.
            MappingInfomation.sRECTLEFT = br.Left * PD_PIXELSMM_X
            MappingInfomation.sRECTHEIGHT = br.Height * PD_PIXELSMM_Y
            MappingInfomation.sRECTWIDTH = br.Width * PD_PIXELSMM_X
            ' Only alignment code 4 (memo image) also records the image size.
            If 3 < MappingInfomation.sALIGNMENT Then
                MappingInfomation.sIMAGEHEIGHT = br.Height * PD_PIXELSMM_Y
                MappingInfomation.sIMAGEWIDTH = br.Width * PD_PIXELSMM_X
            End If
            ' Each pass hands its record to PD_PRINTIMAGE_SET before the next pass changes
            ' MappingInfomation.
            PD_PRINTIMAGE_SET = MappingInfomation
            ' Adding and removing the dummy raises ControlAdded and ControlRemoved on the panel,
            ' named after the new shape's tag.
            DmyPic = New TextBox
            DmyPic.Name = "DmyPic" & (i + 1)
            Custom_PANL.Controls.Add(DmyPic)
            Custom_PANL.Controls.Remove(DmyPic)
        Next
        ' Reached only when every pass succeeded; an error jumps past it to the message box.
        S_ADD = True

        Exit Sub
' Shapes already added in earlier passes remain in the container after an error.
PF_RET_IMAGE_FIELDADD_OLD_Err:
        MsgBox(Err.Description)
    End Sub

    '******************************************************************
    '＊name           ： Sub S_RET_IMAGE_LABELADD
    '＊summary        ： 選択された項目名のラベルを印刷イメージに追加
    '******************************************************************
    Private Sub S_RET_IMAGE_LABELADD()
        ' In card mode the label goes onto the card layout instead.
        If BolPrintImage = False Then
            S_RET_FORM_LABELADD()
            Exit Sub
        End If

        ' Moving focus to the tab control first, before the popup menu closes, makes the selected
        ' item the one read below.
        tabSet.Focus()

        Dim lstD As New ListView
        Dim iMaxTag As Integer = 0
        Dim t_LEFT As Integer = csMarginLeft
        Dim t_TOP As Integer = csMarginTop
        Dim t_WIDTH As Integer = 0
        Dim t_HEIGHT As Integer = 0
        Dim chgflg As Boolean = False
        Dim t_TEXT As String = Nothing
        Dim t_LENG As Integer = 0
        Dim iFielNo As Integer = -1
        Dim pic As New PictureBox
        Dim csFont As Font = PD_FONT_PRINT
        Dim MappingInfomation As PC_PRINTIMAGE_CONTEXT
        MappingInfomation = Nothing
        Dim Labformat As New StringFormat()
        Labformat.FormatFlags = StringFormatFlags.FitBlackBox

        ' Placement follows S_RET_IMAGE_FIELDADD: below the lowest selected, unlocked, undeleted
        ' item, or at the margins when nothing is selected.
        iMaxTag = csDATATABLE_ADDITEM.Rows.Count
        'もし選択された入力項目があれば、そこに作成
        Dim drRets() As DataRow = csDATATABLE_ADDITEM.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        Dim drNew As DataRow
        Dim DmyPic As TextBox
        Dim picSel As PictureBox
        ' CtlObj must hold a PictureBox for each selected row; the cast happens on assignment to
        ' picSel.
        If 0 < drRets.Length Then
            For Each dr As DataRow In drRets
                picSel = dr("CtlObj")
                If t_TOP < picSel.Bottom Then
                    t_LEFT = picSel.Left
                    t_TOP = picSel.Bottom
                End If
                picSel = Nothing
            Next
        End If
        ' Only tabs 1 to 3 are handled; popMenu_Opening disables "ラベル作成" on tabs 4 and 5.
        Select Case tabSet.SelectedTab.Name
            Case "tabPage1"
                lstD = lstDFld1
            Case "tabPage2"
                lstD = lstDFld2
            Case "tabPage3"
                lstD = lstDFld3
        End Select
        ' The label text is the item name. Its digit count is the byte count under P_SJis, so the
        ' label text, not a field length, sets its width.
        With lstD
            iFielNo = CType(.Items(.SelectedItems.Item(0).Index).SubItems(0).Text, Integer)
            t_TEXT = .Items(.SelectedItems.Item(0).Index).SubItems(1).Text
            t_LENG = P_SJis.GetByteCount(t_TEXT)
        End With

        ' Read again just before building the row; the count sets the new name and tag, as in the
        ' field version.
        iMaxTag = csDATATABLE_ADDITEM.Rows.Count
        drNew = csDATATABLE_ADDITEM.NewRow
        ' Defaults the typed columns so that the row has no DBNull in them, as in the field
        ' version.
        For P_i = 0 To drNew.Table.Columns.Count - 1
            Select Case drNew.Table.Columns(P_i).DataType.ToString
                Case "System.Single"
                    drNew(drNew.Table.Columns(P_i).ColumnName) = CType(0, Single)
                Case "System.String"
                    drNew(drNew.Table.Columns(P_i).ColumnName) = ""
                Case "System.Byte"
                    drNew(drNew.Table.Columns(P_i).ColumnName) = CType(0, Byte)
                Case "System.Boolean"
                    drNew(drNew.Table.Columns(P_i).ColumnName) = False
                Case "System.Int32"
                    drNew(drNew.Table.Columns(P_i).ColumnName) = CType(0, Int32)
            End Select
        Next
        ' ImgType 0 marks a label, and ImgDataNo keeps the field number it was taken from.
        drNew("ImgType") = 0
        drNew("ImgDataNo") = iFielNo
        drNew("ImgText") = t_TEXT
        drNew("Digit") = t_LENG
        drNew("Font") = csFont
        drNew("FontColor") = System.Drawing.Color.FromArgb(CType("-16777216", Integer))
        drNew("ImgAlign") = 0
        ' ImgHenpei starts at 100, the same starting value the shape version gives sSCALING.
        drNew("ImgHenpei") = 100
        ' The name and tag come from the row count, for example "picImg12" with tag 12 when there
        ' are 12 rows.
        pic.Name = "picImg" & iMaxTag.ToString
        drNew("CtlName") = pic.Name
        pic.Tag = iMaxTag
        drNew("CtlTag") = iMaxTag
        pic.Location = New System.Drawing.Point(t_LEFT, t_TOP)
        ' Sized from the label text alone, with a digit count of 0.
        pic.Size = PF_PRINTOBJSIZE(csFont, 0, t_TEXT)
        pic.BackColor = Color.Transparent
        pic.BringToFront()

        ' Label coordinates are scaled from raw surface pixels without subtracting the margins,
        ' unlike the field rows built by S_RET_IMAGE_FIELDADD.
        drNew("ImgTop") = pic.Top * PD_PIXELSMM_Y
        drNew("ImgLeft") = pic.Left * PD_PIXELSMM_X
        drNew("ImgHeight") = pic.Height * PD_PIXELSMM_Y
        drNew("ImgWidth") = pic.Width * PD_PIXELSMM_X
        ' The Ctl* columns are filled after parenting, from the control's final bounds.
        pic.Parent = Custom_PictureBox
        drNew("CtlLeft") = pic.Left
        drNew("CtlTop") = pic.Top
        drNew("CtlWidth") = pic.Width
        drNew("CtlHeight") = pic.Height
        drNew("CtlObj") = pic
        ' The row is handed to PD_ROWFORMAT without being added to csDATATABLE_ADDITEM here.
        PD_ROWFORMAT = drNew
        ' The dummy TextBox raises the panel's add and remove events, named after the new tag.
        DmyPic = New TextBox
        DmyPic.Name = "DmyPic" & iMaxTag.ToString
        Custom_PANL.Controls.Add(DmyPic)
        Custom_PANL.Controls.Remove(DmyPic)
        ' With no error handler here, a failure above goes to PopMenu_Click's message box, and
        ' S_ADD stays unchanged.
        S_ADD = True
    End Sub

    Private Sub S_RET_IMAGE_LABELADD_OLD()
        ' Shape-container label add. Any error is cleared without a message, so a failure adds
        ' nothing visible and leaves S_ADD as it was.
        On Error GoTo PF_RET_IMAGE_LABELADD_Err

        If BolPrintImage = False Then
            S_RET_FORM_LABELADD()
            Exit Sub
        End If

        tabSet.Focus()

        Dim lstD As New ListView
        ' Starting at 0 instead of -1 means a container whose only "picImg" shape has tag 0 still
        ' places the label at the margins.
        Dim i As Integer = 0
        Dim t_LEFT As Integer = 0
        Dim t_TOP As Integer = 0
        Dim t_WIDTH As Integer = 0
        Dim intShp As Integer = 0
        Dim chgflg As Boolean = False
        Dim t_TEXT As String = Nothing
        Dim t_LENG As Integer = 0
        Dim iFielNo As Integer = -1
        Dim frmDmy As New Form
        Dim pic As New PictureBox
        Dim br As Microsoft.VisualBasic.PowerPacks.RectangleShape = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        Dim t_FONT As Font = PD_FONT_PRINT
        Dim MappingInfomation As PC_PRINTIMAGE_CONTEXT
        MappingInfomation = Nothing
        Dim csBr As Brush
        Dim Labformat As New StringFormat()
        Labformat.FormatFlags = StringFormatFlags.FitBlackBox
        Dim DmyPic As TextBox
        Dim rctShp As Microsoft.VisualBasic.PowerPacks.RectangleShape
        ' Tabs 4 and 5 are not mapped; the popup keeps this command disabled there.
        Select Case tabSet.SelectedTab.Name
            Case "tabPage1"
                lstD = lstDFld1
            Case "tabPage2"
                lstD = lstDFld2
            Case "tabPage3"
                lstD = lstDFld3
        End Select
        '**************************************************************************************
        '印字イメージデータ設定
        '**************************************************************************************
        With lstD
            iFielNo = CType(.Items(.SelectedItems.Item(0).Index).SubItems(0).Text, Integer)
            t_TEXT = .Items(.SelectedItems.Item(0).Index).SubItems(1).Text
            t_LENG = P_SJis.GetByteCount(t_TEXT)
        End With

        ' sDATATYPE 0 and sALIGNMENT 0 mark a label; the digit count is the byte count of the text
        ' under P_SJis.
        MappingInfomation.sDATATYPE = 0
        MappingInfomation.sFILDSNO = iFielNo
        MappingInfomation.sTEXT = t_TEXT
        MappingInfomation.sLENG = t_LENG
        MappingInfomation.sFONT = t_FONT
        MappingInfomation.sFONTCOLOR = System.Drawing.Color.FromArgb(CType("-16777216", Integer))
        MappingInfomation.sALIGNMENT = 0
        MappingInfomation.sSCALING = 100
        csBr = New SolidBrush(MappingInfomation.sFONTCOLOR)

        ' Finds the highest "picImg" tag and the position below that shape, as the first scan of
        ' the field version does.
        With Custom_CONT
            For intShp = 0 To .Shapes.Count - 1
                If TypeOf .Shapes(intShp) Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                    rctShp = CType(.Shapes(intShp), Microsoft.VisualBasic.PowerPacks.RectangleShape)
                    If rctShp.Name.PadRight(6).Substring(0, 6) = "picImg" Then
                        ' CInt on the Tag object throws for a non-numeric tag; the error handler
                        ' then drops the whole addition.
                        If CInt(rctShp.Tag) > i Then
                            i = CInt(rctShp.Tag)
                            t_LEFT = rctShp.Left
                            t_TOP = rctShp.Top + rctShp.Height
                        End If
                    End If
                    rctShp = Nothing
                End If
            Next
        End With
        ' Parented before the second scan; its empty name keeps it out of that scan.
        br.Parent = Custom_CONT
        Custom_CONT.Font = New Font("メイリオ", 11)
        ' Every solid "picImg" shape is changed to dotted, and the label goes under the lowest of
        ' them, as in the field version.
        With Custom_CONT
            For intShp = 0 To .Shapes.Count - 1
                If TypeOf .Shapes(intShp) Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                    rctShp = CType(.Shapes(intShp), Microsoft.VisualBasic.PowerPacks.RectangleShape)
                    If rctShp.Name.PadRight(6).Substring(0, 6) = "picImg" Then
                        If rctShp.BorderStyle = DashStyle.Solid Then
                            rctShp.BorderStyle = DashStyle.Dot
                            If chgflg = False Then
                                t_LEFT = rctShp.Left
                                t_TOP = rctShp.Top + rctShp.Height
                                chgflg = True
                            Else
                                If t_TOP < rctShp.Top + rctShp.Height Then
                                    t_LEFT = rctShp.Left
                                    t_TOP = rctShp.Top + rctShp.Height
                                End If
                            End If
                        End If
                    End If
                    rctShp = Nothing
                End If
            Next
        End With
        ' The name and tag come from the highest tag plus one, for example "picImg8" when the
        ' highest is 7.
        br.Name = "picImg" & (i + 1)
        br.Tag = i + 1
        ' 0 means no shape had a tag above 0, so the label starts at the margins.
        If 0 = i Then
            br.Location = New System.Drawing.Point(csMarginLeft, csMarginTop)
        Else
            br.Location = New System.Drawing.Point(t_LEFT, t_TOP)
        End If

        br.Size = New System.Drawing.Size(100, 25)
        br.Size = PF_STRINGSIZE(br, t_FONT, 0, t_TEXT)
        br.BackColor = Color.Transparent
        ' A dashed border, unlike the solid border of fields, so the second scan of later adds
        ' does not treat labels as selected.
        br.BorderStyle = DashStyle.Dash
        br.BorderColor = PD_PRINTIMAGE_COLOR_LABEL
        br.SelectionColor = Color.Transparent
        br.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Solid

        br.BringToFront()

        '取得した値をＰｒｉｎｔ　Ｉｍａｇｅクラスに設定
        MappingInfomation.sRECTTOP = br.Top * PD_PIXELSMM_Y
        ' Coordinates are scaled from pixels without margin subtraction; no image size is set for
        ' labels.
        MappingInfomation.sRECTLEFT = br.Left * PD_PIXELSMM_X
        MappingInfomation.sRECTHEIGHT = br.Height * PD_PIXELSMM_Y
        MappingInfomation.sRECTWIDTH = br.Width * PD_PIXELSMM_X
        PD_PRINTIMAGE_SET = MappingInfomation
        DmyPic = New TextBox
        DmyPic.Name = "DmyPic" & (i + 1)
        Custom_PANL.Controls.Add(DmyPic)
        Custom_PANL.Controls.Remove(DmyPic)
        S_ADD = True

        Exit Sub
' Err.Clear ends the routine silently; a shape already parented stays in the container.
PF_RET_IMAGE_LABELADD_Err:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Runs before the popup appears; it enables items from the selection on the current tab, not
    ''' on the list that was clicked.
    ''' </summary>
    Private Sub popMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles popMenu.Opening
        Dim I As Integer = 0
        Dim StartPointX As Integer = Nothing
        Dim StartPointY As Integer = Nothing
        Dim lstDFld As ListView

        '処理イメージ表示
        Select Case tabSet.SelectedTab.Name
            ' Any tab not named tabPage1 to tabPage4 maps to lstDFld5.
            Case "tabPage1"
                lstDFld = lstDFld1
            Case "tabPage2"
                lstDFld = lstDFld2
            Case "tabPage3"
                lstDFld = lstDFld3
            Case "tabPage4"
                lstDFld = lstDFld4
            Case Else
                lstDFld = lstDFld5
        End Select

        ' Tabs 1 to 3 allow field and label adds when a row is selected; with no selection both
        ' are disabled.
        Select Case tabSet.SelectedTab.Name
            Case "tabPage1", "tabPage2", "tabPage3"
                If lstDFld.SelectedItems.Count > 0 Then
                    popMenu.Items(0).Enabled = True
                    popMenu.Items(1).Enabled = True
                Else
                    popMenu.Items(0).Enabled = False
                    popMenu.Items(1).Enabled = False
                End If
            ' Memo and list-view tabs allow only field adds, so the label routines never see
            ' lstDFld4 or lstDFld5.
            Case "tabPage4", "tabPage5"
                If lstDFld.SelectedItems.Count > 0 Then
                    popMenu.Items(0).Enabled = True
                Else
                    popMenu.Items(0).Enabled = False
                End If
                popMenu.Items(1).Enabled = False
        End Select

    End Sub

    '********************************************************************************
    '　自由形式入力項目をコントロール一覧に追加
    '********************************************************************************
    Private Sub S_RET_WARIFU_FEILDADD()
        ' Adds the selected warifu item as a dotted RectangleShape and sends its
        ' PC_PRINTIMAGE_CONTEXT to PD_PRINTIMAGE_SET. Errors are shown as a message box.
        On Error GoTo S_RET_WARIFU_FEILDADD_Err

        Dim MappingInfomation As PC_PRINTIMAGE_CONTEXT
        MappingInfomation = Nothing

        Dim lstD As New ListView
        Dim P_TEXT As String = Nothing
        Dim P_MAXNO As Integer = 0
        Dim iFielNo As Integer = -1
        Dim P_LENG As Integer = 0
        Dim P_MAXTAG As Integer = 0
        Dim P_TOP As Integer = 0
        Dim P_LEFT As Integer = 0
        Dim P_TYP As String = ""

        ' Always lstDFld1, which is the only list filled on warifu forms.
        lstD = lstDFld1
        Dim arr As Microsoft.VisualBasic.PowerPacks.RectangleShape
        Dim DmyPic As TextBox
        ' Every RectangleShape counts toward the highest tag, whatever its name. CInt on its Tag
        ' throws for non-numeric tags.
        For Each tmpViewItem As Microsoft.VisualBasic.PowerPacks.Shape In Custom_CONT.Shapes
            If TypeOf tmpViewItem Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                arr = CType(tmpViewItem, Microsoft.VisualBasic.PowerPacks.RectangleShape)
                If P_MAXTAG < CInt(arr.Tag) Then
                    P_MAXTAG = CInt(arr.Tag)
                End If
                ' Bottom and left are taken as separate maxima over the shapes with the target
                ' colour. Targets at (left 20, bottom 50) and (left 80, bottom 30) place the new
                ' shape at left 80, top 50. With no target it goes to 0, 0.
                If arr.BorderColor = PD_TARGETCOLOR Then
                    If P_TOP < arr.Bottom Then
                        P_TOP = arr.Bottom
                    End If
                    If P_LEFT < arr.Left Then
                        P_LEFT = arr.Left
                    End If
                End If
                arr = Nothing
            End If
        Next
        ' The new shape takes the tag one above the highest found.
        P_MAXTAG = P_MAXTAG + 1
        With lstD
            ' Stored in print units by scaling the pixel position with PD_PIXELSMM.
            MappingInfomation.sRECTTOP = P_TOP * PD_PIXELSMM_Y
            MappingInfomation.sRECTLEFT = P_LEFT * PD_PIXELSMM_X
            MappingInfomation.sDATATYPE = 1                    '種別
            ' The display number minus 1 gives the field number, for example item 5 becomes field
            ' 4.
            MappingInfomation.sFILDSNO = CType(.Items(.SelectedItems.Item(0).Index).SubItems(0).Text, Integer) - 1 'フィールドNo
            ' Only two alignments: 1 for "数値" and 0 for every other type.
            If .Items.Item(.SelectedItems.Item(0).Index).SubItems(3).Text = "数値" Then        '配置
                MappingInfomation.sALIGNMENT = 1   '右寄せ
            Else                                                                '左寄せ
                MappingInfomation.sALIGNMENT = 0
            End If
            MappingInfomation.sSCALING = 100                       '倍率未選択
            MappingInfomation.sTEXT = .Items(.SelectedItems.Item(0).Index).SubItems(1).Text
            MappingInfomation.sLENG = CType(.Items(.SelectedItems.Item(0).Index).SubItems(2).Text, Integer)
        End With
        ' A fixed 12-point font and black text are used, not the user's print font.
        MappingInfomation.sFONT = New Font("ＭＳ ゴシック", 12)
        MappingInfomation.sFONTCOLOR = Color.Black
        ' The record height is the font height scaled to print units. The shape below uses the raw
        ' font height in pixels.
        MappingInfomation.sRECTHEIGHT = MappingInfomation.sFONT.Height * PD_PIXELSMM_Y
        ' The width is measured on a string of as many "9" characters as the digit count, so a
        ' length of 4 is measured as "9999".
        MappingInfomation.sRECTWIDTH = PF_GETWIDTHMM_STRING(MappingInfomation.sFONT, StrDup(MappingInfomation.sLENG, "9"c), 0)
        arr = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        With arr
            .Name = "picImg" & P_MAXTAG
            .BackColor = Color.Transparent
            .BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Opaque
            .BorderStyle = DashStyle.Dot
            .BorderColor = PD_PRINTIMAGE_COLOR_KIHON
            .BorderWidth = 1
            .SelectionColor = Color.Transparent
            .Tag = P_MAXTAG.ToString
            ' Converts the print-unit width back to pixels by dividing by the same factor.
            .Width = CInt(MappingInfomation.sRECTWIDTH / PD_PIXELSMM_X)
            .Height = MappingInfomation.sFONT.Height
            .Left = P_LEFT
            .Top = P_TOP
        End With
        ' Parenting adds the shape to Custom_CONT, so the container's later scans count it.
        arr.Parent = Custom_CONT

        PD_PRINTIMAGE_SET = MappingInfomation

        ' The dummy goes to the "picbox" control of Custom_FORM; if no control has that name,
        ' Controls("picbox") returns Nothing, and the error handler reports the failure.
        DmyPic = New TextBox
        DmyPic.Name = "DmyPic" & P_MAXTAG
        Custom_FORM.Controls("picbox").Controls.Add(DmyPic)
        Custom_FORM.Controls("picbox").Controls.Remove(DmyPic)

        Exit Sub
S_RET_WARIFU_FEILDADD_Err:
        MsgBox(Err.Description)
    End Sub

    '********************************************************************************
    '　自由形式入力項目をコントロール一覧に追加
    '********************************************************************************
    Private Sub S_RET_FORM_FEILDADD()
        ' Card mode: checks the field is not already on the card, gives it a PD_CARD_CONTROL slot
        ' and a type from its mask setting, then adds a solid black RectangleShape to Custom_CONT.
        ' Errors are shown as a message box.
        On Error GoTo S_RET_FORM_FEILDADD_Err

        Dim lstD As New ListView
        Dim iFLDTEXT As String = Nothing
        Dim iFieldLENG As Integer = Nothing
        Dim iFielNo As Integer = -1
        Dim iFieldTYP As Integer = Nothing
        Dim P_MAXTAG As Integer = 0
        Dim t_TOP As Integer = 0
        Dim t_LEFT As Integer = 0
        Dim t_TYP As String = ""
        Dim arr As Microsoft.VisualBasic.PowerPacks.RectangleShape
        Dim strSetting As String

        ' Card mode always reads lstDFld1, the only visible tab in that mode.
        lstD = lstDFld1

        With lstD
            '自由欄時はコード採番ではなく作業連番で設定
            If .Items(.SelectedItems.Item(0).Index).SubItems(1).Text = "作業連番" Then
                ' The work serial is stored as 501, the same as in the print-image routines.
                iFielNo = 501
            Else
                iFielNo = CType(.Items(.SelectedItems.Item(0).Index).SubItems(0).Text, Integer)
            End If
            iFLDTEXT = .Items(.SelectedItems.Item(0).Index).SubItems(1).Text
            iFieldLENG = CType(.Items(.SelectedItems.Item(0).Index).SubItems(2).Text, Integer)
            t_TYP = .Items(.SelectedItems.Item(0).Index).SubItems(3).Text
            ' Type codes here: 1 for "数値", 2 for "日付", 0 for the rest. Memo-image and "チェック" types
            ' are told apart later, through t_TYP.
            Select Case t_TYP
                Case "数値"
                    iFieldTYP = 1
                Case "日付"
                    iFieldTYP = 2
                Case Else
                    iFieldTYP = 0
            End Select
        End With
        '項目名称、選択可能項目
        For Each tmpViewItem As Microsoft.VisualBasic.PowerPacks.Shape In Custom_CONT.Shapes
            If TypeOf tmpViewItem Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                arr = CType(tmpViewItem, Microsoft.VisualBasic.PowerPacks.RectangleShape)
                ' A slot whose sTYPE is non-zero is a field; labels (sTYPE 0) never block. If any
                ' field shape has the same data number, the FieldOverlap message is shown and
                ' nothing is added.
                If PD_CARD_CONTROL(CType(arr.Tag, Integer)).sTYPE Then
                    If iFielNo = PD_CARD_CONTROL(CType(arr.Tag, Integer)).sDATANO Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("FieldOverlap"))
                        Exit Sub
                    End If
                End If
                arr = Nothing
            End If
        Next

        ' Same highest-tag and target-colour placement scan as the warifu routine.
        For Each tmpViewItem As Microsoft.VisualBasic.PowerPacks.Shape In Custom_CONT.Shapes

            If TypeOf tmpViewItem Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                arr = CType(tmpViewItem, Microsoft.VisualBasic.PowerPacks.RectangleShape)
                If P_MAXTAG < CInt(arr.Tag) Then
                    P_MAXTAG = CInt(arr.Tag)
                End If
                ' Bottom and left are independent maxima over the shapes with the target colour.
                If arr.BorderColor = PD_TARGETCOLOR Then
                    If t_TOP < arr.Bottom Then
                        t_TOP = arr.Bottom
                    End If
                    If t_LEFT < arr.Left Then
                        t_LEFT = arr.Left
                    End If
                End If
                arr = Nothing
            End If
        Next

        ' The next tag also indexes PD_CARD_CONTROL, so the array must be long enough for the
        ' highest tag plus one.
        P_MAXTAG = P_MAXTAG + 1
        PD_CARD_CONTROL(P_MAXTAG).sDATANO = iFielNo
        PD_CARD_CONTROL(P_MAXTAG).sTYPE = 1                           '項目種別：項目
        ' Numbers 0 and 501 keep type 1 without a lookup. Other fields read F_Setting from SMMask,
        ' and the first match wins in this order: "選択" 2, "印刷ＰＦ" 3, memo image type 5, "チェック" type
        ' 4, "参照" 6, "外参" 7, "荷参" 8, otherwise 1.
        Select Case iFielNo
            Case 0
            Case 501
            Case Else
                ' The SQL is built from the integer field number; PF_EXECUTESCALAR returns the
                ' F_Setting text that InStr searches.
                PD_SQLWORK = "Select F_Setting From SMMask Where F_No=" & iFielNo
                strSetting = PF_EXECUTESCALAR(PD_SQLWORK, 0, False)
                '区分チェック：マスタ設定に選択テキストあり
                If InStr(strSetting, "選択") <> 0 Then
                    PD_CARD_CONTROL(P_MAXTAG).sTYPE = 2                   '項目種別：選択
                ElseIf InStr(strSetting, "印刷ＰＦ") <> 0 Then
                    PD_CARD_CONTROL(P_MAXTAG).sTYPE = 3                   '項目種別：印刷ＰＦ
                ElseIf "メモ画像" = t_TYP OrElse "ﾒﾓ画像" = t_TYP Then
                    PD_CARD_CONTROL(P_MAXTAG).sTYPE = 5                   '項目種別：メモ画像
                ElseIf "チェック" = t_TYP Then
                    PD_CARD_CONTROL(P_MAXTAG).sTYPE = 4                   '項目種別：チェック
                ElseIf InStr(strSetting, "参照") <> 0 Then
                    '参照：マスタ設定に選択テキストあり
                    PD_CARD_CONTROL(P_MAXTAG).sTYPE = 6
                ElseIf InStr(strSetting, "外参") <> 0 Then
                    PD_CARD_CONTROL(P_MAXTAG).sTYPE = 7
                ElseIf InStr(strSetting, "荷参") <> 0 Then
                    PD_CARD_CONTROL(P_MAXTAG).sTYPE = 8
                Else
                    PD_CARD_CONTROL(P_MAXTAG).sTYPE = 1                   '項目種別：項目
                End If
        End Select
        arr = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        With arr
            .Name = "CTL" & P_MAXTAG
            .BackColor = Color.White
            .BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Transparent
            .BorderStyle = DashStyle.Solid
            .BorderColor = Color.Black
            .BorderWidth = 1
            .SelectionColor = Color.Transparent

            ' Types 2 and 3 are sized for 3 extra digits with the last argument 2; all other types
            ' use the plain digit count and 1.
            Select Case PD_CARD_CONTROL(P_MAXTAG).sTYPE
                Case 2, 3
                    .Size = PF_FORMCONTROLTYPESIZE(PD_FONT_CARD, "", iFieldLENG + 3, 2)                   '項目、グリッド、ボタン、点線
                Case Else
                    .Size = PF_FORMCONTROLTYPESIZE(PD_FONT_CARD, "", iFieldLENG, 1)
            End Select
            ' With no target-coloured shape, t_TOP stays 0, and the shape goes to the top right,
            ' 40 pixels from the edge: a form 800 wide and a shape 200 wide give left 560.
            If t_TOP = 0 Then
                .Location = New System.Drawing.Point((Custom_FORM.ClientSize.Width - .Width - 40), t_TOP)
            Else
                .Location = New System.Drawing.Point(t_LEFT, t_TOP)
            End If

            .Tag = P_MAXTAG
            PD_CARD_CONTROL(P_MAXTAG).sCONTROLNAME = .Name
            PD_CARD_CONTROL(P_MAXTAG).sMAXDIGIT = iFieldLENG
            PD_CARD_CONTROL(P_MAXTAG).sFONT = Custom_FORM.Font
            PD_CARD_CONTROL(P_MAXTAG).sFORECOLOR = Color.Black
            PD_CARD_CONTROL(P_MAXTAG).sBACKCOLOR = .BackColor
            PD_CARD_CONTROL(P_MAXTAG).sTEXT = iFLDTEXT
            PD_CARD_CONTROL(P_MAXTAG).sALIGN = 0
            ' Slot geometry is stored in print units, with pixel values scaled by PD_PIXELSMM; the
            ' border width is scaled too.
            PD_CARD_CONTROL(P_MAXTAG).sCTLTOP = .Top * PD_PIXELSMM_Y
            PD_CARD_CONTROL(P_MAXTAG).sCTLLEFT = .Left * PD_PIXELSMM_X
            PD_CARD_CONTROL(P_MAXTAG).sCTLHEIGHT = .Height * PD_PIXELSMM_Y
            PD_CARD_CONTROL(P_MAXTAG).sCTLWIDTH = .Width * PD_PIXELSMM_X
            PD_CARD_CONTROL(P_MAXTAG).sBORDERCOLOR = .BorderColor
            ' Both fonts and the main font are copied from Custom_FORM.
            PD_CARD_CONTROL(P_MAXTAG).sBORDERWIDTH = .BorderWidth * PD_PIXELSMM_X
            PD_CARD_CONTROL(P_MAXTAG).sGRIDFONT = Custom_FORM.Font
            PD_CARD_CONTROL(P_MAXTAG).sREFERENCEFONT = Custom_FORM.Font
            PD_CARD_CONTROL(P_MAXTAG).sUSE = True
        End With
        ' The shape is parented only after the slot is filled, so everything reacting to the
        ' container change finds complete slot data.
        arr.Parent = Custom_CONT
        ' Here the dummy TextBox goes into Custom_CONT itself, not a panel, raising that
        ' container's ControlAdded and ControlRemoved events.
        Dim DmyPic As New TextBox
        DmyPic.Name = "DmyPic" & P_MAXTAG
        Custom_CONT.Controls.Add(DmyPic)
        Custom_CONT.Controls.Remove(DmyPic)
        ' Only a completed addition sets S_ADD; the FieldOverlap exit above leaves it as it was.
        S_ADD = True

        Exit Sub
S_RET_FORM_FEILDADD_Err:
        MsgBox(Err.Description)
    End Sub

    '******************************************************************
    '＊name           ： Sub S_RET_FORM_LABELADD
    '＊summary        ： 選択された項目名のラベルを入力画面に追加
    '＊create date    ： 2010/04/21
    '******************************************************************
    Private Sub S_RET_FORM_LABELADD()
        ' Adds the selected item's name as a card label: sTYPE 0 in a new PD_CARD_CONTROL slot and
        ' a borderless RectangleShape. Errors are shown as a message box.
        On Error GoTo S_RET_FORM_LABELADD_Err

        Dim lstD As New ListView
        Dim iFLDTEXT As String = Nothing
        Dim P_MAXTAG As Integer = 0
        Dim t_TOP As Integer = 0
        Dim t_LEFT As Integer = 0
        Dim t_TYP As String = ""
        Dim iNO As Integer = 0

        ' Always lstDFld1; no duplicate check is made, so the same label can be added many times.
        lstD = lstDFld1
        Dim pic As Microsoft.VisualBasic.PowerPacks.RectangleShape
        Dim DmyPic As TextBox
        ' The work serial is stored as 501; other rows keep their displayed number as sDATANO.
        With lstD
            iFLDTEXT = .Items(.SelectedItems.Item(0).Index).SubItems(1).Text
            If .Items(.SelectedItems.Item(0).Index).SubItems(1).Text = "作業連番" Then
                iNO = 501
            Else
                iNO = CType(.Items(.SelectedItems.Item(0).Index).SubItems(0).Text, Integer)
            End If
        End With

        ' Same highest-tag and target-colour placement scan as the card field routine.
        For Each tmpViewItem As Microsoft.VisualBasic.PowerPacks.Shape In Custom_CONT.Shapes
            If TypeOf tmpViewItem Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                pic = CType(tmpViewItem, Microsoft.VisualBasic.PowerPacks.RectangleShape)
                If P_MAXTAG < CInt(pic.Tag) Then
                    P_MAXTAG = CInt(pic.Tag)
                End If
                If pic.BorderColor = PD_TARGETCOLOR Then
                    If t_TOP < pic.Bottom Then
                        t_TOP = pic.Bottom
                    End If
                    If t_LEFT < pic.Left Then
                        t_LEFT = pic.Left
                    End If
                End If
                pic = Nothing
            End If
        Next
        P_MAXTAG = P_MAXTAG + 1

        ' The name and tag are "CTL" plus the next tag, the same scheme as card fields, so labels
        ' and fields share one tag sequence and one slot array.
        pic = New Microsoft.VisualBasic.PowerPacks.RectangleShape
        With pic
            .Name = "CTL" & P_MAXTAG
            .BackColor = Color.White
            .BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Transparent
            .BorderStyle = DashStyle.Solid
            ' A transparent border leaves only the text visible, unlike the black border of card
            ' fields.
            .BorderColor = Color.Transparent
            .BorderWidth = 1
            .SelectionColor = Color.Transparent
            ' Sized from the owner form's font and the label text. FormOwnerForm is set only by
            ' ShowDialog(FormOwner), so the plain ShowDialog overload leaves it Nothing here.
            .Size = PF_STRINGSIZE(pic, FormOwnerForm.Font, 0, iFLDTEXT)
            PD_CARD_CONTROL(P_MAXTAG).sDATANO = iNO
            ' sTYPE 0 marks a label; the duplicate check in S_RET_FORM_FEILDADD skips such slots.
            PD_CARD_CONTROL(P_MAXTAG).sTYPE = 0
            PD_CARD_CONTROL(P_MAXTAG).sFONT = Custom_FORM.Font
            PD_CARD_CONTROL(P_MAXTAG).sFORECOLOR = Color.Black
            PD_CARD_CONTROL(P_MAXTAG).sBACKCOLOR = .BackColor
            PD_CARD_CONTROL(P_MAXTAG).sTEXT = iFLDTEXT

            ' With no target-coloured shape the label goes to the top right of the owner form, 40
            ' pixels from the edge.
            If t_TOP = 0 Then
                .Location = New System.Drawing.Point((FormOwnerForm.ClientSize.Width - .Width - 40), t_TOP)
            Else
                .Location = New System.Drawing.Point(t_LEFT, t_TOP)
            End If
            .Tag = P_MAXTAG
            PD_CARD_CONTROL(P_MAXTAG).sCONTROLNAME = .Name
            PD_CARD_CONTROL(P_MAXTAG).sCTLTOP = .Top * PD_PIXELSMM_Y
            PD_CARD_CONTROL(P_MAXTAG).sCTLLEFT = .Left * PD_PIXELSMM_X
            PD_CARD_CONTROL(P_MAXTAG).sCTLHEIGHT = .Height * PD_PIXELSMM_Y
            PD_CARD_CONTROL(P_MAXTAG).sCTLWIDTH = .Width * PD_PIXELSMM_X
            PD_CARD_CONTROL(P_MAXTAG).sBORDERCOLOR = .BorderColor
            ' Unlike the card field routine, the border width is stored in pixels without scaling.
            PD_CARD_CONTROL(P_MAXTAG).sBORDERWIDTH = .BorderWidth
            PD_CARD_CONTROL(P_MAXTAG).sGRIDFONT = Custom_FORM.Font
            PD_CARD_CONTROL(P_MAXTAG).sREFERENCEFONT = Custom_FORM.Font
            PD_CARD_CONTROL(P_MAXTAG).sUSE = True
        End With
        ' Parented last, then the container's add and remove events are raised with the dummy
        ' TextBox, as for card fields.
        pic.Parent = Custom_CONT
        DmyPic = New TextBox
        DmyPic.Name = "DmyPic" & P_MAXTAG
        Custom_CONT.Controls.Add(DmyPic)
        Custom_CONT.Controls.Remove(DmyPic)
        S_ADD = True

        Exit Sub
S_RET_FORM_LABELADD_Err:
        MsgBox(Err.Description)
    End Sub

End Class
