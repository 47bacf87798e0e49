''' <summary>
''' Dialog that lets the user pick which string-typed column from PD_DATATABLE_MASKBAS supplies each
''' of five values: barcode, code and three address lines. Load fills every combo with a blank entry
''' plus the F_Name of each row whose F_Type is 文字列, then hooks each ComboBox to a handler that
''' rejects a name already chosen in another combo. Run requires the first three picks, asks for
''' confirmation, copies the combo texts into the public properties and closes with OK. The caller
''' should read the properties only after DialogResult.OK; Cancel closes without setting them.
''' </summary>
Friend Class dRYbBarcode
    Inherits System.Windows.Forms.Form
    Private sMsg As PD_XML_MSGBOX_TYPE


    Public Property customYBBar As String = ""
    Public Property customYBNo As String = ""
    Public Property customAdr1 As String = ""
    Public Property customAdr2 As String = ""
    Public Property customAdr3 As String = ""

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        End If

        ' Enter without Alt or Ctrl moves focus like Tab, and Shift+Enter moves backwards; buttons
        ' are excluded above so that Enter still presses them.
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Alt Or Keys.Control)) = Keys.None Then
            Me.ProcessTabKey(Not (keyData And Keys.Shift) = Keys.Shift)
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function
    '----------------------------------表示制御
    Private Sub dRYbBarcode_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        ' The caption comes from the message XML, keyed by this form's Name.
        Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText

        Me.Font = PD_FONT_POPUP
        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
        End If

        ' The first pass only counts matching rows to size the array. For example, 3 matching rows
        ' give comboSource(3), which has 4 slots: slot 0 stays blank and slots 1 to 3 hold the
        ' names.
        Dim kcnt As Integer
        Dim cnt As Integer
        kcnt = 0
        For cnt = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
            If "文字列" = PD_DATATABLE_MASKBAS.Rows(cnt)("F_Type").ToString Then
                kcnt = kcnt + 1
            End If
        Next cnt

        'コンボボックス要素追加
        Dim comboSource(kcnt) As String
        ' The blank first item lets a combo be left or reset empty; Address2 and Address3 may stay
        ' blank.
        comboSource(0) = ""
        kcnt = 1

        For cnt = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
            If "文字列" = PD_DATATABLE_MASKBAS.Rows(cnt)("F_Type").ToString Then
                comboSource(kcnt) = PD_DATATABLE_MASKBAS.Rows(cnt)("F_Name").ToString
                kcnt = kcnt + 1
            End If
        Next

        comboYBBarcode.Items.AddRange(comboSource)
        comboYBCode.Items.AddRange(comboSource)
        comboAddress1.Items.AddRange(comboSource)
        comboAddress2.Items.AddRange(comboSource)
        comboAddress3.Items.AddRange(comboSource)

        ' Only direct children of the form are scanned, so a ComboBox placed inside a container
        ' would not be hooked.
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is ComboBox Then
                With CType(ctrl, ComboBox)
                    AddHandler .SelectedIndexChanged, AddressOf combo_SelectedIndexChanged
                End With
            End If
        Next ctrl
    End Sub
    '-------------------------------------終了
    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
        Me.Dispose()
    End Sub
    '-------------------------------------変換
    Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click
        ' Only the first three combos are required; Address2 and Address3 are optional.
        If "" = comboYBBarcode.Text Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboYBBarcode"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"))
            Exit Sub
        End If
        If "" = comboYBCode.Text Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboYBCode"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"))
            Exit Sub
        End If
        If "" = comboAddress1.Text Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboAddress1"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"))
            Exit Sub
        End If
        ' Answering No returns to the dialog and leaves the properties at their earlier values.
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If

        customYBBar = comboYBBarcode.Text
        customYBNo = comboYBCode.Text
        customAdr1 = comboAddress1.Text
        customAdr2 = comboAddress2.Text
        customAdr3 = comboAddress3.Text

        Me.DialogResult = DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub combo_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim nowName As String = ""
        Dim nowText As String = ""
        With CType(sender, ComboBox)
            ' A blank selection never counts as a clash. When the handler clears a combo below and
            ' that raises the event again, the second call exits here.
            If "" = .Text Then
                Exit Sub
            End If
            nowName = .Name
            nowText = .Text
        End With

        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is ComboBox Then
                With CType(ctrl, ComboBox)
                    ' The sender is skipped by Name, and texts are compared exactly. For example,
                    ' if comboAddress1 picks a name that comboYBBarcode already shows, a message
                    ' is displayed and comboAddress1 is reset to blank.
                    If nowName <> .Name Then
                        If nowText = .Text Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("Overlap"))
                            CType(sender, ComboBox).Text = ""
                            Exit Sub
                        End If
                    End If
                End With
            End If
        Next ctrl
    End Sub
End Class
