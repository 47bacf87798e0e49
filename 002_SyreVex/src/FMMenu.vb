' Main menu screen, shown as an MDI child of FMMain. Load finishes pending update renames and
' styles the panel from the system settings. When a file was dropped (CsDropFile), Load also runs
' a chain of dialogs that picks a processing kind and a database, then imports the file through
' dRProgres. Shown builds the menu with SMenuSet, loads the memo table and reserve count, and
' hands a dropped file on to SRetSelect or fSPset. List, Enter and tool strip actions all go
' through SMenuRet, which records the code in PD_SYORI and switches menus or opens forms. Drop
' fields set in Load are read in Shown, so OnLoad defers Shown until Load has returned.
Imports System.Xml
Imports basProtect
Imports basXML
Imports basOledb
Imports basFile


Partial Friend Class FMMenu
    '*******************************************************************************
    ' プログラム名         : メインメニュー
    '*******************************************************************************

    Private MenuCtl As Control
    Private BolErr As Boolean
    Private PageCount As Integer = 1
    Private SMsg As PD_XML_MSGBOX_TYPE
    '** 予約件数　**
    Private SReservCount As String
    '** ドロップファイル名　**
    Private SDropSheet As String
    '** ドロップ後処理　**
    Private SDropSyori As Integer
    '** ドロップデータベース名　**
    Private SDropMdbName As String
    '**  フィールドテーブル　**
    Private SFldTbl As DataTable

    '** LOOP制御変数　**
    Private I As Integer
    ''' <summary>
    ''' Creating the menu form also makes FMMain its MDI parent and shows FMMain at once. Load
    ''' assigns the same parent again before doing any of its own work.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        '** 親画面設定
        Me.MdiParent = FMMain
        FMMain.Show()
    End Sub

    '*******************************************************************************
    '* プロパティ名      : CsDropFile
    '* 機能             : ドロップファイル名のアクセス　**
    '* 備考             : なし
    '*******************************************************************************
    Public Property CsDropFile As String = Nothing

    ''' <summary>
    ''' While False, Load renames pending update and manual files in the application folder. Setting
    ''' it True skips those renames and leaves the rest of Load unchanged.
    ''' </summary>
    Public Property CsUpdateSys As Boolean = False

    ' Mono raises Shown while Load still waits in the drop dialogs; Shown then waits for the end of Load.
    Private SLoading, SShownLate As Boolean
    ''' <summary>
    ''' Raises Load with SLoading set, so a Shown that arrives while Load is blocked in a modal drop
    ''' dialog only sets SShownLate. After Load returns, OnShown is raised here, and the Shown
    ''' handler now runs its full body with the drop fields already filled.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        SLoading = True : MyBase.OnLoad(e) : SLoading = False
        If SShownLate Then OnShown(e)
    End Sub
    '*******************************************************************************
    '* プロパティ名      : FMMenu_Activated
    '* 機能             : Activated処理
    '* 備考             : なし
    '*******************************************************************************
    Private Sub FMMenu_Activated(Sender As Object, e As EventArgs) Handles Me.Activated
        '** フォームの左上をクライアントの左上位置へ
        '   あらかじめtop=0,left=0としておくこと
        Me.SetBounds(0, 0, Me.Width, Me.Height)
        ' Each activation resets the main caption to PD_MSGTITLE, dropping the 《item》 suffix that
        ' SMenuRet appends for the last run item.
        FMMain.Text = PD_MSGTITLE
        '** メニューリストにてフォーカスを取り
        '   項目があれば先頭を選択
        Me.ListMenu.Focus()
        ' Activation always selects the first item rather than the last one run; on an empty list
        ' nothing is selected and the focus stays on the list.
        If Me.ListMenu.Items.Count > 0 Then Me.ListMenu.Items(0).Selected = True
    End Sub

    '*******************************************************************************
    '* プロパティ名      : FMMenu_FormClosing
    '* 機能             : FormClosing処理
    '* 備考             : なし
    '*******************************************************************************
    Private Sub FMMenu_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '** 大枠図取得
        For Each TmpCtl As Control In FMMain.Controls
            ' Only the first ShapeContainer in FMMain.Controls is examined: the outer loop exits
            ' after it whether or not it held a rectangle.
            If Not TypeOf TmpCtl Is Microsoft.VisualBasic.PowerPacks.ShapeContainer Then Continue For
            For Each TmpShpComp As Microsoft.VisualBasic.PowerPacks.Shape In CType(TmpCtl, Microsoft.VisualBasic.PowerPacks.ShapeContainer).Shapes
                If TypeOf TmpShpComp Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                    '** コンポーネント非表示
                    TmpShpComp.Visible = False
                    ' Only the first RectangleShape is hidden. FMMain_Shown makes the same shape
                    ' visible again with an identical loop, so the two searches must stay in step.
                    Exit For
                End If
            Next
            '** 大枠図は一つしか描かれない為ループ終了
            Exit For
        Next
    End Sub

    '*******************************************************************************
    '* プロシージャ名   : FMMain_KeyDown
    '* 機能             : フォーム上でのKeyDownイベント
    '* 備考             : なし
    '*******************************************************************************
    Private Sub FMMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter acts only when an item is selected. The selected item's Tag holds the Run text
        ' from the menu XML, so every listed item needs a Run element because Tag.ToString is
        ' called here.
        If 0 < Me.ListMenu.SelectedItems.Count Then
            Select Case e.KeyCode
                Case Keys.Return
                    e.Handled = True
                    ' Unlike ListMenu_DoubleClick, this path has no Try, so an exception raised
                    ' while SMenuRet runs goes on to the caller of the key event.
                    Call SMenuRet(Me.ListMenu.SelectedItems(0).Tag.ToString)
            End Select
        End If
    End Sub

    '*******************************************************************************
    '* プロシージャ名    : FMMenu_Load
    '* 機能             : フォームのロードイベント
    '* 備考             : なし
    '*******************************************************************************
    Private Sub FMMenu_Load(eventSender As Object, eventArgs As EventArgs) _
        Handles MyBase.Load
        '*******************************************************************************
        '* 機能      : Formの起動処理
        '*           :
        '* 返り値    : なし
        '*******************************************************************************
        '** ドロップファイル後処理―

        Dim SRetFieldname As String = ""
        '** クライアントエリアを設定
        Call PS_CLIENTAREA()

        Me.MdiParent = FMMain
        ' During Load the caption shows the application title and file version; Shown replaces it
        ' with PD_MSGTITLE once the menu is built.
        FMMain.Text = PD_APPTITLE & "( " & PD_FILEVERSION & " )   "
        If CsUpdateSys = False Then
            ' A file with an .xml extension in the application folder is turned into the updater
            ' executable only after the user answers Yes to the UpdateSystem message. Any other
            ' answer leaves it in place for the next start.
            Dim SOldFile As String = PD_SYSTEM_SETTING.sAppFolder & "Torbenor-UP.xml"
            If PF_FILEEXISTS(SOldFile) = True Then

                Dim SRet As MsgBoxResult
                SRet = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("UpdateSystem"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                If SRet = MsgBoxResult.Yes Then
                    ' AllDialogs lets the shell show its progress and overwrite prompts. DoNothing
                    ' makes a cancel in those prompts return silently instead of throwing.
                    My.Computer.FileSystem.MoveFile(PD_SYSTEM_SETTING.sAppFolder & "Torbenor-UP.xml", PD_SYSTEM_SETTING.sAppFolder & "Torbenor-UP.exe", FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                    For I = 1 To 2
                        Select Case I
                            Case 1 : SRetFieldname = "VBBarCode4.BarCode.2"
                            Case 2 : SRetFieldname = "VBBarCode4.BarCode.4"
                        End Select
                        If PF_FILEEXISTS(PD_SYSTEM_SETTING.sAppFolder & SRetFieldname & ".xml") = True Then
                            My.Computer.FileSystem.MoveFile(PD_SYSTEM_SETTING.sAppFolder & SRetFieldname & ".xml", PD_SYSTEM_SETTING.sAppFolder & SRetFieldname & ".dll", FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
                        End If
                    Next

                End If
            End If

            ' These two manual renames run whenever CsUpdateSys is False, whatever the answer to
            ' the update question. A file without an extension gets .pdf appended.
            If PF_FILEEXISTS(PD_SYSTEM_SETTING.sAppFolder & "楽送マニュアル") = True Then
                My.Computer.FileSystem.MoveFile(PD_SYSTEM_SETTING.sAppFolder & "楽送マニュアル", PD_SYSTEM_SETTING.sAppFolder & "楽送マニュアル.pdf", FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
            End If
            If PF_FILEEXISTS(PD_SYSTEM_SETTING.sAppFolder & "楽送DMEditionマニュアル") = True Then
                My.Computer.FileSystem.MoveFile(PD_SYSTEM_SETTING.sAppFolder & "楽送DMEditionマニュアル", PD_SYSTEM_SETTING.sAppFolder & "楽送DMEditionマニュアル.pdf", FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)
            End If
        End If

        ' Moves an old list file to the name the rest of the form expects: if _MaskList.Ap is
        ' absent and MaskList.ap exists, it is renamed. With neither present, nothing happens, and
        ' Shown later skips the preparation dialog and the reserve count.
        Dim SFile As String = PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap"
        If PF_FILEEXISTS(SFile) = False Then
            SFile = PD_SYSTEM_SETTING.sDataFolder & "MaskList.ap"
            If PF_FILEEXISTS(SFile) = True Then
                My.Computer.FileSystem.RenameFile(PD_SYSTEM_SETTING.sDataFolder & "MaskList.ap", "_MaskList.Ap")
            End If
        End If
        '** フォント設定
        Me.Font = PD_FONT_MENU
        With LabelData
            .Font = PD_FONT_MENU
            ' The label text comes from the menu XML's Control item whose index PF_XMLSTRING_INDEX
            ' gives for "labelData"; InnerText is read straight off the returned node.
            .Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Control", "Item" & PF_XMLSTRING_INDEX("labelData"), _
                                     "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        End With

        ' The database name is display only: read-only and disabled. It is written again after the
        ' event hookup and after every database switch.
        With TextData
            .Font = PD_FONT_MENU
            .Text = PD_SYSTEM_SETTING.sMdbName
            .ReadOnly = True
            .Enabled = False
        End With
        ' With sSyskbn 2 the panel turns blue, and the reserve count label gets the same fore and
        ' back color, so its text cannot be seen. SReservCount is not read in that mode, and stays
        ' Nothing.
        If PD_SYSTEM_SETTING.sSyskbn = 2 Then
            LabelData.BackColor = Color.FromArgb(47, 78, 160)
            LabelBack1.BackColor = Color.FromArgb(47, 78, 160)
            With LabelReserveCount
                .BackColor = Color.FromArgb(47, 78, 160)
                .ForeColor = Color.FromArgb(47, 78, 160)
                .Font = New Font(PD_FONT_MENU.Name, 10)
                .Text = ""
            End With
            LabelReserveCountBack.BackColor = Color.FromArgb(47, 78, 160)
        Else
            LabelData.BackColor = Color.FromArgb(70, 70, 70)
            LabelBack1.BackColor = Color.FromArgb(70, 70, 70)
            '** 予約件数用ラベルのフォント設定
            With LabelReserveCount
                .Font = New Font(PD_FONT_MENU.Name, 10)
                .Text = ""
            End With
            ' SReservCount is the prefix put before the row count. For example, prefix & 25 & "件"
            ' gives the label text after Shown or a database switch.
            SReservCount = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Control", "Item" & PF_XMLSTRING_INDEX("labelReserveCount"), _
                                    "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        '** メニュー設定
        With ListMenu
            .Font = PD_FONT_MENU
            .View = View.List
        End With
        ' If either saved size is zero, the width comes from the list's designed width and the
        ' height from PD_SIZE_MAINFORM. Otherwise the outer size saved by FMMenu_Resize is
        ' restored.
        If PD_SYSTEM_SETTING.sMenuHeight = 0 OrElse PD_SYSTEM_SETTING.sMenuWidth = 0 Then
            Me.SetBounds(0, 0, ListMenu.Width, PD_SIZE_MAINFORM.Height)
        Else : Me.SetBounds(0, 0, PD_SYSTEM_SETTING.sMenuWidth, PD_SYSTEM_SETTING.sMenuHeight)
        End If
        ' The list fills the client area below its own top; FMMenu_Resize repeats the same
        ' formula.
        ListMenu.Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height - ListMenu.Top)

        ButtonMdbChange.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Control", "Item" & PF_XMLSTRING_INDEX("buttonMdbChange"), _
                               "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        '** 空のステータスバー設定
        PS_SETSTATUS(0, Nothing)
        '** イベントを一旦削除して登録
        RemoveHandler Me.Resize, AddressOf FMMenu_Resize
        ' The handler is attached only after the sizing above. The SetBounds calls in Load
        ' therefore do not write their sizes back into sMenuHeight and sMenuWidth.
        AddHandler Me.Resize, AddressOf FMMenu_Resize
        TextData.Text = PD_SYSTEM_SETTING.sMdbName


        '** ドロップファイルの後処理

        Dim SFlds As Integer = 0
        ' Without a dropped file, Load ends here. Everything below handles the dropped file in
        ' stages, and each stage checks CsDropFile again.
        If Nothing = CsDropFile Then Exit Sub

        '** ドロッブチェック
        SRetFieldname = PF_DROPFILECHECK(CsDropFile, SFlds, SDropSheet)

        ' PF_DROPFILECHECK's result is kept in SRetFieldname for the field setting dialog, and
        ' SFlds and SDropSheet are passed along with the file. In DrDropOpen, OK keeps the chosen
        ' kind in SDropSyori; any other result clears CsDropFile and sets SDropSyori to 0, which
        ' stops every later stage.
        If Nothing <> CsDropFile Then
            With New DrDropOpen
                .StartPosition = FormStartPosition.CenterParent
                Select Case .ShowDialog()
                    Case System.Windows.Forms.DialogResult.OK
                        SDropSyori = .CsSyori
                    Case Else
                        CsDropFile = Nothing
                        SDropSyori = 0
                End Select
                .Dispose()
            End With
        End If
        '** データベース選択（新規・選択）
        If Nothing <> CsDropFile Then
            ' Kinds as this code uses them: 3 goes through dRDropNewData and dRDropFieldSet and
            ' imports as DropNew. Kinds 1 and 2 stop after the database name is saved. Kinds 4 and
            ' 5 take the field table from dRDropReadData and import as DropAdd or DropAddTo.
            If SDropSyori = 3 Then
                With New dRDropNewData
                    .StartPosition = FormStartPosition.CenterParent
                    Select Case .ShowDialog()
                        Case System.Windows.Forms.DialogResult.OK
                            ' The new database name is kept only in SDropMdbName for dRProgres;
                            ' PD_SYSTEM_SETTING.sMdbName is left as it was in this branch.
                            SDropMdbName = .csMdbName
                        Case Else
                            CsDropFile = Nothing
                            SDropSyori = 0
                    End Select
                    .Dispose()
                End With
            Else
                With New dRDropReadData
                    .StartPosition = FormStartPosition.CenterParent
                    .csSyori = SDropSyori
                    ' The read dialog receives the processing kind and the field count passed
                    ' through PF_DROPFILECHECK.
                    .csFldCt = SFlds
                    Select Case .ShowDialog()
                        Case System.Windows.Forms.DialogResult.OK
                            SDropMdbName = .csMdbName
                            ' In this branch the chosen database becomes the current one, and that
                            ' name is what gets saved under SetMdb further down.
                            PD_SYSTEM_SETTING.sMdbName = SDropMdbName
                            If SDropSyori = 4 OrElse SDropSyori = 5 Then
                                SFldTbl = New DataTable
                                ' Copy gives a table of its own with the same columns and rows, so
                                ' it stays usable after the dialog is disposed a few lines below.
                                SFldTbl = .csTBL.Copy
                            End If
                        Case Else
                            CsDropFile = Nothing
                            SDropSyori = 0
                    End Select
                    .Dispose()
                End With
            End If
        End If

        '** フィールド設定読込み
        Dim SFiles() As String = Nothing
        Dim SSheets() As String = Nothing
        If Nothing <> CsDropFile Then
            Select Case SDropSyori
                Case 3
                    ' The field mapping dialog gets the file, the sheet and the name returned by
                    ' PF_DROPFILECHECK. On OK it returns the field table plus the csFiles and
                    ' csSheets arrays, which dRProgres later takes as CsDropFiles and
                    ' CsDropSheets; for other kinds both arrays stay Nothing.
                    With New dRDropFieldSet
                        .StartPosition = FormStartPosition.CenterParent
                        .csFILENAME = CsDropFile
                        .csSHEET = SDropSheet
                        .csFIELDNAME = SRetFieldname
                        Select Case .ShowDialog()
                            Case System.Windows.Forms.DialogResult.OK
                                SFldTbl = New DataTable
                                SFldTbl = .csTBL.Copy
                                SFiles = .csFiles
                                SSheets = .csSheets
                            Case Else
                                CsDropFile = Nothing
                                SDropSyori = 0
                        End Select
                        .Dispose()
                    End With
                ' Kinds 4 and 5 already hold SFldTbl from the read dialog, so there is nothing to
                ' set here.
                Case 4, 5
                Case Else
            End Select
        End If

        ' A cancel in any dialog above has cleared CsDropFile, so Load ends here without saving
        ' anything.
        If Nothing = CsDropFile Then Exit Sub

        ' Writes the current database name to the setting XML under SetMdb before the import runs.
        Call PF_SETXMLSTRING(PD_SYSTEM_SETTING.sMdbName, PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "SetMdb", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        '** 既存DBの一般リン読込み時は次へ
        If SDropSyori = 1 OrElse SDropSyori = 2 Then Exit Sub

        '** 一般リンを読み込む場合、リン一覧へ
        Dim Dr As New dRProgres
        ' The import dialog takes the file, sheet, target database, field table and file and sheet
        ' lists. The processing kind maps to a text: 4 gives DropAdd, 5 gives DropAddTo, and 3 or
        ' any other value gives DropNew.
        With Dr
            .CustomOwnerForm = Me
            .CustomSetFileName = CsDropFile
            .CustomSetSheetName = SDropSheet
            '** 新規　OR 既存の本紙（サブ）読込み
            .CustomMDBNAME = SDropMdbName
            .CustomDatatable = SFldTbl
            .CsDropFiles = SFiles
            .CsDropSheets = SSheets
            .StartPosition = FormStartPosition.CenterParent
            Select Case SDropSyori
                Case 4 : .CustomSyori = "DropAdd"
                Case 5 : .CustomSyori = "DropAddTo"
                Case Else : .CustomSyori = "DropNew"
            End Select
            ' Only OK keeps the drop state. A cancel clears CsDropFile and SDropSyori, so Shown
            ' builds the menu but does not go on to the selection screen.
            Select Case .ShowDialog()
                Case System.Windows.Forms.DialogResult.OK
                Case Else
                    CsDropFile = Nothing
                    SDropSyori = 0
            End Select
        End With
    End Sub
    '*******************************************************************************
    '* プロシージャ名    : pFncMenu_Click
    '* 機能             : メニューのクリック処理
    '* 備考             : なし
    '*******************************************************************************
    Private Sub FncMenu_Click(Sender As Object, e As EventArgs)
        '**実行処理仕分（セレクト）
        Call SMenuRet(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub

    ''' <summary>
    ''' Fills both ListMenu and FMMain.FncMenu from one menu XML section, chosen by
    ''' PD_SYORI.sDispMenu and the system kind, and colors the form from the MenuColor setting. It
    ''' then selects the item whose Tag equals sPreviousMenu, or the first item, and clears
    ''' sPreviousMenu. Every caller needs the chosen section to hold at least one item, because
    ''' Items(0) and SelectedItems(0) are indexed unconditionally.
    ''' </summary>
    Private Sub SMenuSet()
        '*******************************************************************************
        '* 機能      : メニューの表示処理
        '*           :
        '* 返り値    : なし
        '*******************************************************************************

        Dim SMenuName As String = Nothing
        ' For a sDispMenu other than the three known codes, SMenuName stays Nothing and SColor
        ' keeps the default Color.
        Dim SColor As Color
        ' True when the current database holds a Save_DWData table; the MS0201 item is then marked
        ' as in progress.
        Dim Bol4Ji As Boolean = False
        Select Case PD_SYORI.sDispMenu
            Case "MM0101"
                If PD_SYSTEM_SETTING.sSyskbn = 2 Then
                    SMenuName = "DMMenu_Main"
                Else
                    ' Outside sSyskbn 2, sMainMenu 1 picks the label main menu and any other value
                    ' picks the standard main menu.
                    Select Case PD_SYSTEM_SETTING.sMainMenu
                        Case 1 : SMenuName = "LabelMenu_Main"
                        Case Else : SMenuName = "Menu_Main"
                    End Select

                End If
                ' MenuColor is stored as one signed ARGB integer. For example, -16776961 (hex
                ' FF0000FF) gives opaque blue; a non-numeric value makes CInt throw.
                SColor = Color.FromArgb(CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "Main", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)))
                ' The table check is skipped when the last run code is MS6601, because SMenuRet
                ' stores that code before it calls SMenuSet for file management. Bol4Ji then stays
                ' False and no connection is built in that path.
                If PD_SYORI.sMenuRet <> "MS6601" Then
                    If PD_connection_DATA.ConnectionString = Nothing Then
                        ' A connection is built only when the shared connection string is empty or
                        ' Nothing. An existing connection is reused as is, even if sMdbName has
                        ' changed since it was built.
                        PD_connection_DATA = New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb")
                    End If
                    Bol4Ji = PF_TABLEEXISTS("Save_DWData", 0, Nothing, False)
                End If
            Case "MM0301"
                If PD_SYSTEM_SETTING.sSyskbn = 2 Then
                    SMenuName = "DMMenu_Setting"
                Else
                    SMenuName = "Menu_Setting"
                End If
                SColor = Color.FromArgb(CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "Setting", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)))
            Case "MM0201"
                SMenuName = "Menu_Support"
                SColor = Color.FromArgb(CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "Support", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)))
            Case Else

        End Select

        ' Index of the item to select; it stays 0, the first item, when no Tag matches
        ' sPreviousMenu.
        Dim Rtn As Integer
        '** 背景色設定
        Me.BackColor = SColor
        ListMenu.BackColor = SColor
        '** リストボックスに値をセット
        ListMenu.Items.Clear()
        Dim Xmlnodelist As XmlNodeList
        Xmlnodelist = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", SMenuName, "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim Xmlel As XmlElement = Nothing
        Dim Str As String = ""
        ' Each Item node becomes one ListViewItem. Its Text, Icon, ToolTip and Run children fill
        ' Text, ImageIndex, ToolTipText and Tag; other children are ignored, and a missing child
        ' leaves that property at its default.
        For L = 0 To Xmlnodelist.Count - 1
            Dim Lt_Item As New ListViewItem
            For M = 0 To Xmlnodelist.Item(L).ChildNodes.Count - 1
                Select Case Xmlnodelist.Item(L).ChildNodes(M).Name
                    Case "Text"
                        Xmlel = CType(Xmlnodelist.Item(L).ChildNodes(M), XmlElement)
                        ' The MS0201 entry is found by the Index attribute on its Text element,
                        ' and a missing attribute reads as an empty string. With Save_DWData
                        ' present, an item text T is shown as T(作業中).
                        If "MS0201" = Xmlel.GetAttribute("Index").ToString AndAlso Bol4Ji Then
                            Str = Xmlnodelist.Item(L).ChildNodes(M).InnerText & "(作業中)"
                        Else
                            Str = Xmlnodelist.Item(L).ChildNodes(M).InnerText
                        End If
                        Lt_Item.Text = Str
                    Case "Icon"
                        ' ImageIndex refers to the list's image list, and a non-numeric Icon text
                        ' makes CInt throw.
                        Lt_Item.ImageIndex = CInt(Xmlnodelist.Item(L).ChildNodes(M).InnerText)
                    Case "ToolTip"
                        Lt_Item.ToolTipText = Xmlnodelist.Item(L).ChildNodes(M).InnerText
                    Case "Run"
                        Lt_Item.Tag = Xmlnodelist.Item(L).ChildNodes(M).InnerText
                End Select
            Next
            ListMenu.Items.Add(Lt_Item)
        Next

        '** メニューアイテムを全てクリア
        FMMain.FncMenu.Items.Clear()
        FMMain.FncMenu.CanOverflow = True

        ' The same section is fetched again to build the tool strip. Its items take Text, ToolTip,
        ' Run as Tag and KeyCode as a shortcut, with no icon and no in-progress mark.
        Xmlnodelist = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", SMenuName, "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        For L = 0 To Xmlnodelist.Count - 1
            Dim Tic_Item As New ToolStripMenuItem
            Tic_Item.Overflow = ToolStripItemOverflow.AsNeeded
            For M = 0 To Xmlnodelist.Item(L).ChildNodes.Count - 1
                Select Case Xmlnodelist.Item(L).ChildNodes(M).Name
                    Case "Text"
                        Tic_Item.Text = Xmlnodelist.Item(L).ChildNodes(M).InnerText
                    Case "ToolTip"
                        Tic_Item.ToolTipText = Xmlnodelist.Item(L).ChildNodes(M).InnerText
                    Case "Run"
                        Tic_Item.Tag = Xmlnodelist.Item(L).ChildNodes(M).InnerText
                    Case "KeyCode"
                        ' KeyCode holds an integer Keys value, modifiers included. For example,
                        ' 112 is F1 and 131184 is Control (131072) plus F1.
                        Tic_Item.ShortcutKeys = CType(CInt(Xmlnodelist.Item(L).ChildNodes(M).InnerText), Keys)
                End Select
            Next
            FMMain.FncMenu.Items.Add(Tic_Item)
        Next

        With FMMain.FncMenu
            For L = 0 To .Items.Count - 1
                ' The tool strip items are new on every rebuild, so each carries a single Click
                ' handler leading to FncMenu_Click and SMenuRet.
                AddHandler .Items(L).Click, AddressOf FncMenu_Click
            Next
        End With

        '** フォーカス設定
        Me.ListMenu.Focus()
        ' A sPreviousMenu of Nothing or "" selects the first item.
        If Nothing = PD_SYORI.sPreviousMenu Then
            ListMenu.Items(0).Selected = True
        Else
            Rtn = 0
            With Me.ListMenu
                ' Items without a Tag are skipped, and the first Tag equal to sPreviousMenu wins.
                For S As Integer = 0 To .Items.Count - 1
                    If .Items(S).Tag Is Nothing Then
                        Continue For
                    End If
                    If .Items(S).Tag.ToString = PD_SYORI.sPreviousMenu Then
                        Rtn = S
                        Exit For
                    End If

                Next

                '** 基点を設定
                .Items(Rtn).Selected = True
            End With

        End If
        ' Makes the selected item the focused one so that Enter and the arrow keys start from it.
        ' Clearing sPreviousMenu makes the next rebuild start at the top unless SMenuRet sets it
        ' again.
        ListMenu.FocusedItem = ListMenu.SelectedItems(0)
        ListMenu.Select()

        PD_SYORI.sPreviousMenu = Nothing
    End Sub

    '*******************************************************************************
    '* プロシージャ名   : SMenuRet
    '* 機能             : メニューの実行メソッド      
    '* 引数             : StrRetSyori - メニューコード
    '* 戻り値           : なし
    '* 備考             : なし
    '*******************************************************************************
    Public Sub SMenuRet(Optional StrRetSyori As String = Nothing)
        '** メニュー実行前に対象メニューを特定
        Dim Str As String
        ' Every action first calls PF_CODEMETERCHECK. On failure it shows the text from
        ' _Message.xml in the work folder if that file exists, otherwise the run message XML
        ' entry, and End then stops the whole application at once without the usual form closing
        ' events.
        If Not PF_CODEMETERCHECK() Then
            '** コードメーターチェック
            If Not PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder & "_Message.xml") Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "CodeMeter", "MsgBox", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Else
                Str = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sWorkFolder & "_Message.xml", "Message", "CodeMater", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                MsgBox(Str, MsgBoxStyle.Information, "楽送")
            End If
            End
        End If

        Dim SRetItem As String = ""
        ' Menu switches set the item to select after the rebuild. For example, going to the main
        ' menu from the settings menu sets sPreviousMenu to MM0301, so SMenuSet selects the main
        ' list item tagged MM0301 if one exists.
        Select Case StrRetSyori
            Case "MM0101" : '** 主メニュー
                PD_SYORI.sPreviousMenu = PD_SYORI.sDispMenu
            Case "MM0201" : '** サポートメニュー
                PD_SYORI.sPreviousMenu = Nothing
            Case "MM0301" : '** 設定メニュー
                PD_SYORI.sPreviousMenu = Nothing
        End Select

        Try
            ' The caption text is looked up in the menu that is on display now, before any switch,
            ' under the code's Text index. A failed lookup, such as InnerText on a missing node,
            ' is caught before the 《》 brackets are added, so the caption shows only the title.
            Select Case PD_SYORI.sDispMenu
                Case "MM0101"
                    If PD_SYSTEM_SETTING.sSyskbn = 2 Then
                        SRetItem = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "DMMenu_Main", "Item", "Text" & PF_XMLSTRING_INDEX(StrRetSyori), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                    Else
                        SRetItem = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Menu_Main", "Item", "Text" & PF_XMLSTRING_INDEX(StrRetSyori), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                    End If
                Case "MM0301"
                    If PD_SYSTEM_SETTING.sSyskbn = 2 Then
                        SRetItem = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "DMMenu_Setting", "Item", "Text" & PF_XMLSTRING_INDEX(StrRetSyori), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                    Else
                        SRetItem = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Menu_Setting", "Item", "Text" & PF_XMLSTRING_INDEX(StrRetSyori), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                    End If
                Case "MM0201"
                    SRetItem = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Menu_Support", "Item", "Text" & PF_XMLSTRING_INDEX(StrRetSyori), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            End Select

            SRetItem = "《" & SRetItem & "》"
        Catch ex As Exception
            '** 取得できない場合は無視

        End Try

        FMMain.Text = PD_MSGTITLE & "  " & SRetItem

        Try
            ' Switches the input method to hiragana while the form still has a live handle; any
            ' failure here is ignored.
            If Me.IsDisposed = False Then
                '** ひらがなモードへ変更
                PS_CHANGEIMEMODE(Me.Handle, ImeMode.Hiragana, True)
            End If
        Catch ex As Exception

        End Try
        '** 戻り値を設定
        PD_SYORI.sMenuRet = StrRetSyori
        ' Ordinary run codes are remembered so that the next SMenuSet selects the item that was
        ' last run. Menu switch codes were already handled at the start of this method.
        If "MM0101" <> StrRetSyori AndAlso "MM0201" <> StrRetSyori AndAlso "MM0301" <> StrRetSyori Then PD_SYORI.sPreviousMenu = StrRetSyori
        ' While the current database is the template "_書式テンプレート", only the listed codes go on. Any
        ' other code returns silently, after the caption and sMenuRet have already been updated.
        If "_書式テンプレート" = PD_SYSTEM_SETTING.sMdbName Then
            Select Case StrRetSyori
                Case "MC0101" : '** 終了
                Case "MM0101" : '** 主メニュー
                Case "MM0201" : '** サポートメニュー
                Case "MM0301" : '** 設定メニュー
                Case "MS6301" : '** 印刷メモリ
                Case "MS6401" : '** 郵便辞書取り込み処理
                Case "MS6501" : '** 問い番号管理
                Case "MS6601" : '** ファイル管理
                Case "MS8101" : '** かな印字設定
                Case "MS8701" : '** ファイル設定
                Case "MS8801" : '** システム設定
                Case "MS0501" : '** DB切替
                Case "MS8901" : '** システム更新
                Case "MC0909" : '** お問い合わせ
                Case "MC0808" : '** マニュアル
                Case Else
                    Exit Sub
            End Select
        End If

        ' Each code opens or runs one action. A code not listed here does nothing beyond the
        ' caption and the PD_SYORI updates above.
        Select Case StrRetSyori
            Case "MC0101" : '** 終了
                FMMain.Close()
            Case "MM0101" : '** 主メニュー
                PD_SYORI.sDispMenu = "MM0101"
                ' PS_FORM_FUNCTIONSET runs before SMenuSet on every menu switch, after sDispMenu
                ' names the new menu.
                Call PS_FORM_FUNCTIONSET()
                Call SMenuSet()
                Exit Sub

            Case "MM0201" : '** サポートメニュー
                PD_SYORI.sDispMenu = "MM0201"
                Call PS_FORM_FUNCTIONSET()
                Call SMenuSet()
            Case "MM0301" : '** 設定メニュー
                PD_SYORI.sDispMenu = "MM0301"
                Call PS_FORM_FUNCTIONSET()
                Call SMenuSet()

            Case "MS0101" : '** 検索発行
                ' Items that need the data tables return silently when PD_SYSTEMTABLE_CHECK is
                ' False.
                If PD_SYSTEMTABLE_CHECK = False Then Exit Sub
                Dim FR As New FRFind
                FR.Show()
            ' MS0201, MS0301 and MS0401 all open the selection box through SRetSelect. They differ
            ' only by the code already stored in PD_SYORI.sMenuRet.
            Case "MS0201" : '** 選択発行
                If PD_SYSTEMTABLE_CHECK = False Then Exit Sub
                SRetSelect()
            Case "MS0301" : '** 検索印刷
                If PD_SYSTEMTABLE_CHECK = False Then Exit Sub
                SRetSelect()
            Case "MS0401" : '** 選択印刷
                If PD_SYSTEMTABLE_CHECK = False Then Exit Sub
                SRetSelect()
            Case "MS6101" : '** 選択データ管理
                Dim FR As New FRComboList
                ' The parent set before Show, as for FRList below.
                FR.MdiParent = FMMain
                FR.Show()
            Case "MS6201" : '** 参照データ管理
                Dim FR As New FRReferenceList
                ' The parent set before Show, as for FRList below.
                FR.MdiParent = FMMain
                FR.Show()
            Case "MS6301" : '** 印刷メモリ
                Dim FR As New FRMemory
                FR.StartPosition = FormStartPosition.CenterParent
                ' The parent set before Show, as for FRList below.
                FR.MdiParent = FMMain
                FR.Show()
            Case "MS6401" : '** 郵便辞書取り込み処理（郵便局の郵便辞書を取り込む）
                Dim FR As New FRPostalcode
                FR.StartPosition = FormStartPosition.CenterParent
                ' Opened as a modal dialog with no MDI parent, so the menu waits until it closes.
                FR.ShowDialog()
            Case "MS6501" : '** 問い番号管理
                Dim FR As New FRMailNo
                ' The parent set before Show, as for FRList below.
                FR.MdiParent = FMMain
                FR.Show()
            Case "MS6601" : '** ファイル管理
                ' Rebuilds the menu first. Because sMenuRet is now MS6601, SMenuSet does not open
                ' or check the database in this call.
                SMenuSet()

                '** ファイル（MDBファイル）
                If SFncWorkFile() = True Then
                    '** ファイルが使用中の場合はメッセージ表示して終了
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Menu_Main", "Item", "MsgBox" & PF_XMLSTRING_INDEX("WorkFile"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                End If

                ' The backup dialog opens only when SFncWorkFile finds no lock file. SFncWorkFile
                ' also answers True when the list file cannot be read, which stops here too.
                Dim FR As New FRBackup
                FR.ShowDialog()

            Case "MS6701" : '** 更新予約確認
                Dim FR As New fRUpdateSet
                ' The parent set before Show, as for FRList below.
                FR.MdiParent = FMMain
                FR.Show()

            Case "MS8101", "MS8201" : '** かな印字設定
                '** 個別設定あり
                If PD_SYSTEMTABLE_CHECK = False Then Exit Sub
                Dim FR As New fSPset
                FR.Show()
            Case "MS8301" : '**数式計算設定
                If PD_SYSTEMTABLE_CHECK = False Then Exit Sub
                Dim FR As New fSFCalcu
                FR.StartPosition = FormStartPosition.CenterParent
                FR.ShowDialog()

            Case "MS8401" : '** カード設定
                If PD_SYSTEMTABLE_CHECK = False Then Exit Sub
                ' This uses the default form instance, so repeated calls reuse the same window
                ' while it is open.
                ' The parent set before Show, as for FRList below.
                fSFset.MdiParent = FMMain
                fSFset.Show()
            Case "MS8501" : '** リスト設定
                If PD_SYSTEMTABLE_CHECK = False Then Exit Sub
                Dim FR As New fSCset
                ' The parent set before Show, as for FRList below.
                FR.MdiParent = FMMain
                FR.Show()
            Case "MS8701" : '** ファイル設定
                Dim FR As New fSFile
                FR.ShowDialog()
                ListMenu.Focus() ' As after the switch's dialog: Mono leaves the focus nowhere once a name dialog of this screen has closed (Enter on the menu did nothing).
            Case "MS8801" : '** システム設定
                Dim FR As New fSSystem
                FR.ShowDialog()
            Case "MS8A01" : '** リンク設定
                Dim FR As New fSLinkageList
                FR.Show()

            Case "MS0501" : '** DB切替 (as the panel's button: the menu and the reserve count follow the switch)
                ' Runs the same handler as the panel button, passing this form as the sender.
                ButtonMdbChange_Click(Me, EventArgs.Empty)

            Case "MS8901" : '** システム更新
                If PD_SYSTEMTABLE_CHECK = False Then Exit Sub
                Call SRetUpdate()

            Case "MC0909" : '** お問い合わせ

                ' The contact text comes from _Message.xml in the work folder. An empty result
                ' shows the ContactInformation message from the run message XML instead.
                Str = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sWorkFolder & "_Message.xml", "Message", "ContactInformation", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                If Str = "" Then
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ContactInformation"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                End If
                MsgBox(Str, MsgBoxStyle.Information, "楽送")
            Case "MS0601" : '** リスト
                Dim FR As New FRList
                ' The parent set before Show: Mono, given it in Load, leaves a copy of the window on screen, which paints on
                ' after the screen is closed (ObjectDisposedException); Load sets the same parent again.
                FR.MdiParent = FMMain
                FR.Show()
            Case "MC0808" : '** マニュアル
                Dim SMan As String
                If PD_SYSTEM_SETTING.sSyskbn = 2 Then
                    ' The manual file name comes from the run message XML, using the DM entry for
                    ' sSyskbn 2. It is resolved against the application directory.
                    SMan = PF_GETXMLNODESTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Text" & PF_XMLSTRING_INDEX("ManualDM"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Else
                    SMan = PF_GETXMLNODESTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Text" & PF_XMLSTRING_INDEX("Manual"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End If

                If PF_FILEEXISTS(My.Application.Info.DirectoryPath & "\" & SMan) = False Then
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ManualNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Exit Sub
                End If

                ' Process.Start opens the manual with the program the system associates with its
                ' extension.
                System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\" & SMan)
        End Select

    End Sub

    '*******************************************************************************
    '* プロシージャ名   : ListMenu_DoubleClick()
    '* 機能             : メニューリスト上で実行
    '* 備考             : なし
    '*******************************************************************************
    Private Sub ListMenu_DoubleClick(sender As Object, e As EventArgs) Handles ListMenu.DoubleClick

        Try
            ' An empty selection does nothing. Any exception raised while SMenuRet runs, such as a
            ' Nothing Tag, is shown as a plain message box instead of going on to the caller.
            If 0 = ListMenu.SelectedItems.Count Then Exit Sub
            Call SMenuRet(ListMenu.SelectedItems(0).Tag.ToString)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    '*******************************************************************************
    '* プロシージャ名   : SRetSelect
    '* 機能             : SRetSelect処理
    '* 返り値           : なし
    '* 備考             : なし
    '*******************************************************************************
    Private Sub SRetSelect()
        '** 選択用ワークの再作成

        '** メニュー設定変更＆連打禁止
        FMMain.FncMenu.Enabled = False

        ' The tool strip has just been disabled and is not enabled again here. The WSELECTSTRING
        ' work table in database 1 is dropped if present and created again empty, so each
        ' selection session starts with no rows.
        If PF_TABLEEXISTS("WSELECTSTRING", 1, Nothing, False) = True Then
            PD_SQLWORK = "Drop Table WSELECTSTRING"
            Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        End If

        '** SQL文作成
        PD_SQLWORK = "CREATE TABLE WSELECTSTRING (SELECT_ID INTEGER,SELECT_STRING NText)"
        '** 実行
        Call PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)

        ' The selection text and operator are reset before the selection box opens.
        PD_SYORI.sSelectString = ""
        PD_SYORI.sSelectOperator = ""

        ' FRSelectBox is used as a default instance and receives the drop state. CsDropFile is
        ' then cleared so the dropped file goes to the selection box only once, while SDropSyori
        ' and SDropSheet keep their values.
        FRSelectBox.CsDropSyori = SDropSyori
        FRSelectBox.CsDropFile = CsDropFile
        FRSelectBox.CsDropSheet = SDropSheet
        CsDropFile = Nothing
        ' The parent set before Show, as for FRList in SMenuRet.
        FRSelectBox.MdiParent = FMMain
        FRSelectBox.Show()
    End Sub

    '*******************************************************************************
    '* プロシージャ名   : SRetUpdate
    '* 機能             : SRetUpdate処理
    '* 返り値           : なし
    '* 備考             : なし
    '*******************************************************************************
    Private Sub SRetUpdate()
        Dim SRet As MsgBoxResult

        '** システム更新の確認
        SRet = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Menu_Setting", "Item", "MsgBox" & PF_XMLSTRING_INDEX("UpdateRun"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' On Yes, the updater executable in the application directory starts with its fixed
        ' argument and End stops this application at once. Any other answer does nothing.
        If SRet = MsgBoxResult.Yes Then
            Process.Start(My.Application.Info.DirectoryPath & "\Torbenor-UP.exe", "/SyreVex-AutoRet")
            End
        End If
    End Sub

    '*******************************************************************************
    '* プロシージャ名   : FMMenu_Resize
    '* 機能             : フォームのResizeイベント
    '* 返り値           : なし
    '* 備考             : なし
    '*******************************************************************************
    Private Sub FMMenu_Resize(sender As Object, e As EventArgs)

        ' Saves the outer size, not the client size, into the settings on every resize. Load reads
        ' the saved values back the next time the menu is built.
        ListMenu.Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height - ListMenu.Top)

        PD_SYSTEM_SETTING.sMenuHeight = Me.Height
        PD_SYSTEM_SETTING.sMenuWidth = Me.Width
    End Sub

    '*******************************************************************************
    '* プロシージャ名   : ButtonMdbChange_Click
    '* 機能             : MDB切り替えボタンのClickイベント
    '* 返り値           : なし
    '* 備考             : なし
    '*******************************************************************************
    Private Sub ButtonMdbChange_Click(sender As Object, e As EventArgs) Handles ButtonMdbChange.Click
        '*******************************************************************************
        Dim FRdiag As Form
        ' Shown modally with this form as owner. On OK the menu is rebuilt and the reserve count
        ' is read again from DRData; with sSyskbn 2 the Nothing prefix joins as an empty string.
        FRdiag = New dRMdbChange

        '** データベース切替
        If DialogResult.OK = FRdiag.ShowDialog(Me) Then
            SMenuSet()
            '** 予約件数
            LabelReserveCount.Text = SReservCount & PF_EXECUTESCALAR("Select Count(*) From DRData", 1, False) & "件"
        End If
        ' After any result, the database name box is refreshed and the first item is selected
        ' again. That selection needs a non-empty list.
        FRdiag.Dispose()
        TextData.Text = PD_SYSTEM_SETTING.sMdbName
        ListMenu.Focus()
        ListMenu.Items(0).Selected = True
        ListMenu.FocusedItem = ListMenu.SelectedItems(0)
    End Sub

    '*******************************************************************************
    '* 機能             : ファイル使用状態処理
    '* 返り値           : 使用中の場合 - True:
    '*******************************************************************************
    Private Function SFncWorkFile() As Boolean
        '** 各MDBファイルのチェック処理
        Dim SFile As String = PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap"
        ' Starts False and becomes True on the first lock file found.
        Dim SRet As Boolean
        Try
            ' The list file is read inside the Try, so a missing or unreadable _MaskList.Ap returns
            ' True, as in use. Each line is taken as a database base name in Shift_JIS.
            Dim Text As String = IO.File.ReadAllText(SFile, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim Lines() As String = IO.File.ReadAllLines(SFile, System.Text.Encoding.GetEncoding("shift_jis"))
            ' Each line is treated as a base name. For example, a line "A" checks DataFolder &
            ' "A.ldb" and then "A.laccdb", and the first hit ends the loop.
            For I = 0 To Lines.Length - 1
                '** MDBファイルのロックチェック
                SFile = PD_SYSTEM_SETTING.sDataFolder & Lines(I) & ".ldb"
                If PF_FILEEXISTS(SFile) = True Then
                    SRet = True
                    Exit For
                End If
                '** MDBファイルのロックチェック
                SFile = PD_SYSTEM_SETTING.sDataFolder & Lines(I) & ".laccdb"
                If PF_FILEEXISTS(SFile) = True Then
                    SRet = True
                    Exit For
                End If
            Next
            '** メールファイルmdbのロックチェック
            SFile = PD_SYSTEM_SETTING.sDataFolder & Microsoft.VisualBasic.Left("_MailFile.mdb", "_MailFile.mdb".Length - 4) & ".ldb"
            If PF_FILEEXISTS(SFile) = True Then
                SRet = True
            End If
            '** メールファイルmdbのロックチェック
            SFile = PD_SYSTEM_SETTING.sDataFolder & Microsoft.VisualBasic.Left("_MailFile.mdb", "_MailFile.mdb".Length - 4) & ".laccdb"
            If PF_FILEEXISTS(SFile) = True Then
                SRet = True
            End If
            '** 補助ファイルmdbのロックチェック
            SFile = PD_SYSTEM_SETTING.sDataFolder & Microsoft.VisualBasic.Left("_hojyo.mdb", "_hojyo.mdb".Length - 4) & ".ldb"
            If PF_FILEEXISTS(SFile) = True Then
                SRet = True
            End If
            '** 補助ファイルmdbのロックチェック
            SFile = PD_SYSTEM_SETTING.sDataFolder & Microsoft.VisualBasic.Left("_hojyo.mdb", "_hojyo.mdb".Length - 4) & ".laccdb"
            If PF_FILEEXISTS(SFile) = True Then
                SRet = True
            End If
            Return SRet
        Catch ex As Exception
            '** チェックできない場合Trueを返す
            Return True
        End Try

    End Function


    '*******************************************************************************
    '* プロシージャ名   : FMMenu_ResizeEnd
    '* 機能             : FMMenu_ResizeEndイベント
    '* 備考             : なし
    '*******************************************************************************
    Private Sub FMMenu_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' The client area is set again once a resize drag ends, as Load does when it starts.
        Call PS_CLIENTAREA()
    End Sub

    '*******************************************************************************
    '* プロシージャ名   : FMMain_Shown
    '* 機能             : フォーム上でのShownイベント処理
    '* 備考             : なし
    '*******************************************************************************
    Private Sub FMMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' While Load is still running, this only records the request and returns. OnLoad raises
        ' Shown again once Load is done.
        If SLoading Then SShownLate = True : Return

        ' Lets pending paint messages run before the menu is built.
        Application.DoEvents()
        '** メニューリスト表示
        Call SMenuSet()

        ' When PD_DATAFOLDER_CHECK is False, the system settings dialog opens modally before
        ' anything else is loaded.
        If PD_DATAFOLDER_CHECK = False Then
            With New fSSystem
                .ShowDialog()

            End With
        End If
        ' The memo table loads only while the global is Nothing. If the adapter cannot be built
        ' the global stays Nothing and a later Shown tries again; if Fill fails, the new table is
        ' already assigned, so no further attempt is made.
        If PD_DATATABLE_MEMO Is Nothing Then
            Try
                '** メモテーブル読み込み
                PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter("SELECT MEM_NO, MEM_TEXT, MEM_FILE FROM SHFMemo ORDER BY MEM_NO;", PDCONNECTION_HOJYO)
                PD_DATATABLE_MEMO = New DataTable
                PDADAPTER_HOJYO.Fill(PD_DATATABLE_MEMO)
            Catch ex As Exception
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("SupportMemoGetErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End Try

        End If
        ' The wait cursor is set and painted before the preparation dialog and the count query may
        ' block.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        ' Everything in this block needs _MaskList.Ap. The preparation dialog runs while
        ' PD_DATATABLE_MASKALL is Nothing; then the data tables are checked, and either the count
        ' and SetMdb are written or the current database name is cleared.
        If PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap") = True Then

            If PD_DATATABLE_MASKALL Is Nothing Then
                With New dRPreparation
                    .StartPosition = FormStartPosition.CenterParent
                    .ShowDialog()
                End With
            End If

            If PD_SYSTEMTABLE_CHECK = True Then
                '** 予約件数
                LabelReserveCount.Text = SReservCount & PF_EXECUTESCALAR("Select Count(*) From DRData", 1, False) & "件"
                Call PF_SETXMLSTRING(PD_SYSTEM_SETTING.sMdbName, PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "SetMdb", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Else
                PD_SYSTEM_SETTING.sMdbName = ""
            End If

        End If

        FMMain.Text = PD_MSGTITLE

        '** 枠をセット
        For Each TmpCtl As Control In FMMain.Controls
            If Not TypeOf TmpCtl Is Microsoft.VisualBasic.PowerPacks.ShapeContainer Then Continue For
            For Each TmpShpComp As Microsoft.VisualBasic.PowerPacks.Shape In CType(TmpCtl, Microsoft.VisualBasic.PowerPacks.ShapeContainer).Shapes
                If TypeOf TmpShpComp Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                    '** コンポーネント表示
                    TmpShpComp.Visible = True
                    Exit For
                End If
            Next
            '** 大枠図は一つしか描かれない為ループ終了
            Exit For
        Next
        Me.Cursor = Cursors.Default

        ' With sSyskbn 3 the search form opens at once, with MS0101 as both the run code and the
        ' previous code; a dropped file is not handled in this mode.
        If PD_SYSTEM_SETTING.sSyskbn = 3 Then
            PD_SYORI.sMenuRet = "MS0101"
            PD_SYORI.sPreviousMenu = "MS0101"
            Dim P_FRFind As New FRFind
            P_FRFind.Show()

        Else
            ' Continues the drop handling that Load began. Kind 1 opens the selection box as
            ' MS0401; kinds 2, 4 and 5 open it as MS0201. Kind 3 goes to the selection box, or to
            ' fSPset if the Complet message is answered with anything but No.
            If Nothing = CsDropFile Then Exit Sub
            Select Case SDropSyori
                Case 1
                    '** 既存プロジェクトオープン
                    PD_SYORI.sMenuRet = "MS0401"
                    SRetSelect()

                Case 2
                    PD_SYORI.sMenuRet = "MS0201"
                    SRetSelect()
                Case 3
                    If PD_SYSTEM_SETTING.sPsetNocheck Then
                        PD_SYORI.sPreviousMenu = "MS0201"
                        PD_SYORI.sMenuRet = "MS0201"
                        SRetSelect()
                    Else
                        '** はい　＝　個別設定、いいえ　＝　選択発行
                        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRDropFieldSet", "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                            PD_SYORI.sPreviousMenu = "MS0201"
                            PD_SYORI.sMenuRet = "MS0201"
                            SRetSelect()
                        Else
                            ' On this branch the main menu stays current, with MS8101 recorded as
                            ' the run code. The dropped file is not handed to fSPset here.
                            PD_SYORI.sPreviousMenu = "MS0201"
                            PD_SYORI.sDispMenu = "MM0101"
                            PD_SYORI.sMenuRet = "MS8101"
                            Dim FR As New fSPset
                            FR.Show()
                        End If
                    End If

                Case 4, 5
                    PD_SYORI.sPreviousMenu = "MS0201"
                    PD_SYORI.sMenuRet = "MS0201"
                    SRetSelect()

            End Select
        End If
    End Sub

    '*******************************************************************************
    '* プロシージャ名   : LabelData_MouseDoubleClick
    '* 機能             : LabelData_MouseDoubleClickイベント処理
    '* 返り値           :
    '* 備考             : なし
    '*******************************************************************************
    Private Sub LabelData_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LabelData.MouseDoubleClick
        Try
            Dim Str As String = "レディースクリニック"


            ' Shows the fixed text on one line and PF_YouonChange's result for it on the next. In
            ' the Catch, Err.Description gives the caught exception's message.
            MsgBox(Str & vbNewLine & PF_YouonChange(Str))
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

End Class
