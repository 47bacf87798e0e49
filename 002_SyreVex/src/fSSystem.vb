' Shows the application's system settings in a dialog and saves them. On load, every control is
' filled from the shared PD_SYSTEM_SETTING record, the font globals and the settings XML. The
' folder, colour and image pickers edit only the controls. Validation handlers guard the backup
' count and data folder. On a confirmed OK, every value is written back to the settings XML first,
' and then to the in-memory record and fonts so the running program picks them up. Option Strict
' Off is relied on for the late-bound sender.name dispatch and for implicit string-to-number
' conversions such as Color.FromArgb on an XML string.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Drawing.Text

''' <summary>
''' Modal settings form; it reads and writes the global settings record PD_SYSTEM_SETTING and the
''' PD_FONT_* globals, and sets the main form's FncMenu font directly.
''' </summary>
Friend Class fSSystem
    Inherits System.Windows.Forms.Form
    '****************************************************************************************************
    'システム設定の表示　保存
    '****************************************************************************************************

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean

        ' Enter acts like Tab so the user can step through fields with the Return key; only the
        ' key code part is compared, so Shift+Enter also reaches this branch.
        If (keyData And Keys.KeyCode) = Keys.Return Then
            ' With Option Strict Off, the masked value converts to True when either modifier bit
            ' is set, so Ctrl+Enter or Alt+Enter keep their normal dialog meaning, such as the
            ' accept button.
            If keyData And (Keys.Control Or Keys.Alt) Then
                ' Modified Enter is passed to the base class unchanged.
                Return MyBase.ProcessDialogKey(keyData)
            Else
                'Tabキーの機能を実行する
                ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
                'Enterキーが押されたことを知らせる
                Return True
            End If
        Else
            ' Every key other than Enter gets the default dialog handling.
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    ''' <summary>
    ''' Releases the shared print image when the settings form closes; On Error Resume Next keeps a
    ''' failure here from interrupting the close.
    ''' </summary>
    Private Sub fSSystem_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '印刷イメージをメモリから消去
        On Error Resume Next
        PD_PRINTIMAGE_COPY = Nothing
    End Sub
    ''' <summary>
    ''' Hidden shortcuts: Ctrl+D opens the dSDeliveryDate dialog and Ctrl+K toggles the defaults
    ''' button. Modifiers must equal Keys.Control exactly, so Ctrl+Shift+K does not match.
    ''' </summary>
    Private Sub fSSystem_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        '初期値設定ボタンを表示します。”CTRL”+”K”
        Select Case e.KeyCode
            Case Keys.D
                If e.Modifiers = Keys.Control Then
                    e.Handled = True
                    ' The dialog is created, shown modally centred on this form, and disposed on
                    ' every call, so it keeps no state between openings.
                    Dim hol As New dSDeliveryDate
                    hol.StartPosition = FormStartPosition.CenterParent
                    hol.ShowDialog()
                    hol.Dispose()
                End If
            Case Keys.K
                If e.Modifiers = Keys.Control Then
                    e.Handled = True
                    ' The defaults button starts hidden in Load, so this toggle is the only way it
                    ' becomes usable.
                    Me.buttonDefault.Visible = Not Me.buttonDefault.Visible
                End If
        End Select

    End Sub
  
    ''' <summary>
    ''' Builds the form in a fixed order: first the size, title and control captions from the
    ''' message XML, then the font lists, then the current values, then the shared handlers, and
    ''' last the final size. The font combos must be filled before their Text is set so the current
    ''' name matches an item.
    ''' </summary>
    Private Sub fSSystem_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim fc As InstalledFontCollection
        Dim fam() As FontFamily
        Dim l As Integer


        '大きさ
        Me.Size = New System.Drawing.Size(864, 456)
        'タイトル
        Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText
        'メニューフォント
        Me.Font = PD_FONT_POPUP
        'コントロールを設定する
        Call PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1)
        'インストールされているフォントの列挙　取得
        fc = New InstalledFontCollection
        ' The installed font families are listed once and the same names go into all six font-name
        ' combo boxes.
        fam = fc.Families
        'フォントを一覧に表示
        For l = 0 To fam.Length - 1
            comboMenuFontName.Items.Add(fam(l).Name)
            comboCardFontName.Items.Add(fam(l).Name)
            comboListFontName.Items.Add(fam(l).Name)
            comboFunctionFontName.Items.Add(fam(l).Name)
            comboPMenuFontName.Items.Add(fam(l).Name)
            comboReferenceFontName.Items.Add(fam(l).Name)

        Next


        ' Folder and backup values come from the in-memory record, but the menu image path is read
        ' straight from the settings XML.
        textDataFolder.Text = PD_SYSTEM_SETTING.sDataFolder
        textBackupFolder.Text = PD_SYSTEM_SETTING.sBackDir
        textBackupCount.Text = PD_SYSTEM_SETTING.sBackupCount
        textBackImage.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Menu画像")
        'メニューフオント
        comboMenuFontName.Text = PD_FONT_MENU.Name
        ' The Single font size is converted implicitly to the combo text, for example 9.75 becomes
        ' "9.75".
        comboMenuFontSize.Text = PD_FONT_MENU.Size
        comboFunctionFontName.Text = FMMain.FncMenu.Font.Name
        comboFunctionFontSize.Text = FMMain.FncMenu.Font.Size
        'カードフオント
        comboCardFontName.Text = PD_FONT_CARD.Name
        comboCardFontSize.Text = PD_FONT_CARD.Size
        '一覧表示フオント
        comboListFontName.Text = PD_FONT_LIST.Name
        comboListFontSize.Text = PD_FONT_LIST.Size
        '印刷一覧表示フオント
        comboPMenuFontName.Text = PD_FONT_PMENU.Name
        comboPMenuFontSize.Text = PD_FONT_PMENU.Size
        '住所選択ダイアログフオント
        comboReferenceFontName.Text = PD_FONT_REFERENCE.Name
        comboReferenceFontSize.Text = PD_FONT_REFERENCE.Size

        ' Each menu colour is stored in the XML as the decimal string of a signed ARGB integer,
        ' which buttonOK_Click writes with ToArgb; text that is not a number makes this conversion
        ' throw during Load.
        textColorMain.BackColor = System.Drawing.Color.FromArgb(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "Main"))
        textColorSupport.BackColor = System.Drawing.Color.FromArgb(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "Support"))
        textColorSetting.BackColor = System.Drawing.Color.FromArgb(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "Setting"))
        textColorNewData.BackColor = System.Drawing.Color.FromArgb(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "NewData"))
        ' Only a True value checks the box; otherwise it keeps its designer state.
        If PD_SYSTEM_SETTING.sPrnJob = True Then checkPrintStop.Checked = True
        ' SelectedIndex must be -1 or a valid item index; the stored value is expected in 0 to 4,
        ' matching the mapping in buttonOK_Click.
        comboCloseBackup.SelectedIndex = PD_SYSTEM_SETTING.sBackup

        ' The stored flag is inverted: 1 means the preview menu is off, and any other value means
        ' on. buttonOK_Click writes 0 for checked and 1 for unchecked to keep this pairing.
        If PD_SYSTEM_SETTING.sPreviewMenu = 1 Then
            checkPreviewMenu.Checked = False
        Else
            checkPreviewMenu.Checked = True
        End If
        checkBlankLine.Checked = PD_SYSTEM_SETTING.sBlankLine
        checkUpdate.Checked = PD_SYSTEM_SETTING.sUpdateCheck
        checkYbcode.Checked = PD_SYSTEM_SETTING.sYbcodeCheck
        checkSaveComplet.Checked = PD_SYSTEM_SETTING.sSaveComplet
        checkPsetNocheck.Checked = PD_SYSTEM_SETTING.sPsetNocheck
        checkPsetNoCopy.Checked = PD_SYSTEM_SETTING.sPsetNoCopy

        comboPreviewSize.SelectedIndex = PD_SYSTEM_SETTING.sPreviewSize
        comboPrintMenu.SelectedIndex = PD_SYSTEM_SETTING.sPrintMenuLocation
        checkAppEnd.Checked = PD_SYSTEM_SETTING.sAppEnd
        CheckWindowMax.Checked = PD_SYSTEM_SETTING.sWindowMax
        comboMainMenu.SelectedIndex = PD_SYSTEM_SETTING.sMainMenu
        checkTextBoxClick.Checked = PD_SYSTEM_SETTING.sTextBoxClick
        checkReferenceFind.Checked = PD_SYSTEM_SETTING.sReferenceFind
        checkCustomerBar.Checked = PD_SYSTEM_SETTING.sCustomerBar
        '=c.01.01================================================================
        ComboDMProcess.SelectedIndex = PD_SYSTEM_SETTING.sDMProcess
        '=4.01.00================================================================

        AddHandler Me.buttonDataFolder.Click, AddressOf Me.buttonFolder_Click
        ' Both folder buttons share one handler, which tells them apart by control name.
        AddHandler Me.buttonBackupFolder.Click, AddressOf Me.buttonFolder_Click

        ' The four colour boxes share one double-click handler, and each box's BackColor is the
        ' value that gets saved.
        AddHandler Me.textColorMain.DoubleClick, AddressOf Me.textColor_DoubleClick
        AddHandler Me.textColorSupport.DoubleClick, AddressOf Me.textColor_DoubleClick
        AddHandler Me.textColorSetting.DoubleClick, AddressOf Me.textColor_DoubleClick
        AddHandler Me.textColorNewData.DoubleClick, AddressOf Me.textColor_DoubleClick

        ' The defaults button is reset to hidden on each load; Ctrl+K reveals it.
        Me.buttonDefault.Visible = False
        ' Client size is fitted to the Cancel button with a 20-pixel margin, which replaces the
        ' fixed Size set at the top. For example, if Cancel's right edge is 820 and its bottom is
        ' 400, the client area becomes 840 by 420.
        Me.ClientSize = New System.Drawing.Size(Me.buttonCancel.Right + 20, Me.buttonCancel.Bottom + 20)

    End Sub

    '****************************************************************************************************
    'フォルダ選択
    '****************************************************************************************************
    Private Sub buttonFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Shared folder picker for the data and backup folders. The start path comes from the
        ' matching text box only if that folder exists, so a stale path never becomes the dialog's
        ' start point.
        Dim dlg As New FolderBrowserDialog()
        Dim dr As DialogResult

        dlg.RootFolder = Environment.SpecialFolder.Desktop

        ' sender is typed Object, so .name is resolved late at run time; a renamed button would
        ' silently match no Case.
        Select Case sender.name
            Case "buttonDataFolder"
                If textDataFolder.Text <> "" Then
                    'データフォルダの表示（存在チェックがOKなら）
                    If PF_FOLDEREXISTS(textDataFolder.Text) = True Then dlg.SelectedPath = textDataFolder.Text
                Else
                    ' An empty data folder box opens the dialog at a fixed default path.
                    dlg.SelectedPath = "C:\SytemexData\"
                End If
                ' The dialog caption is looked up per button in the message XML by control item
                ' and "Description".
                dlg.Description = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                                  "Control", "Item" & PF_XMLSTRING_INDEX("buttonDataFolder"), "Description")
            Case "buttonBackupFolder"
                If textBackupFolder.Text <> "" Then
                    If PF_FOLDEREXISTS(textBackupFolder.Text) = True Then dlg.SelectedPath = textBackupFolder.Text
                Else
                    dlg.SelectedPath = "c:\"
                End If
                dlg.Description = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                                  "Control", "Item" & PF_XMLSTRING_INDEX("buttonBackupFolder"), "Description")
        End Select
        ' The dialog is owned by this form, so it stays in front of it while open.
        dr = dlg.ShowDialog(Me)
        'フォルダは存在するか　それにより、フォルダ名・DBが存在するかで確認する
        If dr = System.Windows.Forms.DialogResult.OK Then
            Select Case sender.name
                ' A chosen data folder is accepted only if it exists and holds both _MaskList.Ap
                ' and _hojyo.mdb. The first failed check picks the message, and the text box is
                ' left unchanged in that case.
                Case "buttonDataFolder"
                    '==4.01.00==========================================================
                    Dim PD_XML_MSGBOX_TYPE As PD_XML_MSGBOX_TYPE
                    PD_XML_MSGBOX_TYPE = Nothing
                    'フォルダ名から"\"が抜けている場合は次の処理が動いてしまうので
                    'ここで対応
                    If dlg.SelectedPath.ToString = Nothing Then
                        PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                        "Control", "Item" & PF_XMLSTRING_INDEX("textDataFolder"), "MsgBox" & PF_XMLSTRING_INDEX("Blank"))
                    ElseIf PF_FOLDEREXISTS(dlg.SelectedPath.ToString & "\") = False Then
                        PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                        "Control", "Item" & PF_XMLSTRING_INDEX("textDataFolder"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"))
                    ElseIf PF_FILEEXISTS(dlg.SelectedPath.ToString & "\_MaskList.Ap") = False Then
                        PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                        "Control", "Item" & PF_XMLSTRING_INDEX("textDataFolder"), "MsgBox" & PF_XMLSTRING_INDEX("Mismatch"))
                    ElseIf PF_FILEEXISTS(dlg.SelectedPath.ToString & "\_hojyo.mdb") = False Then
                        PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                        "Control", "Item" & PF_XMLSTRING_INDEX("textDataFolder"), "MsgBox" & PF_XMLSTRING_INDEX("Mismatch"))
                    End If

                    ' A string compared with Nothing in VB tests for empty, so an empty message
                    ' text from the XML also counts as no error.
                    If PD_XML_MSGBOX_TYPE.sMSGTEXT <> Nothing Then
                        MsgBox(PD_XML_MSGBOX_TYPE.sMSGTEXT, PD_XML_MSGBOX_TYPE.sMSGSTYLE, PD_XML_MSGBOX_TYPE.sMSGTITLE)
                    Else
                        '=4.01.00================================================================
                        textDataFolder.Text = dlg.SelectedPath.ToString & "\"
                    End If
                Case "buttonBackupFolder"
                    ' The backup folder is accepted without checks, but still gets a trailing
                    ' separator so later code can append file names directly.
                    textBackupFolder.Text = dlg.SelectedPath.ToString & "\"
                Case "buttonWorkFolder"
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Closes the form only when the user answers Yes to the confirmation text looked up under the
    ''' buttonCancel item.
    ''' </summary>
    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                                  "Control", "Item" & PF_XMLSTRING_INDEX("buttonCancel"), "MsgBox") = MsgBoxResult.Yes Then Me.Close()
    End Sub
    ''' <summary>
    ''' sender must be a TextBox; the CType throws for any other control wired to this handler.
    ''' </summary>
    Private Sub textColor_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim cdlg As New ColorDialog
        Dim dr As DialogResult
        Dim ctl As TextBox
        ctl = CType(sender, TextBox)

        ' The colour dialog opens at the box's current colour. Cancel leaves it unchanged, so the
        ' saved ARGB value only changes on OK.
        cdlg.Color = ctl.BackColor
        dr = cdlg.ShowDialog(Me)

        If dr = System.Windows.Forms.DialogResult.OK Then
            ctl.BackColor = cdlg.Color
        End If

    End Sub

    '****************************************************************************************************
    '背景図　イメージファイル選択ボタン
    '****************************************************************************************************
    Private Sub buttonBackImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonBackImage.Click
        ' A pre-filled FileName makes the dialog open at the current image's folder and name; the
        ' filter limits the choice to bmp, jpg and png.
        Dim dlg As New OpenFileDialog()
        If textBackImage.Text <> "" Then
            dlg.FileName = textBackImage.Text
        End If
        dlg.Filter = "画像ファイル(*.bmp;*.jpg;*.png)|*.bmp;*.jpg;*.png"
        dlg.Title = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                                "Control", "Item" & PF_XMLSTRING_INDEX("buttonBackImage"), "Title")

        '[OK]ボタンがクリックされれば、選択されたファイル名を表示する
        If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' Only the path is stored; the image itself is not loaded or checked here.
            textBackImage.Text = dlg.FileName
        End If
    End Sub

    '****************************************************************************************************
    'OK保存ボタン　空の場合、設定位置に留まる
    '****************************************************************************************************
    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        ' An empty data folder blocks saving entirely; the message is shown and the form stays
        ' open with nothing written.
        If textDataFolder.Text = "" Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                                 "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("DataFolderNon"))

            Exit Sub
        End If

        Dim mb As MsgBoxResult

        ' Nothing is written unless the user answers Yes to the run confirmation.
        mb = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                                  "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))

        If mb = MsgBoxResult.Yes Then

            With PD_SYSTEM_SETTING
                '他の設定項目があればここに追加
                PF_SETXMLSTRING(textDataFolder.Text, .sSettingXML, "System_Setting", "Folder", "Data")
                PF_SETXMLSTRING(textBackupFolder.Text, .sSettingXML, "System_Setting", "Folder", "BackUp")
                PF_SETXMLSTRING(textBackImage.Text, .sSettingXML, "System_Setting", "Menu画像")

                PF_SETXMLSTRING(comboMenuFontName.Text, .sSettingXML, "System_Setting", "Font", "Menu", "Name")
                PF_SETXMLSTRING(comboMenuFontSize.Text, .sSettingXML, "System_Setting", "Font", "Menu", "Size")
                PF_SETXMLSTRING(comboFunctionFontName.Text, .sSettingXML, "System_Setting", "Font", "MenuStrip", "Name")
                PF_SETXMLSTRING(comboFunctionFontSize.Text, .sSettingXML, "System_Setting", "Font", "MenuStrip", "Size")
                PF_SETXMLSTRING(comboPMenuFontName.Text, .sSettingXML, "System_Setting", "Font", "PrintMenu", "Name")
                PF_SETXMLSTRING(comboPMenuFontSize.Text, .sSettingXML, "System_Setting", "Font", "PrintMenu", "Size")

                PF_SETXMLSTRING(comboCardFontName.Text, .sSettingXML, "System_Setting", "Font", "Card", "Name")
                PF_SETXMLSTRING(comboCardFontSize.Text, .sSettingXML, "System_Setting", "Font", "Card", "Size")
                PF_SETXMLSTRING(comboListFontName.Text, .sSettingXML, "System_Setting", "Font", "List", "Name")
                PF_SETXMLSTRING(comboListFontSize.Text, .sSettingXML, "System_Setting", "Font", "List", "Size")
                PF_SETXMLSTRING(comboReferenceFontName.Text, .sSettingXML, "System_Setting", "Font", "Popup", "Name")
                PF_SETXMLSTRING(comboReferenceFontSize.Text, .sSettingXML, "System_Setting", "Font", "Popup", "Size")

                ' Colours are stored as the decimal text of a signed ARGB integer; opaque colours
                ' come out negative because the alpha byte is 255. This is the format Load reads
                ' back.
                PF_SETXMLSTRING(CStr(textColorMain.BackColor.ToArgb), .sSettingXML, "System_Setting", "MenuColor", "Main")
                PF_SETXMLSTRING(CStr(textColorSupport.BackColor.ToArgb), .sSettingXML, "System_Setting", "MenuColor", "Support")
                PF_SETXMLSTRING(CStr(textColorSetting.BackColor.ToArgb), .sSettingXML, "System_Setting", "MenuColor", "Setting")
                PF_SETXMLSTRING(CStr(textColorNewData.BackColor.ToArgb), .sSettingXML, "System_Setting", "MenuColor", "NewData")

                Dim st As String = "OFF"
                ' Check boxes are saved as the strings "ON" or "OFF", while the in-memory record
                ' keeps Booleans.
                If checkPrintStop.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "印刷中止")
                '終了時バックアップの項目のプロンプト保存
                Select Case comboCloseBackup.SelectedIndex
                    Case 4 : st = "AutoM"
                    Case 3 : st = "AutoW"
                    Case 2 : st = "AutoD"
                    Case 1 : st = "ON"
                    Case Else : st = "OFF"
                End Select

                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "BackupSet")

                '終了時バックアップの項目の保存
                'COMBO,00-OFF 01-ON(毎回) 02-AutoD 03-AutoW 04-AutoM
                PF_SETXMLSTRING(textBackupCount.Text, .sSettingXML, "System_Setting", "BackupCount")

                st = "OFF"
                If checkPreviewMenu.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "PreviewMenu")
                st = "OFF"
                If checkBlankLine.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "BlankLine")
                st = "OFF"
                If checkUpdate.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "UpdateCheck")
                st = "OFF"
                If checkYbcode.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "YbcodeCheck")
                st = "OFF"
                If checkSaveComplet.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "SaveComplet")
                st = "OFF"
                If checkPsetNocheck.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "PsetNocheck")
                st = "OFF"
                If checkPsetNoCopy.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "PsetNoCopy")

                ' These three combos are saved as their numeric index text, so their item order
                ' must not change without updating the stored values.
                PF_SETXMLSTRING(CStr(comboPreviewSize.SelectedIndex), .sSettingXML, "System_Setting", "PreviewSize")
                PF_SETXMLSTRING(CStr(comboPrintMenu.SelectedIndex), .sSettingXML, "System_Setting", "PrintMenu")
                PF_SETXMLSTRING(CStr(comboMainMenu.SelectedIndex), .sSettingXML, "System_Setting", "MainMenu")
                st = "OFF"
                If checkAppEnd.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "AppEnd")
                st = "OFF"
                If CheckWindowMax.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "WindowMax")
                st = "OFF"
                If checkTextBoxClick.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "TextBoxClick")
                st = "OFF"
                If checkReferenceFind.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "ReferenceFind")
                st = "OFF"
                If checkCustomerBar.Checked = True Then st = "ON"
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "CustomerBar")
                st = "OFF"
                ' The DM process choice is saved as its index text, so -1 is written when nothing
                ' is selected.
                st = ComboDMProcess.SelectedIndex.ToString
                PF_SETXMLSTRING(st, .sSettingXML, "System_Setting", "DMProcess")
            End With

            'データフォルダとダウンロードフォルダが異なっていたら　マスタカード作成・参照をミニリセットする
            Try
                With PD_SYSTEM_SETTING
                    ' Only a changed data folder triggers the reload. PF_SETTING_GET runs before
                    ' the new folder is assigned, and if PF_SETMDBCHANGE then reports False, the
                    ' current database name is cleared.
                    If .sDataFolder <> textDataFolder.Text Then
                        Call PF_SETTING_GET()
                        .sDataFolder = textDataFolder.Text
                        If PF_SETMDBCHANGE(.sMdbName) = False Then
                            .sMdbName = Nothing
                        End If
                    End If
                    .sBackDir = textBackupFolder.Text
                    ' CInt throws on non-numeric text. The Catch shows the message and leaves the
                    ' form open, but the XML has already been saved.
                    .sBackupCount = CInt(textBackupCount.Text)
                    'メニューフォント
                    PD_FONT_MENU = New Font(comboMenuFontName.Text, CSng(comboMenuFontSize.Text))
                    PD_FONT_MENUSTRIP = New Font(comboFunctionFontName.Text, CSng(comboFunctionFontSize.Text))
                    ' The main form's function menu is updated immediately, so the change shows
                    ' without a restart.
                    FMMain.FncMenu.Font = PD_FONT_MENUSTRIP

                    'カードフォント
                    PD_FONT_CARD = New Font(comboCardFontName.Text, CSng(comboCardFontSize.Text))
                    '一覧表示フオント
                    PD_FONT_LIST = New Font(comboListFontName.Text, CSng(comboListFontSize.Text))
                    '印刷一覧表示フオント
                    PD_FONT_PMENU = New Font(comboPMenuFontName.Text, CSng(comboPMenuFontSize.Text))
                    '住所選択ダイアログフオント
                    PD_FONT_REFERENCE = New Font(comboReferenceFontName.Text, CSng(comboReferenceFontSize.Text))

                    .sPrnJob = checkPrintStop.Checked
                    .sBackup = comboCloseBackup.SelectedIndex
                    ' Checked is stored as 0 and unchecked as 1, matching the inverted read in
                    ' Load.
                    If checkPreviewMenu.Checked = True Then
                        .sPreviewMenu = 0
                    Else
                        .sPreviewMenu = 1
                    End If
                    .sBlankLine = (checkBlankLine.Checked)
                    .sUpdateCheck = (checkUpdate.Checked)
                    .sYbcodeCheck = (checkYbcode.Checked)
                    .sSaveComplet = (checkSaveComplet.Checked)
                    .sPreviewSize = comboPreviewSize.SelectedIndex
                    .sPrintMenuLocation = comboPrintMenu.SelectedIndex
                    .sAppEnd = checkAppEnd.Checked
                    .sWindowMax = CheckWindowMax.Checked
                    .sMainMenu = comboMainMenu.SelectedIndex
                    .sPsetNocheck = checkPsetNocheck.Checked
                    .sPsetNoCopy = checkPsetNoCopy.Checked
                    .sTextBoxClick = checkTextBoxClick.Checked
                    .sReferenceFind = checkReferenceFind.Checked
                    .sCustomerBar = checkCustomerBar.Checked
                    '=c.01.01================================================================
                    .sDMProcess = ComboDMProcess.SelectedIndex
                    '=4.01.00================================================================
                End With


            Catch ex As Exception
                ' Any failure while applying the settings in memory keeps the form open and shows
                ' the exception text under the form's title.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End Try

            ' The dialog closes after a confirmed save unless the block above raised.
            Me.Close()

        End If

    End Sub
    '****************************************************************************************************
    'キャンセルボタン
    '****************************************************************************************************
    Private Sub buttonCancel_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' Closes without saving; Dispose releases the form at once so nothing from this session is
        ' reused.
        Me.Close()
        Me.Dispose()
    End Sub

    '****************************************************************************************************
    'バックアップ数　コントロールイベント
    '****************************************************************************************************
    Private Sub textBackupCount_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles textBackupCount.KeyPress
        ' Setting Handled to True swallows the typed character, so only keys that PF_KEYPRESS
        ' allows reach the box.
        e.Handled = PF_KEYPRESS(DefKeypress.ToNumberCorrection, e.KeyChar) '0:半角数字、小数点、日付、年月月のみ　　3-半角数字+backspace、小数点不可(年月)　　4-数字項目　backspace有　小数点可(年入力/月入力)　　6-処理数　1-10   2-数字項目のみ
    End Sub
    ''' <summary>
    ''' Empty text, or a value outside 0 to 10 inclusive, cancels validation and keeps focus in the
    ''' box. An empty string equals Nothing in VB, so the first test covers a cleared box. Text
    ''' that is not a number is treated as out of range.
    ''' </summary>
    Private Sub textBackupCount_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles textBackupCount.Validating
        Dim work As PD_XML_MSGBOX_TYPE

        ' The same out-of-range message serves both the blank case and the bad-number case.
        work = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                               "Control", "Item" & PF_XMLSTRING_INDEX("textBackupCount"), "MsgBox" & PF_XMLSTRING_INDEX("OutOfRange"))
        If Nothing = textBackupCount.Text Then
            MsgBox(work.sMSGTEXT, work.sMSGSTYLE, work.sMSGTITLE)
            e.Cancel = True
        Else
            Dim cnt As Integer
            Try
                ' CInt rounds text with a fraction to the nearest even integer at .5, so "10.4"
                ' becomes 10 and passes, while "10.6" becomes 11 and fails.
                cnt = CInt(textBackupCount.Text)
            Catch ex As Exception
                cnt = -1
            End Try
            If cnt >= 0 AndAlso cnt <= 10 Then
                'True値としてLAST保存
            Else
                MsgBox(work.sMSGTEXT, work.sMSGSTYLE, work.sMSGTITLE)
                e.Cancel = True
            End If
        End If

    End Sub

    '****************************************************************************************************
    'データフォルダチェックイベント
    '****************************************************************************************************
    Private Sub textDataFolder_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles textDataFolder.Validating
        ' Checks a hand-typed data folder the same way the folder dialog does, but joins file
        ' names without adding a separator. "D:\Data\" becomes "D:\Data\_MaskList.Ap", so the
        ' check only works for text that ends in a backslash.
        Dim PD_XML_MSGBOX_TYPE As PD_XML_MSGBOX_TYPE
        PD_XML_MSGBOX_TYPE = Nothing

        If Nothing = textDataFolder.Text Then
            PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                            "Control", "Item" & PF_XMLSTRING_INDEX("textDataFolder"), "MsgBox" & PF_XMLSTRING_INDEX("Blank"))
        ElseIf PF_FOLDEREXISTS(textDataFolder.Text) = False Then
            PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                            "Control", "Item" & PF_XMLSTRING_INDEX("textDataFolder"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"))

        ElseIf PF_FILEEXISTS(textDataFolder.Text & "_MaskList.Ap") = False Then

            PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                            "Control", "Item" & PF_XMLSTRING_INDEX("textDataFolder"), "MsgBox" & PF_XMLSTRING_INDEX("Mismatch"))
        ElseIf PF_FILEEXISTS(textDataFolder.Text & "_hojyo.mdb") = False Then

            PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                            "Control", "Item" & PF_XMLSTRING_INDEX("textDataFolder"), "MsgBox" & PF_XMLSTRING_INDEX("Mismatch"))
        End If

        ' A failed check shows the message and undoes the last edit in the box; e.Cancel is not
        ' set, so focus is still free to leave.
        If PD_XML_MSGBOX_TYPE.sMSGTEXT <> Nothing Then
            MsgBox(PD_XML_MSGBOX_TYPE.sMSGTEXT, PD_XML_MSGBOX_TYPE.sMSGSTYLE, PD_XML_MSGBOX_TYPE.sMSGTITLE)
            textDataFolder.Undo()
        End If
    End Sub

    ''' <summary>
    ''' Fills some of the controls with defaults read from the Form/Default section of the message
    ''' XML. The print-menu and address-reference fonts, the backup folder and count, and the
    ''' remaining check boxes are not touched. Nothing is saved until OK is pressed.
    ''' </summary>
    Private Sub buttonDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDefault.Click
        'デフォルト値に設定
        'SystemSettingがFixになってから手動記入、管理プログラム｜Common｜システム設定-OkStop31-42<Default>の描き直しがVerUpでパラメータを追加するときは必要
        '日付　表記不可　Common指定
        '作業場所　表示不可　Common指定
        'Menu画像
        textBackImage.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "Menu画像")
        'Font(title)
        'カード画面
        comboCardFontName.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", _
                                                "Font", "Card", "Name")
        ' Font sizes come back as text and are placed in the combo unchanged; they are converted
        ' only when OK builds the Font objects.
        comboCardFontSize.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", _
                                                "Font", "Card", "Size")
        '一覧表示
        comboListFontName.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", _
                                                "Font", "List", "Name")
        comboListFontSize.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", _
                                                "Font", "List", "Size")
        'ファンクション
        comboFunctionFontName.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", _
                                                "Font", "MenuStrip", "Name")
        comboFunctionFontSize.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", _
                                                "Font", "MenuStrip", "Size")
        'メニュー
        comboMenuFontName.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", _
                                                "Font", "Menu", "Name")
        comboMenuFontSize.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", _
                                                "Font", "Menu", "Size")
        'MenuColor
        '基本
        textColorMain.BackColor = System.Drawing.Color.FromArgb(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "MenuColor", "Main"))
        '補助
        textColorSupport.BackColor = System.Drawing.Color.FromArgb(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "MenuColor", "Support"))
        '設定
        textColorSetting.BackColor = System.Drawing.Color.FromArgb(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "MenuColor", "Setting"))
        '新規
        textColorNewData.BackColor = System.Drawing.Color.FromArgb(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "MenuColor", "NewData"))
        '印刷プレビュー表示
        If PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "PreviewMenu") = "ON" Then
            ' Only the exact string "ON" checks the box; any other value, including a missing
            ' entry, unchecks it.
            checkPreviewMenu.Checked = True
        Else
            checkPreviewMenu.Checked = False
        End If
        '終了時バックアップ
        Select Case PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "BackupSet")
            ' Inverse of the mapping in buttonOK_Click: "AutoM" gives index 4, down to "ON" giving
            ' 1, and any other text gives 0.
            Case "AutoM"
                comboCloseBackup.SelectedIndex = 4
            Case "AutoW"
                comboCloseBackup.SelectedIndex = 3
            Case "AutoD"
                comboCloseBackup.SelectedIndex = 2
            Case "ON"
                comboCloseBackup.SelectedIndex = 1
            Case Else
                comboCloseBackup.SelectedIndex = 0
        End Select
        '01アップデート確認
        If PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "Update") = "ON" Then
            ' Default keys here are "Update" and "Ybcode", which are separate from the
            ' "UpdateCheck" and "YbcodeCheck" keys written to the settings XML on save.
            checkUpdate.Checked = True
        Else
            checkUpdate.Checked = False
        End If
        '02郵便辞書確認
        If PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "Ybcode") = "ON" Then
            checkYbcode.Checked = True
        Else
            checkYbcode.Checked = False
        End If
        '01マスタ保存完了メッセージ
        If PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "SaveComplet") = "ON" Then
            checkSaveComplet.Checked = True
        Else
            checkSaveComplet.Checked = False
        End If
        'DMProcess
        ComboDMProcess.SelectedIndex = CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Default", "DMProcess"))
    End Sub
End Class
