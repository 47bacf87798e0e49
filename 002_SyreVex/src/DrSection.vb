' Drives one mail-sorting job over the DWData work table. The user picks an address-number field,
' a sorting scheme, the digit groups and an output order, then starts the run, which a dRProgres
' dialog carries out. Afterwards the form offers lists, tallies, price checks and numbering
' through further dialogs. PD_DATATABLE_SECTIONSET, a one-row table, remembers the last run's
' settings: when it exists, Load restores and locks the inputs, otherwise Load reads defaults from
' the work-folder XML file. The text of buttonSectionRun serves as the mode flag, so the same
' click either cancels the existing run or starts a new one. S_KUWAKE carries the scheme code
' between the handlers.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Public Class DrSection
    ''' <summary>
    ''' Must be set before the form loads: Load and RET_SECTIONRUN cast this form's "dgvSelect"
    ''' control to CS_DATAGRIDVIEW to find result columns and to rebind the grid, so a Nothing owner
    ''' makes Load throw.
    ''' </summary>
    Public Property CsOwnerForm As Form = Nothing
    ''' <summary>
    ''' Appended verbatim after "Order By" when the cancel path reloads DWData; when it is Nothing,
    ''' the rows come back ordered by D_No.
    ''' </summary>
    Public Property CsOrderby As String = Nothing
    Dim SMsg As PD_XML_MSGBOX_TYPE = Nothing    'XMLメッセージ用
    ''' <summary>
    ''' Set to True only after a run leaves a KuwakeNo column in the owner's grid.
    ''' </summary>
    Dim S_RET As Boolean = False
    ''' <summary>
    ''' Scheme code. 0 means post, 1 means the Yamato radio, 2 the radioMailZipSiwake radio, and 4
    ''' the radiokubango radio. 3 is set when post is checked together with the radioKeso order, or
    ''' when a restored class is the one that maps to 3. RET_SECTIONRUN, RET_DEFALTE and the
    ''' check2/check3 handlers branch on it, so any new scheme needs a code in each of them.
    ''' </summary>
    Dim S_KUWAKE As Byte
    ''' <summary>
    ''' 「ENTER」キー動作スイッチ
    ''' </summary>
    <UIPermission(SecurityAction.Demand, Window:=UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' A focused button keeps the normal dialog-key behaviour, so Enter still clicks it. Every
        ' other control treats a plain Enter as Tab.
        If (TypeOf Me.ActiveControl Is Button) = True Then
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf (keyData And Keys.KeyCode) = Keys.Return AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
            ' The argument is True for forward, so Enter moves to the next control and Shift+Enter
            ' to the previous one. Ctrl+Enter and Alt+Enter are excluded above and fall through to
            ' the base class.
            ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    ''' <summary>
    ''' Writes the unity count back into row 0 so that the next opening of the form shows the last
    ''' value typed. It only does so when a previous run has created the settings table, which
    ''' always has exactly one row.
    ''' </summary>
    Private Sub DrSection_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not PD_DATATABLE_SECTIONSET Is Nothing Then
            PD_DATATABLE_SECTIONSET.Rows(0)("SectionUnity") = textNumberOfUnity.Text
        End If
    End Sub

    Private Sub DrSection_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim S_NUM As Integer = 0
        Dim intIndex As Integer = 0
        Dim sType As String = ""
        Dim sSiwake As String = ""
        Dim sOrderby As String = ""
        Dim S_MOVE As String = ""
        Dim S_POS As String = ""
        Me.Font = PD_FONT_POPUP
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")
        fncMenu.Font = PD_FONT_POPUP
        PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1)
        ' Mono draws no text on a button too low for its line of text, as this one (23 px, its Japanese text 17) was:
        ' it takes the height of its text, as the dialog's other buttons size themselves to theirs.
        buttonNumberSet.AutoSize = True : buttonNumberSet.Height = buttonNumberSet.PreferredSize.Height
        ' Choice list for the address-number field: SMMask fields of the shown type whose length
        ' is between 8 and 20, ordered by F_No.
        PD_SQLWORK = "SELECT F_No,F_Name FROM SMMask Where F_Type='文字列' And F_Leng Between 8 and 20 ORDER BY F_NO"
        Dim adapter As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim dataSource As New DataSet
        adapter.Fill(dataSource, "SMMask")
        Dim intZipPkt As Integer = 0
        ' The count guards the second query. When no field's setting starts with the shown prefix,
        ' intZipPkt stays 0, which matches no F_No, and the combo is left without a preselected
        ' field.
        PD_SQLWORK = "Select Count(F_No) As 件数 From SMMask Where F_Setting Like '郵便番号%'"
        If 0 < CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0)) Then
            PD_SQLWORK = "Select F_No From SMMask Where F_Setting Like '郵便番号%'"
            intZipPkt = PF_EXECUTESCALAR(PD_SQLWORK, 0)
        End If
        ' SelectedValue is an F_No number. RET_SECTIONRUN turns it into a column name such as
        ' "F007".
        With comboMailNo
            .DataSource = dataSource.Tables("SMMask")
            .DisplayMember = "F_Name"                   ' コンボボックスの表示値
            .ValueMember = "F_No"                       ' SelectedValueの値
            .SelectedValue = intZipPkt
        End With
        dataSource.Dispose()
        ' Fallback values. A restored run or the saved XML settings overwrite them further down.
        textNumOfKuwake.Text = "10"
        textNumberOfUnity.Text = "200"
        radioSingle.Checked = True
        radioMailPost.Checked = True
        radioSection.Checked = True
        Dim tableExists As Boolean = False
        ' Without the YBKubango table on the post connection, that scheme cannot run, so its radio
        ' is disabled after a message.
        tableExists = PF_TABLEEXISTS("YBKubango", 3, PDCONNECTION_POST)
        If tableExists = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("radiokubango"), "MsgBox" & PF_XMLSTRING_INDEX("TableNot"))
            radiokubango.Enabled = False
        End If
        Dim S_KUWAKE_ENABLE As Boolean = False
        Dim S_BUTTON_ENABLE As Boolean = False
        ' The output buttons only make sense once a run has added KuwakeNo to the owner's grid.
        ' The loop looks for that column by name.
        With CType(CsOwnerForm.Controls("dgvSelect"), CS_DATAGRIDVIEW)
            For intCount As Integer = 0 To .ColumnCount - 1
                If "KuwakeNo" = .Columns(intCount).Name Then
                    S_KUWAKE_ENABLE = True
                End If
            Next
        End With
        buttonSectionList.Enabled = S_KUWAKE_ENABLE
        buttonSectionTally.Enabled = S_KUWAKE_ENABLE
        labelNumberOfUnity.Enabled = S_KUWAKE_ENABLE
        textNumberOfUnity.Enabled = S_KUWAKE_ENABLE
        groupWarifu.Enabled = S_KUWAKE_ENABLE
        checkBarCode.Enabled = S_KUWAKE_ENABLE
        checkXXDsp.Enabled = S_KUWAKE_ENABLE
        checkDatePrint.Enabled = S_KUWAKE_ENABLE
        checkFileName.Enabled = S_KUWAKE_ENABLE
        labelDiscount.Enabled = S_KUWAKE_ENABLE
        ' Both combos get an index before restoring, so a missing saved value still leaves a valid
        ' selection.
        comboDiscount.SelectedIndex = 0
        comboDiscount.Enabled = S_KUWAKE_ENABLE
        ComboKugiriPos.SelectedIndex = 0

        '依頼データの読込み
        If Not PD_DATATABLE_SECTIONSET Is Nothing Then
            ' A previous run exists: the controls take its stored settings, and the inputs are
            ' then locked until the user cancels.
            With PD_DATATABLE_SECTIONSET
                '配置をセット
                If .Columns.Contains("SectionItem") = True Then
                    ' SectionItem holds "F" plus three digits, so Substring(1) gives back the
                    ' F_No. For example, "F012" selects the combo entry whose value is 12. An
                    ' empty value keeps the default field.
                    If Not PD_DATATABLE_SECTIONSET.Rows(0)("SectionItem").ToString = "" Then
                        comboMailNo.SelectedValue = CInt(PD_DATATABLE_SECTIONSET.Rows(0)("SectionItem").ToString.Substring(1))
                    End If
                End If
                ' Maps the stored class text back to S_KUWAKE and the scheme radios, mirroring the
                ' texts RET_SECTIONRUN writes. Setting the radios also fires
                ' RadioMail_CheckedChanged. Text that matches no case leaves S_KUWAKE and the
                ' radios as they were.
                If .Columns.Contains("SectionClass") = True Then
                    sType = PD_DATATABLE_SECTIONSET.Rows(0)("SectionClass").ToString
                    Select Case sType
                        Case "郵便"
                            S_KUWAKE = 0
                            radioMailPost.Checked = True
                            radioMailYamato.Checked = False
                            radioMailZipSiwake.Checked = False
                            radiokubango.Checked = False
                            groupNumber.Enabled = True
                        Case "ヤマト"
                            S_KUWAKE = 1
                            radioMailPost.Checked = False
                            radioMailYamato.Checked = True
                            radioMailZipSiwake.Checked = False
                            radiokubango.Checked = False
                            groupNumber.Enabled = False
                        Case "継走局"
                            S_KUWAKE = 0
                            radioMailPost.Checked = False
                            radioMailYamato.Checked = False
                            radioMailZipSiwake.Checked = False
                            radiokubango.Checked = False
                            groupNumber.Enabled = False
                        Case "ゆうパケット"
                            S_KUWAKE = 2
                            radioMailPost.Checked = False
                            radioMailYamato.Checked = False
                            radioMailZipSiwake.Checked = True
                            radiokubango.Checked = False
                            groupNumber.Enabled = False
                        Case "区番号"
                            S_KUWAKE = 3
                            radioMailPost.Checked = False
                            radioMailYamato.Checked = False
                            radioMailZipSiwake.Checked = False
                            radiokubango.Checked = True
                            groupNumber.Enabled = False
                    End Select

                End If
                ' The numbering button is offered only for codes 1 and 2.
                If S_KUWAKE = 1 OrElse S_KUWAKE = 2 Then
                    S_BUTTON_ENABLE = True
                End If
                labelNumberSet.Enabled = S_BUTTON_ENABLE
                buttonNumberSet.Enabled = S_BUTTON_ENABLE
                '区分種類のセット
                If .Columns.Contains("SectionRule") = True Then
                    ' SectionRule holds the rule name built by RET_SECTIONRUN, and each digit it
                    ' contains ticks that box. For example, "Mail532" ticks 5, 3 and 2,
                    ' "MailYamato3" ticks only 3, and "MailZipSiwake" contains no digit and ticks
                    ' none.
                    sSiwake = PD_DATATABLE_SECTIONSET.Rows(0)("SectionRule").ToString
                    If sSiwake.Contains("7") Then
                        check7.Checked = True
                    Else
                        check7.Checked = False
                    End If
                    If sSiwake.Contains("5") Then
                        check5.Checked = True
                    Else
                        check5.Checked = False
                    End If
                    If sSiwake.Contains("3") Then
                        check3.Checked = True
                    Else
                        check3.Checked = False
                    End If
                    If sSiwake.Contains("2") Then
                        check2.Checked = True
                    Else
                        check2.Checked = False
                    End If
                    If sSiwake.Contains("1") Then
                        check1.Checked = True
                    Else
                        check1.Checked = False
                    End If
                    ' "YBKubango" contains no digit, so the three boxes for that scheme are set
                    ' explicitly.
                    If "YBKubango" = sSiwake Then
                        check2.Checked = True
                        check3.Checked = True
                        check5.Checked = True
                    End If
                End If
                '出力順序セット
                If .Columns.Contains("SectionOrder") = True Then
                    ' SectionOrder holds the Name of the order radio that was checked. Any other
                    ' text, including an empty one, falls to radioLevel.
                    sOrderby = .Rows(0)("SectionOrder").ToString
                    Select Case sOrderby
                        Case "radioPages"
                            radioPages.Checked = True
                            radioSection.Checked = False
                            radioLevel.Checked = False
                            radioKeso.Checked = False
                        Case "radioSection"
                            radioPages.Checked = False
                            radioSection.Checked = True
                            radioLevel.Checked = False
                            radioKeso.Checked = False
                        Case "radioKeso"
                            radioPages.Checked = False
                            radioSection.Checked = False
                            radioLevel.Checked = False
                            radioKeso.Checked = True
                        Case Else
                            radioPages.Checked = False
                            radioSection.Checked = False
                            radioLevel.Checked = True
                            radioKeso.Checked = False
                    End Select
                End If
                If .Columns.Contains("SectionNumOfKuwake") = True Then
                    textNumOfKuwake.Text = .Rows(0)("SectionNumOfKuwake").ToString
                End If
                If .Columns.Contains("SectionUnity") = True Then
                    textNumberOfUnity.Text = .Rows(0)("SectionUnity").ToString
                End If
                If .Columns.Contains("SectionMove") = True Then
                    checkMove.Checked = .Rows(0)("SectionMove")
                End If
                If .Columns.Contains("DocBarCode") = True Then
                    checkBarCode.Checked = .Rows(0)("DocBarCode")
                End If
                If .Columns.Contains("DocXXDsp") = True Then
                    checkXXDsp.Checked = .Rows(0)("DocXXDsp")
                End If
                If .Columns.Contains("DocDiscount") = True Then
                    comboDiscount.SelectedIndex = .Rows(0)("DocDiscount")
                End If

                If .Columns.Contains("SectionKugiriMoji") = True Then
                    TextKugiriMoji.Text = .Rows(0)("SectionKugiriMoji").ToString
                End If
                If .Columns.Contains("SectionKugiriPos") = True Then
                    ' The stored value is turned into text and then converted implicitly to the
                    ' Integer index.
                    ComboKugiriPos.SelectedIndex = .Rows(0)("SectionKugiriPos").ToString
                End If
            End With

            ' Showing the Cancel text is what puts the form into cancel mode: RET_SECTIONRUN
            ' compares the button text against this same XML string to decide which branch to
            ' take.
            buttonSectionRun.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "Text" & PF_XMLSTRING_INDEX("Cancel"))
            comboMailNo.Enabled = False
            groupSection.Enabled = False
            groupOrderby.Enabled = False
            groupNumber.Enabled = False
            checkMove.Enabled = False
            buttonRule.Enabled = False
            textNumOfKuwake.Enabled = False
            TextKugiriMoji.Enabled = False
            ComboKugiriPos.Enabled = False
        Else
            ' No previous run: defaults come from the XML settings file when it exists, and
            ' otherwise the control values above stay. RET_DEFALTE writes the same codes read
            ' here.
            If PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder & "_設定_区分作業.xml") = True Then
                ' PrintOrder codes: 1 section, 2 pages, 3 level, anything else keso. XMLGET adds a
                ' missing element with a default value before returning it.
                sOrderby = XMLGET("PrintOrder")
                Select Case sOrderby
                    Case "1"
                        radioSection.Checked = True
                    Case "2"
                        radioPages.Checked = True
                    Case "3"
                        radioLevel.Checked = True
                    Case Else
                        radioKeso.Checked = True
                End Select
                ' Type codes: 2 Yamato, 4 radioMailZipSiwake, 5 radiokubango, anything else post.
                ' Checking a radio runs RadioMail_CheckedChanged, which sets S_KUWAKE.
                sType = XMLGET("Type")
                Select Case sType
                    Case "2"
                        radioMailYamato.Checked = True
                    Case "4"
                        radioMailZipSiwake.Checked = True
                    Case "5"
                        radiokubango.Checked = True
                    Case Else
                        radioMailPost.Checked = True
                End Select
                S_MOVE = XMLGET("Move")
                If S_MOVE = "1" Then
                    checkMove.Checked = True
                Else
                    checkMove.Checked = False
                End If
                ' Digit is a string of group digits such as "532". Each digit found ticks its box,
                ' the same way as the SectionRule parsing above.
                sSiwake = XMLGET("Digit")
                If sSiwake.Contains("7") Then
                    check7.Checked = True
                Else
                    check7.Checked = False
                End If
                If sSiwake.Contains("5") Then
                    check5.Checked = True
                Else
                    check5.Checked = False
                End If
                If sSiwake.Contains("3") Then
                    check3.Checked = True
                Else
                    check3.Checked = False
                End If
                If sSiwake.Contains("2") Then
                    check2.Checked = True
                Else
                    check2.Checked = False
                End If
                If sSiwake.Contains("1") Then
                    check1.Checked = True
                Else
                    check1.Checked = False
                End If
                If "YBKubango" = sSiwake Then
                    check5.Checked = True
                    check3.Checked = True
                    check2.Checked = True
                End If

                ' A missing KugiriMoji element comes back as "" from XMLGET, which also adds that
                ' empty element to the file.
                TextKugiriMoji.Text = XMLGET("KugiriMoji")

                ' Only "0" selects the first position. Any other value, including an empty one,
                ' selects the second.
                S_POS = XMLGET("KugiriPos")
                If S_POS = "0" Then
                    ComboKugiriPos.SelectedIndex = 0
                Else
                    ComboKugiriPos.SelectedIndex = 1
                End If

            End If
        End If
        ' Builds the function menu from the message XML. Each item's Click then goes through
        ' FncMenu_Click, which dispatches on the item's Tag.
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu)
        For intCount As Integer = 0 To fncMenu.Items.Count - 1
            AddHandler fncMenu.Items(intCount).Click, AddressOf FncMenu_Click
        Next
        fncMenu.SendToBack()
    End Sub

    ''' <summary>
    ''' The Tag of each menu item carries the action name that FUNCTION_RET matches ("Default" or
    ''' "Close").
    ''' </summary>
    Public Sub FncMenu_Click(Sender As Object, eventArgs As EventArgs)
        FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub
    ''' <summary>
    ''' Any error in the chosen action is shown in a message box instead of propagating to the menu.
    ''' Tags that match no case do nothing.
    ''' </summary>
    Private Sub FUNCTION_RET(Optional strRetSyori As String = Nothing)
        On Error GoTo L2
        Select Case strRetSyori
            Case "Default" : RET_DEFALTE()
            Case "Close"
                Me.Close()
                Me.Dispose()
        End Select
        Exit Sub
L2:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Dispatches on the Name of the sending button, so renaming a button in the form's layout
    ''' silently stops its action.
    ''' </summary>
    Private Sub CtlButton_Click(Sender As Object, e As EventArgs) Handles buttonClose.Click,
        buttonNumberSet.Click, buttonSectionList.Click, buttonSectionRun.Click, buttonSectionTally.Click, buttonPriceCheck.Click
        Dim strRetSyori As String = CType(Sender, Button).Name
        Select Case strRetSyori
            Case "buttonSectionRun" : RET_SECTIONRUN()
            Case "buttonSectionList" : RET_KUWAKELIST()
            Case "buttonSectionTally" : RET_WARIFU()
            Case "buttonPriceCheck"
                RET_PRICECHECK()
            Case "buttonNumberSet"
                RET_NUMBERING()
            Case "buttonClose"
                Me.Close()
                Me.Dispose()
            Case Else
        End Select
    End Sub
    'デフォルトをセット
    Private Sub RET_DEFALTE()
        ' Saves the current choices as the defaults that Load reads when no run exists, after the
        ' user confirms. Answering No leaves the file untouched.
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Default"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If
        Dim strFile As String = PD_SYSTEM_SETTING.sWorkFolder & "_設定_区分作業.xml"
        If PF_FILEEXISTS(strFile) = False Then
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
            ' Starter content, written only when the file is missing, so that XMLSET has a Setting
            ' element to update. Each value is replaced by the current choice right after.
            Dim content() As String = {
                        "<?xml version=""1.0"" encoding=""utf-8""?>",
                        "<Setting>",
                        "  <PrintOrder>3</PrintOrder>",
                        "  <Type>1</Type>",
                        "  <Digit>532</Digit>",
                        "  <Move>1</Move>",
                        "  <KugiriMoji>1</KugiriMoji>",
                        "  <KugiriPos>1</KugiriPos>",
                        "</Setting>"
                    }
            System.IO.File.WriteAllLines(strFile, content, enc)
        End If

        ' Order codes mirror Load's reading: 1 section, 2 pages, 3 level, and 4 for keso. Load
        ' treats any value other than 1 to 3 as keso.
        Dim strValue As String = ""
        If radioSection.Checked = True Then
            strValue = "1"
        ElseIf radioPages.Checked = True Then
            strValue = "2"
        ElseIf radioLevel.Checked = True Then
            strValue = "3"
        Else
            strValue = "4"
        End If
        XMLSET("PrintOrder", strValue)
        '区分先をセット
        Select Case S_KUWAKE
            ' Scheme to Type code: 1 gives "2", 2 gives "4", 4 gives "5", and 0 or 3 give "1".
            ' Load maps these back to the radios.
            Case 1 : strValue = "2"
            Case 2 : strValue = "4"
            Case 4 : strValue = "5"
            Case Else : strValue = "1"
        End Select
        XMLSET("Type", strValue)
        '有効区分をセット
        strValue = ""
        ' Digits are always appended in the order 7, 5, 3, 2, 1. For example, boxes 5, 3 and 2
        ' give "532", which Load parses back with Contains.
        If check7.Checked = True Then
            strValue = strValue & "7"
        End If
        If check5.Checked = True Then
            strValue = strValue & "5"
        End If
        If check3.Checked = True Then
            strValue = strValue & "3"
        End If
        If check2.Checked = True Then
            strValue = strValue & "2"
        End If
        If check1.Checked = True Then
            strValue = strValue & "1"
        End If
        XMLSET("Digit", strValue)
        '移動の有無をセット
        If checkMove.Checked = True Then
            ' Move is stored as "1" or "0". Load checks the box only for "1".
            strValue = "1"
        Else
            strValue = "0"
        End If
        XMLSET("Move", strValue)

        strValue = TextKugiriMoji.Text
        XMLSET("KugiriMoji", strValue)

        '区切文字位置をセット

        Select Case ComboKugiriPos.SelectedIndex
            ' Index 0 is saved as "0" and any other index as "1", matching Load's reading.
            Case 0
                strValue = "0"
            Case Else
                strValue = "1"
        End Select
        XMLSET("KugiriPos", strValue)
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Default"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
    End Sub

    ''' <summary>
    ''' Each call loads and saves the whole file. When the element is missing, Element returns
    ''' Nothing and .Value throws; the catch then appends a new element to the last Setting element.
    ''' A failure while appending is swallowed. A load failure is outside the Try and reaches the
    ''' caller.
    ''' </summary>
    Private Sub XMLSET(ByVal strElm As String, ByVal strSet As String)
        Dim strFile As String = PD_SYSTEM_SETTING.sWorkFolder & "_設定_区分作業.xml"
        Dim xDoc As XDocument = XDocument.Load(strFile)
        Try
            xDoc.Element("Setting").Element(strElm).Value = strSet
            xDoc.Save(strFile)
        Catch ex As Exception
            Try
                Dim _newItem As New XElement(strElm, strSet)
                xDoc.Elements("Setting").Last.Add(_newItem)
                xDoc.Save(strFile)
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Returns the element's text. When the element is missing, it appends one with a default
    ''' (PrintOrder "1", Type "1", Digit "532", Move "0", any other name "") and returns that
    ''' default. It returns "" if the append or save fails. Load calls it only after checking that
    ''' the file exists.
    ''' </summary>
    Private Function XMLGET(ByVal strElm As String) As String
        Dim strFile As String = PD_SYSTEM_SETTING.sWorkFolder & "_設定_区分作業.xml"
        Dim xDoc As XDocument = XDocument.Load(strFile)
        Try
            Return xDoc.Element("Setting").Element(strElm).Value
        Catch ex As Exception
            Try
                Dim strValue As String = ""
                Select Case strElm
                    Case "PrintOrder" : strValue = "1"
                    Case "Type" : strValue = "1"
                    Case "Digit" : strValue = "532"
                    Case "Move" : strValue = "0"
                End Select
                Dim _newItem As New XElement(strElm, strValue)
                xDoc.Elements("Setting").Last.Add(_newItem)
                xDoc.Save(strFile)
                Return strValue
            Catch
                Return ""
            End Try
        End Try
    End Function
    '番号をセットする
    Private Sub RET_NUMBERING()
        ' Maps the field name chosen in dRMailNumbering to its "F"+three-digit column through
        ' PD_DATATABLE_MASKBAS. For example, F_No 7 gives "F007"; when several rows share the
        ' name, the last one wins. The two number ranges are then handed to dRProgres, which does
        ' the numbering under the "MailNumbering" task.
        Dim dlg As New dRMailNumbering
        dlg.StartPosition = FormStartPosition.CenterParent
        '対話フォームを表示
        Dim res As DialogResult = dlg.ShowDialog(Me)
        '結果によって処理を選択
        If res = System.Windows.Forms.DialogResult.OK Then
            Dim customField As String = dlg.customField
            Dim S_MAILNO As String = ""
            With PD_DATATABLE_MASKBAS
                For intCount As Integer = 0 To .Rows.Count - 1
                    If customField = .Rows(intCount)("F_Name").ToString Then S_MAILNO = "F" & CInt(.Rows(intCount)("F_No")).ToString("000")
                Next
            End With
            ' Disposes the dialog here because this exit skips the Dispose at the end of the
            ' method.
            If S_MAILNO = "" Then dlg.Dispose() : Exit Sub

            Dim S_MAIL1_NUM As Long = dlg.cs1Num
            Dim S_MAIL1_MIN As Long = dlg.cs1Min
            Dim S_MAIL1_MAX As Long = dlg.cs1Max
            Dim S_MAIL1_LOP As Boolean = dlg.cs1Lop

            Dim S_MAIL2_NUM As Long = dlg.cs2Num
            Dim S_MAIL2_MIN As Long = dlg.cs2Min
            Dim S_MAIL2_MAX As Long = dlg.cs2Max
            Dim S_MAIL2_LOP As Boolean = dlg.cs2Lop

            Dim S_PROGRESS As Byte = 0
            Dim Dlg_Comp As New dRProgres
            Dlg_Comp.CustomOwnerForm = Me
            Dlg_Comp.CustomSyori = "MailNumbering"
            Dlg_Comp.NumberField = S_MAILNO
            Dlg_Comp.CsMail1Num = S_MAIL1_NUM
            Dlg_Comp.CsMail1Min = S_MAIL1_MIN
            Dlg_Comp.CsMail1Max = S_MAIL1_MAX
            Dlg_Comp.CsMail1Lop = S_MAIL1_LOP
            Dlg_Comp.CsMail2Num = S_MAIL2_NUM
            Dlg_Comp.CsMail2Min = S_MAIL2_MIN
            Dlg_Comp.CsMail2Max = S_MAIL2_MAX
            Dlg_Comp.CsMail2Lop = S_MAIL2_LOP
            Dlg_Comp.ShowDialog(Me)
            Dlg_Comp.Dispose()
        End If
        dlg.Dispose()
    End Sub
    ''' <summary>
    ''' Builds a postage comparison for the current row count, PD_DATATABLE_DATA.Rows.Count. It uses
    ''' the mail type and weight chosen in dRPrice, and a Cancel result does nothing.
    ''' </summary>
    Private Sub RET_PRICECHECK()
        Dim Dlg_List As New dRPrice
        Dlg_List.Owner = Me
        With Dlg_List
            '結果によって処理を選択
            If .ShowDialog() = Global.System.Windows.Forms.DialogResult.OK Then
                Dim S_NOC As Integer = PD_DATATABLE_DATA.Rows.Count
                Dim S_WEIGHT As Integer = .customWeight

                Dim S_SIZE As String
                ' Turns the dialog's type text into the MailSize value stored in POSTAGE. Any type
                ' not listed falls to the postcard size.
                Select Case .customType
                    Case "定形外(規格外)"
                        S_SIZE = "規格外"
                    Case "定形外(規格内)"
                        S_SIZE = "定形外"
                    Case "封書"
                        S_SIZE = "定形"
                    Case Else
                        S_SIZE = "はがき"
                End Select

                ' Picks the largest Quantity tier that does not exceed the row count. For example,
                ' with 2500 rows and tiers 1, 1000, 2000 and 5000, it picks 2000. Only the
                ' postcard size is queried without a weight condition.
                PD_SQLWORK = "Select Max(Quantity) AS 数量単位 FROM POSTAGE WHERE (Quantity <= " & S_NOC & ") AND (MailSize = '" & S_SIZE & "')"
                If S_SIZE <> "はがき" Then
                    PD_SQLWORK &= " AND (MailWeight = " & S_WEIGHT & ")"
                End If
                Dim S_NUMOFUNITY As Integer = PF_EXECUTESCALAR(PD_SQLWORK, 3)

                ' The single-item price (Quantity 1) becomes customPrice, the baseline the preview
                ' compares against.
                PD_SQLWORK = "Select UnitPrice FROM POSTAGE WHERE (Quantity = 1) AND (MailSize = '" & S_SIZE & "')"
                If S_SIZE <> "はがき" Then
                    PD_SQLWORK &= " AND (MailWeight = " & S_WEIGHT & ")"
                End If
                Dim S_PRICE As Integer = PF_EXECUTESCALAR(PD_SQLWORK, 3)

                Dim PrcPreview = New dRSectionPreview
                PrcPreview.customFormatName = "PostageList"
                ' Rows at the chosen tier or with no Quantity, leaving out those whose
                ' DiscountTerms1 contains the shown text. The OR clauses below add
                ' barcode-discount rows once the count reaches 1000 for the two sizes listed, and
                ' they always add the Quantity 1 rows. The result is ordered by UnitPrice.
                Dim S_WHERE As String = "(MailSize = '" & S_SIZE & "') And (Quantity = " & S_NUMOFUNITY & " Or Quantity Is Null) AND (DiscountTerms1 Not Like '%月間%' Or DiscountTerms1 Is Null)"

                If S_SIZE <> "はがき" Then
                    S_WHERE &= " AND (MailWeight = " & S_WEIGHT & " Or MailWeight Is Null)"
                End If

                If S_SIZE = "はがき" AndAlso 1000 <= S_NOC Then
                    S_WHERE = "(" & S_WHERE & ") Or ((DiscountName = 'バーコード付郵便') And (MailSize = '" & S_SIZE & "'))"
                ElseIf S_SIZE = "定形" AndAlso 1000 <= S_NOC Then
                    S_WHERE = "(" & S_WHERE & ") Or ((DiscountName = 'バーコード付郵便') And (MailSize = '" & S_SIZE & "') AND (MailWeight = " & S_WEIGHT & " Or MailWeight Is Null))"
                End If
                If S_SIZE = "はがき" Then
                    S_WHERE = S_WHERE & " Or ((MailSize = '" & S_SIZE & "') And (Quantity = 1))"
                Else
                    S_WHERE = S_WHERE & " Or ((MailSize = '" & S_SIZE & "') AND (MailWeight = " & S_WEIGHT & " Or MailWeight Is Null) And (Quantity = 1))"
                End If
                PrcPreview.customSource = "Select * From POSTAGE Where " & S_WHERE & "  Order By UnitPrice"
                PrcPreview.customNumberOfUnity = S_NOC
                PrcPreview.customPrice = S_PRICE
                PrcPreview.ShowDialog(Me)
                PrcPreview.Dispose()
            End If
        End With
        Dlg_List.Dispose()
    End Sub
    Private Sub RET_KUWAKELIST()
        With New dRSectionPreview
            ' The list layout follows the order radio: keso and level have their own formats, and
            ' section or pages use the plain sorting list.
            If radioKeso.Checked = True Then
                .customFormatName = "MailSortingListKeso"
            Else
                If radioLevel.Checked = True Then
                    .customFormatName = "MailSortingListSumLine"
                Else
                    .customFormatName = "MailSortingList"
                End If
            End If


            '移動区分のセット
            .csMoveSection = checkMove.Checked

            ' Controls(...) looks the text box up by name among the form's direct children. Empty
            ' text falls back to 200, and any other text is converted implicitly to the number.
            ' Validating keeps that text at 1 or more.
            Dim sTextBox As TextBox = Controls("textNumberOfUnity")
            If sTextBox.Text = Nothing Then
                .customNumberOfUnity = 200
            Else
                .customNumberOfUnity = sTextBox.Text
            End If
            sTextBox = Nothing
            .ShowDialog(Me)
            .Dispose()
        End With
    End Sub
    Private Sub RET_WARIFU()
        With New dRSectionPreview
            ' The format name is the Name of the checked radio in groupWarifu. When none is
            ' checked, customFormatName is left unset.
            For Each ctl As RadioButton In Controls("groupWarifu").Controls
                If ctl.Checked Then
                    .customFormatName = ctl.Name
                    Exit For
                End If
            Next
            Dim sTextBox As TextBox = Controls("textNumberOfUnity")
            If sTextBox.Text = Nothing Then
                .customNumberOfUnity = 200
            Else
                .customNumberOfUnity = sTextBox.Text
            End If
            sTextBox = Nothing

            '表示順決定
            If radioPages.Checked = True Then
                ' The pages order sorts by page count in descending order. Every other order sorts
                ' by KuwakeNo ascending.
                .customOrderby = "Pages Desc"
            Else
                .customOrderby = "KuwakeNo Asc"
            End If
            .csMaruBA = checkBarCode.Checked

            'XX表示のセット
            .csXXDsp = checkXXDsp.Checked

            '割引表示のセット
            .csDiscount = comboDiscount.SelectedIndex

            'ファイル名表示のセット
            .csFileName = checkFileName.Checked

            '処理日付のセット
            .csDatePrint = checkDatePrint.Checked

            ' An error raised while the preview runs is shown as a message instead of ending the
            ' click handler.
            Try
                .ShowDialog(Me)
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
            .Dispose()
        End With
    End Sub
    Private Sub RET_SECTIONRUN()
        ' The keso order and the two special schemes each need their table on the post connection
        ' before anything else happens. When the table is missing, a message is shown and nothing
        ' changes.
        If radioKeso.Checked Then
            If PF_TABLEEXISTS("YBNO_KESO", 3, PDCONNECTION_POST) = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "MsgBox" & PF_XMLSTRING_INDEX("UpMailFile"))
                Exit Sub
            End If
        End If
        Select Case S_KUWAKE
            Case 2
                If PF_TABLEEXISTS("ZIPSIWAKE", 3, PDCONNECTION_POST) = False Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "MsgBox" & PF_XMLSTRING_INDEX("UpMailFile"))
                    Exit Sub
                End If
            Case 4
                If PF_TABLEEXISTS("YBKubango", 3, PDCONNECTION_POST) = False Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "MsgBox" & PF_XMLSTRING_INDEX("UpMailFile"))
                    Exit Sub
                End If
                ' When the database selected by 1 lacks YBKubango, the table is copied there from
                ' _MailFile.mdb with SELECT INTO … IN. Any single quote in the path is doubled so
                ' the SQL string literal stays intact.
                If PF_TABLEEXISTS("YBKubango", 1) = False Then
                    PD_SQLWORK = "SELECT * INTO YBKubango FROM YBKubango IN '" & (PD_SYSTEM_SETTING.sDataFolder & "_MailFile.mdb").Replace("'", "''") & "'"
                    PF_EXECUTENONQUERY(PD_SQLWORK)
                End If
        End Select

        Dim S_NUMBER As String = ""
        Dim S_OrderBy As String = ""
        Dim S_MAIL_PICADCHA = ""

        '区切文字チェック
        If ComboKugiriPos.SelectedIndex <> 0 Then
            ' A delimiter position other than the first index needs a delimiter character. The
            ' check runs in both modes, before the button text is examined.
            If "" = TextKugiriMoji.Text Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "MsgBox" & PF_XMLSTRING_INDEX("NotKugiriMoji"))
                Exit Sub
            End If
        End If

        ' Cancel mode: the current run is undone. Inputs are unlocked, output controls are
        ' disabled, result columns are removed and DWData is reloaded.
        If buttonSectionRun.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "Text" & PF_XMLSTRING_INDEX("Cancel")) Then
            buttonSectionRun.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "Text" & PF_XMLSTRING_INDEX("Run"))
            comboMailNo.Enabled = True
            groupSection.Enabled = True
            groupOrderby.Enabled = True
            groupNumber.Enabled = True
            checkMove.Enabled = True
            buttonRule.Enabled = True
            textNumOfKuwake.Enabled = True
            labelNumOfKuwake.Enabled = True

            buttonSectionList.Enabled = False
            buttonSectionTally.Enabled = False
            labelNumberOfUnity.Enabled = False
            textNumberOfUnity.Enabled = False
            groupWarifu.Enabled = False
            labelNumberSet.Enabled = False
            buttonNumberSet.Enabled = False


            TextKugiriMoji.Enabled = True
            ComboKugiriPos.Enabled = True

            checkBarCode.Enabled = False
            checkXXDsp.Enabled = False
            checkDatePrint.Enabled = False
            checkFileName.Enabled = False
            comboDiscount.Enabled = False
            labelDiscount.Enabled = False

            ' The number group stays off for the two schemes whose digit groups are fixed, as in
            ' RadioMail_CheckedChanged.
            If radioMailZipSiwake.Checked = True OrElse radiokubango.Checked = True Then
                groupNumber.Enabled = False
            Else
                groupNumber.Enabled = True
            End If
            ' Reapplies the digit-box rules of RadioMail_CheckedChanged, because that handler does
            ' not fire when the radios are unchanged. Yamato allows only 2 or 3, radiokubango
            ' fixes 2, 3 and 5, and keso locks box 1.
            Select Case S_KUWAKE
                Case 1
                    check1.Enabled = False
                    check5.Enabled = False
                    check7.Enabled = False
                    check1.Checked = False
                    check2.Checked = False
                    check3.Checked = True
                    check5.Checked = False
                    check7.Checked = False
                Case 4
                    check1.Checked = False
                    check2.Checked = True
                    check3.Checked = True
                    check5.Checked = True
                    check7.Checked = False
                Case Else
                    If radioKeso.Checked = True Then
                        check1.Enabled = False
                        check5.Enabled = True
                        check7.Enabled = True
                    Else
                        check1.Enabled = True
                        check5.Enabled = True
                        check7.Enabled = True
                    End If
            End Select

            ' radioMailZipSiwake uses a fixed order and count, so those inputs stay locked for
            ' code 2.
            If S_KUWAKE = 2 Then
                groupOrderby.Enabled = False
                textNumOfKuwake.Enabled = False
            Else
                groupOrderby.Enabled = True
                textNumOfKuwake.Enabled = True
            End If
            ' The result columns are cleared from the database table, the DataTable and the grid,
            ' and the rows are then reloaded, so the grid goes back to its state before the run.
            ' Leaving PrintNo in DWData would bring it back on the next Fill.
            PD_DATATABLE_DATA.Clear()

            If PF_TABLE_FIELDCHECK("DWData", "PrintNo", 1) = True Then
                PD_SQLWORK = "Alter Table DWData Drop Column PrintNo"
                PF_EXECUTENONQUERY(PD_SQLWORK, 1)
            End If
            If PF_DATATABLE_FIELDCHECK("PrintNo", PD_DATATABLE_DATA) = True Then PD_DATATABLE_DATA.Columns.Remove("PrintNo")
            If PF_DATATABLE_FIELDCHECK("KuwakeNo", PD_DATATABLE_DATA) = True Then
                PD_DATATABLE_DATA.Columns.Remove("KuwakeNo")
            End If

            If PF_DATATABLE_FIELDCHECK("Kugiri", PD_DATATABLE_DATA) = True Then PD_DATATABLE_DATA.Columns.Remove("Kugiri")
            If PF_DATATABLE_FIELDCHECK("KuwakeKubun", PD_DATATABLE_DATA) = True Then
                PD_DATATABLE_DATA.Columns.Remove("KuwakeKubun")
            End If
            If PF_DATATABLE_FIELDCHECK("YamatoCode", PD_DATATABLE_DATA) = True Then
                PD_DATATABLE_DATA.Columns.Remove("YamatoCode")
            End If
            Try
                PD_SQLWORK = "Select * From DWData"
                ' CsOrderby keeps the owner form's row order when the data is reloaded.
                If CsOrderby = Nothing Then
                    PD_SQLWORK = PD_SQLWORK & " Order By D_No"
                Else
                    PD_SQLWORK = PD_SQLWORK & " Order By " & CsOrderby
                End If

                PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

                With CType(CsOwnerForm.Controls("dgvSelect"), CS_DATAGRIDVIEW)
                    .DataSource = PD_DATATABLE_DATA
                End With
            Catch ex As Exception
                ' A failed reload is only written to the console, and the grid keeps whatever it
                ' held.
                Console.WriteLine("Table:" & ex.Message.ToString)
            End Try

            ' Grid columns are removed separately from the DataTable columns. The grid becomes
            ' editable again except D_No.
            Try
                With CType(CsOwnerForm.Controls("dgvSelect"), CS_DATAGRIDVIEW)
                    Dim sFont As Font = .Font
                    If .Columns.Contains("PrintNo") Then .Columns.Remove("PrintNo")
                    If .Columns.Contains("KuwakeNo") Then .Columns.Remove("KuwakeNo")
                    If .Columns.Contains("Kugiri") Then .Columns.Remove("Kugiri")
                    If .Columns.Contains("KuwakeKubun") Then
                        .Columns.Remove("KuwakeKubun")
                    End If
                    If .Columns.Contains("YamatoCode") Then
                        .Columns.Remove("YamatoCode")
                    End If
                    .ReadOnly = False
                    If .Columns.Contains("D_No") Then
                        .Columns("D_No").ReadOnly = True
                    End If
                End With
            Catch ex As Exception
                Console.WriteLine("Grid:" & ex.Message.ToString)
            End Try
            ' Dropping the settings table means the next Load opens in input mode instead of
            ' restoring this run.
            If Not PD_DATATABLE_SECTIONSET Is Nothing Then
                PD_DATATABLE_SECTIONSET = Nothing
            End If
        Else
            ' Run mode: validate the inputs, store the settings, run dRProgres, then lock the
            ' inputs.
            S_NUMBER = ""
            Try
                Dim ctlCombo As ComboBox = Controls("comboMailNo")
                ' The selected F_No becomes a column name. For example, 7 gives "F007". With no
                ' selection the conversion throws, and the method exits without a message.
                S_NUMBER = "F" & CInt(ctlCombo.SelectedValue.ToString).ToString("000")
                ctlCombo = Nothing
            Catch ex As Exception
                Exit Sub
            End Try

            ' Counts rows whose value is not a usable postal code: null, not numeric once hyphens
            ' are removed, or of the wrong length (8 characters with a hyphen, 7 without). For
            ' example, "123-4567" and "1234567" pass, while "123456" and "12a4567" are counted.
            Dim S_SQL As String = "Select Count(AutoNo) As Ct From DWData Where IIF(IsNull([" & S_NUMBER & "]),False,IsNumeric(Replace([" & S_NUMBER & "],'-','')))=False Or IIF(InStr([" & S_NUMBER & "],'-')>0,Iif(Len([" & S_NUMBER & "])=8,True,False),Iif(Len([" & S_NUMBER & "])=7,True,False))=False;"
            Dim S_COUNT = PF_EXECUTESCALAR(S_SQL, 1)
            ' Bad rows only produce a warning that shows the count and one offending value from
            ' the same filter. The run then continues.
            If "0" < S_COUNT Then
                S_SQL = "Select " & S_NUMBER & " From DWData Where IIF(IsNull([" & S_NUMBER & "]),False,IsNumeric(Replace([" & S_NUMBER & "],'-','')))=False Or IIF(InStr([" & S_NUMBER & "],'-')>0,Iif(Len([" & S_NUMBER & "])=8,True,False),Iif(Len([" & S_NUMBER & "])=7,True,False))=False;"
                Dim S_DATA = PF_EXECUTESCALAR(S_SQL, 1)
                Dim msgInfo = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "MsgBox" & PF_XMLSTRING_INDEX("CheckOut"))
                msgInfo.sMSGTEXT = msgInfo.sMSGTEXT.Replace("_COUNT_", S_COUNT).Replace("_DATA_", S_DATA)
                MsgBox(msgInfo.sMSGTEXT, msgInfo.sMSGSTYLE, msgInfo.sMSGTITLE)
            End If

            ' Rule name handed to dRProgres and stored as SectionRule. Yamato gives "MailYamato",
            ' or "MailYamato2"/"MailYamato3" for box 2 or box 3, with 2 taking precedence. Code 2
            ' gives "MailZipSiwake" and code 4 gives "YBKubango". Codes 0 and 3 give "Mail"
            ' followed by the ticked digits, for example "Mail532".
            S_MAIL_PICADCHA = ""
            Select Case S_KUWAKE
                Case 1
                    S_MAIL_PICADCHA = "MailYamato"
                    If check2.Checked Then
                        S_MAIL_PICADCHA = "MailYamato2"
                    ElseIf check3.Checked Then
                        S_MAIL_PICADCHA = "MailYamato3"
                    End If
                Case 2
                    S_MAIL_PICADCHA = "MailZipSiwake"
                Case 4
                    S_MAIL_PICADCHA = "YBKubango"
                Case Else
                    Dim S_MAIL7 = ""
                    Dim S_MAIL5 = ""
                    Dim S_MAIL3 = ""
                    Dim S_MAIL2 = ""
                    Dim S_MAIL1 = ""
                    If check7.Checked Then
                        S_MAIL7 = "7"
                    End If
                    If check5.Checked Then
                        S_MAIL5 = "5"
                    End If
                    If check3.Checked Then
                        S_MAIL3 = "3"
                    End If
                    If check2.Checked Then
                        S_MAIL2 = "2"
                    End If
                    If check1.Checked Then
                        S_MAIL1 = "1"
                    End If
                    S_MAIL_PICADCHA = "Mail" & S_MAIL7 & S_MAIL5 & S_MAIL3 & S_MAIL2 & S_MAIL1
                    ' No digit box ticked leaves the bare prefix, which is refused with a message.
                    If S_MAIL_PICADCHA = "Mail" Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "MsgBox" & PF_XMLSTRING_INDEX("NotCheck"))
                        Exit Sub
                    End If
            End Select
            ' The order is the Name of the checked radio in groupOrderby, the same name Load
            ' matches when restoring.
            S_OrderBy = Nothing
            For Each ctl As RadioButton In Controls("groupOrderby").Controls
                If ctl.Checked Then
                    S_OrderBy = ctl.Name

                    Exit For
                End If
            Next

            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrSection", "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
                Exit Sub
            End If
            ' Created once, with a single row that every later run overwrites. Load and
            ' FormClosing read and write row 0 of this table.
            If PD_DATATABLE_SECTIONSET Is Nothing Then
                PD_DATATABLE_SECTIONSET = New Data.DataTable
                With PD_DATATABLE_SECTIONSET
                    .Columns.Add("SectionItem", Type.GetType("System.String"))
                    .Columns.Add("SectionClass", Type.GetType("System.String"))
                    .Columns.Add("SectionRule", Type.GetType("System.String"))
                    .Columns.Add("SectionOrder", Type.GetType("System.String"))
                    .Columns.Add("SectionUnity", Type.GetType("System.Int32"))
                    .Columns.Add("SectionMove", Type.GetType("System.Boolean"))
                    .Columns.Add("DocBarCode", Type.GetType("System.Boolean"))
                    .Columns.Add("DocXXDsp", Type.GetType("System.Boolean"))
                    .Columns.Add("DocDiscount", Type.GetType("System.Int32"))
                    .Columns.Add("SectionNumOfKuwake", Type.GetType("System.Int32"))

                    .Columns.Add("SectionKugiriMoji", Type.GetType("System.String"))
                    .Columns.Add("SectionKugiriPos", Type.GetType("System.Int32"))

                    .Rows.Add()
                End With
            End If
            With PD_DATATABLE_SECTIONSET
                .Rows(0).Item("SectionItem") = S_NUMBER
                ' The class text is the one Load maps back to S_KUWAKE. Codes outside 1 to 4 are
                ' stored as post.
                Select Case S_KUWAKE
                    Case 1 : .Rows(0).Item("SectionClass") = "ヤマト"
                    Case 2 : .Rows(0).Item("SectionClass") = "ゆうパケット"
                    Case 3 : .Rows(0).Item("SectionClass") = "継走局"
                    Case 4 : .Rows(0).Item("SectionClass") = "区番号"
                    Case Else : .Rows(0).Item("SectionClass") = "郵便"
                End Select
                .Rows(0).Item("SectionRule") = S_MAIL_PICADCHA
                .Rows(0).Item("SectionOrder") = S_OrderBy
                ' Text is assigned to the Int32 column and converted by the DataTable. Validating
                ' has already refused empty or zero values.
                .Rows(0).Item("SectionUnity") = textNumberOfUnity.Text
                .Rows(0).Item("SectionMove") = checkMove.Checked
                .Rows(0).Item("DocBarCode") = checkBarCode.Checked
                .Rows(0).Item("DocXXDsp") = checkXXDsp.Checked
                .Rows(0).Item("DocDiscount") = comboDiscount.SelectedIndex
                ' An empty or non-numeric count falls back to 10, the box's default.
                If Not Integer.TryParse(textNumOfKuwake.Text, Nothing) Then
                    textNumOfKuwake.Text = "10"
                End If
                .Rows(0)("SectionNumOfKuwake") = textNumOfKuwake.Text
                .Rows(0)("SectionKugiriMoji") = TextKugiriMoji.Text
                .Rows(0)("SectionKugiriPos") = ComboKugiriPos.SelectedIndex
            End With
            ' The sorting itself happens inside this modal dRProgres. It works against the owner
            ' form's grid and receives the rule, field, order, move flag, count and delimiter
            ' settings chosen above.
            With New dRProgres
                .CustomSyori = "Section"
                .CustomOwnerForm = CsOwnerForm
                .Ybkuwake = S_MAIL_PICADCHA
                .YbnoField = S_NUMBER
                .PrintOrderby = S_OrderBy

                .YbkuwakeRule = checkMove.Checked
                .PrNumOfKuwake = textNumOfKuwake.Text

                .CustomKugiriMoji = TextKugiriMoji.Text
                .CustomKugiriPos = ComboKugiriPos.SelectedIndex

                .ShowDialog(Me)
                .Dispose()
            End With
            ' Output controls depend on whether the run actually added KuwakeNo to the owner's
            ' grid. When it did not, they stay disabled while the inputs are still locked below.
            Me.Cursor = Cursors.Default
            Dim S_KUWAKE_ENABLE As Boolean = False
            Dim S_BUTTON_ENABLE As Boolean = False
            With CType(CsOwnerForm.Controls("dgvSelect"), CS_DATAGRIDVIEW)
                For intCount As Integer = 0 To .ColumnCount - 1
                    If "KuwakeNo" = .Columns(intCount).Name Then
                        S_KUWAKE_ENABLE = True
                    End If
                Next
            End With
            If S_KUWAKE = 1 OrElse S_KUWAKE = 2 Then
                S_BUTTON_ENABLE = True
            End If
            If S_KUWAKE_ENABLE = True Then
                S_RET = True
            End If
            buttonSectionList.Enabled = S_KUWAKE_ENABLE
            buttonSectionTally.Enabled = S_KUWAKE_ENABLE
            labelNumberOfUnity.Enabled = S_KUWAKE_ENABLE
            textNumberOfUnity.Enabled = S_KUWAKE_ENABLE
            labelNumOfKuwake.Enabled = S_KUWAKE_ENABLE
            textNumOfKuwake.Enabled = S_KUWAKE_ENABLE

            groupWarifu.Enabled = S_KUWAKE_ENABLE
            labelNumberSet.Enabled = S_BUTTON_ENABLE
            buttonNumberSet.Enabled = S_BUTTON_ENABLE
            checkBarCode.Enabled = S_KUWAKE_ENABLE
            checkXXDsp.Enabled = S_KUWAKE_ENABLE
            checkDatePrint.Enabled = S_KUWAKE_ENABLE
            checkFileName.Enabled = S_KUWAKE_ENABLE
            comboDiscount.Enabled = S_KUWAKE_ENABLE
            labelDiscount.Enabled = S_KUWAKE_ENABLE

            ' Switches to cancel mode, the same state Load shows when a run is restored.
            buttonSectionRun.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonSectionRun"), "Text" & PF_XMLSTRING_INDEX("Cancel"))
            comboMailNo.Enabled = False
            groupSection.Enabled = False
            groupOrderby.Enabled = False
            groupNumber.Enabled = False
            checkMove.Enabled = False
            buttonRule.Enabled = False
            textNumOfKuwake.Enabled = False
            TextKugiriMoji.Enabled = False
            ComboKugiriPos.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' PF_KEYPRESS decides whether the key is rejected. When it returns True the key is swallowed
    ''' and never reaches the box.
    ''' </summary>
    Private Sub TextNumberOfUnity_KeyPress(sender As Object, e As KeyPressEventArgs) Handles textNumberOfUnity.KeyPress
        '数値以外を入力した場合は、イベントをキャンセルする
        e.Handled = PF_KEYPRESS(6, e.KeyChar)
    End Sub

    ''' <summary>
    ''' Keeps the unity count at 1 or more. An empty or zero value cancels the focus change and
    ''' shows the range message. A valid value is rewritten in canonical form, so "0050" becomes
    ''' "50".
    ''' </summary>
    Private Sub TextNumberOfUnity_Validating(sender As Object, e As CancelEventArgs) Handles textNumberOfUnity.Validating
        If Nothing = textNumberOfUnity.Text Then
            e.Cancel = True
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textNumberOfUnity"), "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))
            Exit Sub
        End If
        ' The text is converted implicitly to Integer. The KeyPress filter limits what can be
        ' typed into the box.
        Dim S_INT As Integer = textNumberOfUnity.Text
        If 1 > S_INT Then
            e.Cancel = True
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textNumberOfUnity"), "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))
            Exit Sub
        End If
        textNumberOfUnity.Text = S_INT.ToString
    End Sub

    ''' <summary>
    ''' Fires for both the radio that is unchecked and the one that is checked, so it runs twice per
    ''' switch. The second call, made once the new radio is checked, leaves the final state. It sets
    ''' S_KUWAKE and forces the digit boxes each scheme allows.
    ''' </summary>
    Private Sub RadioMail_CheckedChanged(sender As Object, e As EventArgs) Handles radioMailYamato.CheckedChanged, radioMailZipSiwake.CheckedChanged, radioMailPost.CheckedChanged, radiokubango.CheckedChanged
        If radioMailZipSiwake.Checked Or radiokubango.Checked Then
            groupNumber.Enabled = False
        Else
            groupNumber.Enabled = True
        End If
        If radioMailYamato.Checked Then
            S_KUWAKE = 1
            check1.Enabled = False
            check5.Enabled = False
            check7.Enabled = False
            check1.Checked = False
            check2.Checked = False
            check3.Checked = True
            check5.Checked = False
            check7.Checked = False
            textNumOfKuwake.Enabled = True
        ElseIf radioMailZipSiwake.Checked Then
            S_KUWAKE = 2
            check1.Checked = False
            check2.Checked = True
            check3.Checked = True
            check5.Checked = True
            check7.Checked = False
            textNumOfKuwake.Text = "10"
            textNumOfKuwake.Enabled = False
        ElseIf radiokubango.Checked Then
            S_KUWAKE = 4
            check1.Checked = False
            check2.Checked = True
            check3.Checked = True
            check5.Checked = True
            check7.Checked = False
            textNumOfKuwake.Text = "10"
            textNumOfKuwake.Enabled = False
        ElseIf radioKeso.Checked Then
            S_KUWAKE = 3
            check1.Enabled = False
            check5.Enabled = True
            check7.Enabled = True
            textNumOfKuwake.Enabled = True
        Else
            S_KUWAKE = 0
            check1.Enabled = True
            check5.Enabled = True
            check7.Enabled = True
            textNumOfKuwake.Enabled = True
        End If
        ' The keso order is only offered with post. Any other scheme disables it and moves a
        ' checked keso selection to radioSection.
        If radioMailZipSiwake.Checked Then
            groupOrderby.Enabled = False
        Else
            groupOrderby.Enabled = True
            If radioMailPost.Checked Then
                radioKeso.Enabled = True
            Else
                radioKeso.Enabled = False
                If radioKeso.Checked Then
                    radioSection.Checked = True
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' radioKeso is not in this list, but checking it unchecks another order radio, which raises
    ''' that radio's event. Box 1 therefore follows the keso choice either way.
    ''' </summary>
    Private Sub Orderby_CheckedChanged(sender As Object, e As EventArgs) Handles radioSection.CheckedChanged, radioPages.CheckedChanged, radioLevel.CheckedChanged, radioLevel.CheckedChanged
        If radioKeso.Checked Then
            check1.Enabled = False
        Else
            check1.Enabled = True
        End If

    End Sub

    Private Sub ButtonRule_Click(sender As Object, e As EventArgs) Handles buttonRule.Click
        With New dRSectionRule
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog(Me)
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Under Yamato, boxes 2 and 3 exclude each other. Checking one unchecks the other, and the
    ''' event this raises for the now-unchecked box does nothing.
    ''' </summary>
    Private Sub Check2_CheckedChanged(sender As Object, e As EventArgs) Handles check2.CheckedChanged
        If 1 = S_KUWAKE Then
            If check2.Checked Then
                check3.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The mirror of Check2_CheckedChanged. Ticking 3 under Yamato clears 2, so the rule built at
    ''' run time is "MailYamato3".
    ''' </summary>
    Private Sub Check3_CheckedChanged(sender As Object, e As EventArgs) Handles check3.CheckedChanged
        If 1 = S_KUWAKE Then
            If check3.Checked Then
                check2.Checked = False
            End If
        End If
    End Sub

End Class
