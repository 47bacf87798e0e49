''' <summary>
''' A small dialog that asks for a print count and returns it in customPrintPage. On load it takes
''' its caption and its controls' text, tooltips and combo-box lists from the message XML, matched
''' by the form and control names. It then attaches handlers to textPrintPage that filter keystrokes
''' and tidy the value when focus leaves. An empty box becomes 1 and numbers lose leading zeros.
''' Pressing Enter in a non-button control moves focus to the next control instead of closing the
''' form. OK converts the text with CInt and stores it before closing.
''' </summary>
Public Class dSTestPrintSet

    '=====================================================================================--
    ' 印刷枚数
    '=====================================================================================--

    Public Property customPrintPage As Integer

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(keyData As System.Windows.Forms.Keys) As Boolean
        ' When a button has focus, Enter keeps its normal behaviour, so the button is pressed.
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        End If

        ' Enter with no Ctrl or Alt moves focus forward, and Shift+Enter moves it backward,
        ' because ProcessTabKey gets False when Shift is held.
        If (keyData And System.Windows.Forms.Keys.KeyCode) = System.Windows.Forms.Keys.Enter AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
            Me.ProcessTabKey((keyData And System.Windows.Forms.Keys.Shift) <> System.Windows.Forms.Keys.Shift)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        '//印刷枚数を保存
        customPrintPage = CInt(textPrintPage.Text)
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    Private Sub dSTestPrintSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Me.KeyPreview = True

        '// フォームテキスト
        Me.Text = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
            "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '// ポップアップフォントを割り当てる
        Me.Font = BasConst.PD_FONT_POPUP

        Dim xmlList As Xml.XmlNodeList

        Try
            ' Each top-level control is looked up by its name under this form's "Control" section.
            ' Only the first matching node is used, and its child elements decide what is applied.
            For Each ctl As Control In Me.Controls()
                System.Diagnostics.Debug.Print(ctl.Name)
                xmlList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", _
                Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX(ctl.Name), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                If xmlList.Count > 0 Then
                    For cnt = 0 To xmlList.Item(0).ChildNodes.Count - 1

                        Select Case xmlList.Item(0).ChildNodes(cnt).Name

                            Case "Text"

                                ctl.Text = xmlList.Item(0).ChildNodes(cnt).InnerText

                            Case "ToolTip"

                                ToolTip1.SetToolTip(ctl, xmlList.Item(0).ChildNodes(cnt).InnerText)

                            Case "ComboBoxList"


                                Dim obj As System.Xml.XmlElement
                                For i As Integer = 0 To xmlList.Item(0).ChildNodes(cnt).ChildNodes.Count - 1
                                    ' Each list entry becomes a CL_COMBOCOLUMN pairing its integer
                                    ' Index attribute with its inner text. This assumes that a
                                    ' control with a ComboBoxList entry really is a ComboBox.
                                    obj = CType(xmlList.Item(0).ChildNodes(cnt).ChildNodes(i), System.Xml.XmlElement)
                                    CType(ctl, ComboBox).Items.Add(New BasConst.CL_COMBOCOLUMN(CInt(obj.GetAttribute("Index")), xmlList.Item(0).ChildNodes(cnt).ChildNodes(i).InnerText))
                                Next i

                        End Select

                    Next cnt
                End If
            Next
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        With textPrintPage
            AddHandler .KeyPress, AddressOf txtBox_KeyPress
            AddHandler .LostFocus, AddressOf txtBox_LostFocus
        End With
    End Sub

    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        '// KeyPressイベント()
        e.Handled = BasForm.PF_KEYPRESS(DefKeypress.ToNumberCorrection, e.KeyChar)
    End Sub

    ''' <summary>
    ''' Runs when the count box loses focus, so the text is already tidied before OK converts it.
    ''' </summary>
    Private Sub txtBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        '//枚数が未入力の場合、1枚とする
        If CType(sender, System.Windows.Forms.TextBox).Text <> vbNullString Then
            ' The text is converted to an integer and formatted again without padding, so "007"
            ' becomes "7" and "0" stays "0".
            CType(sender, System.Windows.Forms.TextBox).Text = String.Format("{0:##0}", CInt(CType(sender, System.Windows.Forms.TextBox).Text))
        Else
            CType(sender, System.Windows.Forms.TextBox).Text = "1"
        End If

    End Sub
End Class
