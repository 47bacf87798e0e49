''' <summary>
''' Edits the shared print-image string format held in PD_PRINTIMAGE_SET.sSTRINGFORMAT. On load it
''' fills captions, tooltips and combo items from the display-message XML, looked up by form and
''' control name. It then splits the stored value: the "数値枠入" marker becomes the checkbox state and
''' the remainder goes into the textbox. OK joins them back and closes with DialogResult.OK, while
''' Cancel leaves the shared value as it was.
''' </summary>
Public Class dSStringFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter without Alt or Ctrl moves focus like Tab (Shift+Enter goes backwards) and returns
    ''' True, so the key counts as handled.
    ''' </summary>
    <Security.Permissions.UIPermission(Security.Permissions.SecurityAction.Demand, Window:=Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        If TypeOf Me.ActiveControl Is System.Windows.Forms.Button Then
            ' リターンキーによるボタンクリックは、ボタン上でフォーカスされている
            ' ときのみとする
            Return MyBase.ProcessDialogKey(keyData)

        ElseIf (keyData And Keys.KeyCode) = Keys.Return AndAlso _
               (keyData And (Keys.Alt Or Keys.Control)) = Keys.None Then
            ' シフトが押されている場合は逆順
            ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)

            ' この時点でフォーカス移動が発生しているので、イベントを
            ' 処理済みとする
            Return True
        End If

        ' Reached for every key except a plain or Shift Enter on a control that is not a button.
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        If checkFraming.Checked = True Then
            ' The marker is put in front of the text so Load can find it with InStr and strip it
            ' with Replace; for example, checked with "#,##0" stores "数値枠入#,##0".
            PD_PRINTIMAGE_SET.sSTRINGFORMAT = "数値枠入" & textFormat.Text
        Else
            PD_PRINTIMAGE_SET.sSTRINGFORMAT = textFormat.Text
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ''フォームオブジェクトのClose()メソッドを呼び出してフォームを閉じます。
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' Nothing is written to PD_PRINTIMAGE_SET here, so the previous format remains.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ''フォームオブジェクトのClose()メソッドを呼び出してフォームを閉じます。
        Me.Close()
    End Sub


    Private Sub dSStringFormat_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' The form sees these key events only because KeyPreview is set to True near the end of
        ' Load.
        Call PS_FORMKEYDOWN(e, Me)
    End Sub


    '''<summary>
    '''コントロール初期化処理
    '''</summary>
    Private Sub dSStringFormat_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text", , , , , , , )
        '** フォントの設定
        Me.Font = PD_FONT_POPUP

        Dim designControls As System.Windows.Forms.Control
        Dim controlNodes As System.Xml.XmlNodeList
        Dim controlNode As System.Xml.XmlElement
        Dim iXmlCol As Integer, iControlCol As Integer
        Try
            'コントロールに格納
            For Each designControls In Me.Controls
                ' Controls inside a GroupBox are not in Me.Controls, so skipping the box leaves
                ' them with their designer text.
                If TypeOf designControls Is System.Windows.Forms.GroupBox Then
                    Continue For
                End If

                '** テストコード
                System.Diagnostics.Debug.Print(designControls.Name)

                '** XML取得
                controlNodes = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX(designControls.Name), , , , , , , )

                ' Only the first matching node is used; a control with no entry keeps its designer
                ' text.
                If controlNodes.Count > 0 Then
                    '** 要素分ループ
                    For iXmlCol = 0 To controlNodes(0).ChildNodes.Count - 1
                        Select Case controlNodes(0).ChildNodes(iXmlCol).Name
                            Case "Text"
                                '** 文字列
                                designControls.Text = controlNodes(0).ChildNodes(iXmlCol).InnerText

                            Case "ToolTip"
                                '** ツールチップ
                                ToolTip1.SetToolTip(designControls, controlNodes(0).ChildNodes(iXmlCol).InnerText)

                            Case "ComboBoxList"
                                '** コンボボックス項目
                                For iControlCol = 0 To controlNodes(0).ChildNodes(iXmlCol).ChildNodes.Count - 1
                                    ' The cast assumes a ComboBox. If it fails, the Catch block
                                    ' runs and the remaining controls are not filled.
                                    controlNode = CType(controlNodes(0).ChildNodes(iXmlCol).ChildNodes(iControlCol), System.Xml.XmlElement)
                                    CType(designControls, System.Windows.Forms.ComboBox).Items.Add( _
                                            New CL_COMBOCOLUMN(CInt(controlNode.GetAttribute("Index")), _
                                                                    controlNodes(0).ChildNodes(iXmlCol).ChildNodes(iControlCol).InnerText))
                                Next
                            Case Else
                                '** ほかは、今んところなし

                        End Select
                    Next
                End If
            Next
        Catch ex As Exception
            ' After the message box, Load carries on with the format fields.
            MsgBox(Err.Description)
        End Try

        'キーイベントをフォームで処理するようにする
        Me.KeyPreview = True

        ' Replace removes every copy of the marker, so "数値枠入#,##0" shows as "#,##0".
        textFormat.Text = Replace(PD_PRINTIMAGE_SET.sSTRINGFORMAT, "数値枠入", "")

        If InStr(PD_PRINTIMAGE_SET.sSTRINGFORMAT, "数値枠入") <> 0 Then
            ' This only ever sets the checkbox; otherwise it keeps its designer state.
            checkFraming.Checked = True
        End If
    End Sub

End Class
