Option Explicit On
Imports System.Xml

Partial Module BasForm

    ''' <summary>
    ''' Input-kind filter for KeyPress; True rejects the key. 1 any text except the quotes that would
    ''' break the program's SQL text, 2 and 6 whole numbers (numbers, counts), 3 numbers with a sign
    ''' and a decimal point, 4 dates and times. Control keys such as Backspace always pass, and any
    ''' other kind accepts every key.
    ''' </summary>
    Public Function PF_KEYPRESS(ByVal intKind As Integer, ByVal chrKey As Char) As Boolean
        If Char.IsControl(chrKey) Then Return False
        Select Case intKind
            Case 1
                Return "'""".IndexOf(chrKey) >= 0
            Case 2, 6
                Return "0123456789".IndexOf(chrKey) < 0
            Case 3
                Return "0123456789.-".IndexOf(chrKey) < 0
            Case 4
                Return "0123456789/:- ".IndexOf(chrKey) < 0
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds a form's function strip (FMMain.FncMenu when none is given) from the Item elements of
    ''' its Function section in the XML: Function[@Index=strIndex], or the Function without an Index
    ''' when strIndex is empty. Each item is named by its Index and carries Text, ToolTip, Run in its
    ''' Tag (the Index when it has no Run) and KeyCode as its shortcut; DropDownItem elements become
    ''' its sub-items. On failure the error is shown when bolMsg is set and False is returned.
    ''' </summary>
    Public Function PF_MENUSTRIPSET(ByVal sXMLFile As String, ByVal strFormName As String, Optional ByVal strIndex As String = "", Optional ByVal setMenu As MenuStrip = Nothing, Optional ByVal bolMsg As Boolean = True) As Boolean
        Try
            If setMenu Is Nothing Then setMenu = FMMain.FncMenu
            setMenu.Items.Clear()
            For Each oItem As XmlElement In PF_GETXMLSELECTNODELIST(sXMLFile, "DspMessage", strFormName, "Function" & If(strIndex = "", "[not(@Index)]", PF_XMLSTRING_INDEX(strIndex)), "Item")
                setMenu.Items.Add(PF_MENUITEM(oItem))
            Next
            Return True
        Catch ex As Exception
            If bolMsg Then MsgBox(Err.Description, vbCritical, PD_APPTITLE & " PF_MENUSTRIPSET")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills a context menu from the XML items lpRootName/lpFormName/lpMenuName/lpItemName, built as
    ''' PF_MENUSTRIPSET builds its items (an Index starting with "Separator" makes a separator).
    ''' </summary>
    Public Function PF_POPMENUSET(ByVal setMenu As ContextMenuStrip, ByVal sXMLFile As String, ByVal lpRootName As String, ByVal lpFormName As String, ByVal lpMenuName As String, ByVal lpItemName As String) As Boolean
        Dim oItems As XmlNodeList = PF_GETXMLSELECTNODELIST(sXMLFile, lpRootName, lpFormName, lpMenuName, lpItemName)
        If oItems Is Nothing Then Return False
        setMenu.Items.Clear()
        For Each oItem As XmlElement In oItems
            setMenu.Items.Add(PF_MENUITEM(oItem))
        Next
        Return True
    End Function

    Private Function PF_MENUITEM(ByVal oItem As XmlElement) As ToolStripItem
        Dim sIndex As String = oItem.GetAttribute("Index")
        Dim setItem As ToolStripItem
        If sIndex.StartsWith("Separator") Then
            setItem = New ToolStripSeparator
        ElseIf oItem.GetAttribute("Style") = "TextBox" Then
            ' DrPrintMenu's page box "textPage".
            setItem = New ToolStripTextBox
        Else
            setItem = New CS_MENUITEM
        End If
        setItem.Name = sIndex
        setItem.Tag = sIndex
        For Each oNode As XmlNode In oItem.ChildNodes
            Select Case oNode.Name
                Case "Text"
                    setItem.Text = oNode.InnerText
                Case "ToolTip"
                    setItem.ToolTipText = oNode.InnerText
                Case "Run"
                    setItem.Tag = oNode.InnerText
                Case "KeyCode"
                    ' The integer value of a Keys combination, e.g. 112 for F1.
                    DirectCast(setItem, ToolStripMenuItem).ShortcutKeys = CType(CInt(oNode.InnerText), Keys)
                Case "DropDownItem"
                    DirectCast(setItem, ToolStripMenuItem).DropDownItems.Add(PF_MENUITEM(DirectCast(oNode, XmlElement)))
            End Select
        Next
        Return setItem
    End Function

    ''' <summary>
    ''' A strip item that takes no shortcut key while it is hidden: Mono's own shortcut handling
    ''' (ToolStripManager, before the form's KeyDown) clicks an enabled item even when it is hidden.
    ''' </summary>
    Private Class CS_MENUITEM
        Inherits ToolStripMenuItem
        Protected Overrides Function ProcessCmdKey(ByRef m As Message, ByVal keyData As Keys) As Boolean
            Return Available AndAlso MyBase.ProcessCmdKey(m, keyData)
        End Function
    End Class

    ''' <summary>
    ''' The forms' shared key handling. Enter moves to the next control (Shift+Enter back), except on a
    ''' button; Down and Up do the same in a single-line text box. A function key clicks the enabled
    ''' item with that shortcut on the form's strips, or on FMMain's strip for an MDI child, if neither
    ''' it nor its parent item is hidden (Available; Visible is False in a closed drop-down). Other keys,
    ''' Esc among them, are left to the form (its CancelButton closes a dialog).
    ''' </summary>
    Public Sub PS_FORMKEYDOWN(ByVal e As KeyEventArgs, ByVal actForm As Form)
        Dim bolNext As Boolean = True
        Select Case e.KeyCode
            Case Keys.Enter
                If TypeOf actForm.ActiveControl Is ButtonBase Then Exit Sub
                bolNext = Not e.Shift
            Case Keys.Down, Keys.Up
                If Not TypeOf actForm.ActiveControl Is TextBoxBase Then Exit Sub
                If DirectCast(actForm.ActiveControl, TextBoxBase).Multiline Then Exit Sub
                bolNext = (e.KeyCode = Keys.Down)
            Case Keys.F1 To Keys.F24
                Dim strips As New List(Of ToolStrip)
                For Each ctl As Control In actForm.Controls
                    If TypeOf ctl Is ToolStrip Then strips.Add(DirectCast(ctl, ToolStrip))
                Next
                If actForm.MdiParent IsNot Nothing Then strips.Add(FMMain.FncMenu)
                For Each strip As ToolStrip In strips
                    For Each itm As ToolStripItem In strip.Items
                        If PF_SHORTCUTCLICK(itm, e.KeyData) Then
                            e.Handled = True
                            Exit Sub
                        End If
                    Next
                Next
                Exit Sub
            Case Else
                Exit Sub
        End Select
        e.Handled = True
        e.SuppressKeyPress = True
        actForm.SelectNextControl(actForm.ActiveControl, bolNext, True, True, True)
    End Sub

    Private Function PF_SHORTCUTCLICK(ByVal itm As ToolStripItem, ByVal keyData As Keys) As Boolean
        If Not (TypeOf itm Is ToolStripMenuItem AndAlso itm.Available AndAlso itm.Enabled) Then Return False
        With DirectCast(itm, ToolStripMenuItem)
            If .ShortcutKeys = keyData Then
                .PerformClick()
                Return True
            End If
            For Each subItm As ToolStripItem In .DropDownItems
                If PF_SHORTCUTCLICK(subItm, keyData) Then Return True
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' Sets the IME mode of the control or form that owns the window handle. The Windows original
    ''' set the IME through imm32; here the control's ImeMode is set, which also opens or closes the
    ''' IME, so bolOpen adds nothing.
    ''' </summary>
    Public Sub PS_CHANGEIMEMODE(ByVal hWnd As IntPtr, ByVal setMode As ImeMode, Optional ByVal bolOpen As Boolean = True)
        Dim ctl As Control = Control.FromHandle(hWnd)
        If ctl IsNot Nothing Then ctl.ImeMode = setMode
    End Sub

    ''' <summary>
    ''' Sets a control's IME mode from an input-mode text, the code or name used by F_Ime and the
    ''' XML Input elements; anything else turns the IME off.
    ''' </summary>
    Public Sub PS_IMEMODE(ByVal setControl As Control, ByVal strMode As String)
        Select Case strMode
            Case "2", "ひらがな"
                setControl.ImeMode = ImeMode.Hiragana
            Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                setControl.ImeMode = ImeMode.Katakana
            Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                setControl.ImeMode = ImeMode.KatakanaHalf
            Case "5", "全角英数"
                setControl.ImeMode = ImeMode.AlphaFull
            Case "6", "半角英数"
                setControl.ImeMode = ImeMode.Alpha
            Case Else
                setControl.ImeMode = ImeMode.Off
        End Select
    End Sub

    ''' <summary>
    ''' Adds a form's grid columns from its DataGridView section of the XML (DataGridView[@Index=
    ''' strIndex] when one is given), through PS_FORM_GRIDSET.
    ''' </summary>
    Public Function PF_FORMGRIDSET(ByVal ownerForm As Form, ByVal strOwnerName As String, ByVal setGrid As CS_DATAGRIDVIEW, ByVal sXMLFile As String, Optional ByVal strIndex As String = "") As Boolean
        PS_FORM_GRIDSET(setGrid, strOwnerName, strIndex, sXMLFile)
        Return True
    End Function

    ''' <summary>
    ''' Makes sure the data database holds SMGridLayout, the saved grid layouts (one row per column of
    ''' a screen's grid, DspID its display order), and turns the layout loading of PS_GRIDLOAD on.
    ''' </summary>
    Public Sub PS_GRIDLAYOUT_TABLE()
        If PF_TABLEEXISTS("SMGridLayout", 0, Nothing, False) = False Then
            PF_EXECUTENONQUERY("CREATE TABLE SMGridLayout (MenuRet Nvarchar(20) Null, ColumnID INTEGER DEFAULT 0, ColumnName Nvarchar(30) Null, RowHeight INTEGER DEFAULT 0, ColumnWidth Integer, ColumnVew Bit DEFAULT 0, DspID INTEGER DEFAULT 0)", 0, False)
        ElseIf PF_TABLE_FIELDCHECK("SMGridLayout", "DspID", 0) = False Then
            ' Tables made by fRUpdateSet have no DspID.
            PF_EXECUTENONQUERY("ALTER TABLE SMGridLayout ADD COLUMN DspID INTEGER DEFAULT 0", 0, False)
        End If
        PD_SYSTEM_SETTING.sGridLayout = True
    End Sub

End Module
