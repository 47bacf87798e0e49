' A dialog that edits the image print settings held in the shared PD_PRINTIMAGE_SET. Load copies
' those settings into the layout and angle radio buttons, the size text boxes and the two check
' boxes. OK reads the controls back, checks that a size is given when the layout is not 原寸, and
' builds a new context that replaces PD_PRINTIMAGE_SET in one assignment. Sizes are shown at one
' tenth of their stored value and saved as the entry times ten. Enter moves focus like Tab.
Option Explicit On

Imports System.ComponentModel

Public Class dSImage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On a focused button every key gets the default handling, so Enter still clicks it. Elsewhere
    ''' a plain Enter (no Ctrl or Alt) moves focus, and returning True consumes the key.
    ''' </summary>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If TypeOf Me.ActiveControl Is Button Then
            'SHIFT+TAB,TABキーの制御
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf (keyData And Keys.KeyCode) = Keys.Enter And (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
            'Enterキーの制御
            Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    'OKボタン
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        Dim lIndex As Integer
        Dim lStatus As Integer = 0
        ' Fields this method does not assign keep the values a new context starts with; they are
        ' not copied from the old settings.
        Dim clSetImage As New BasConst.PC_PRINTIMAGE_CONTEXT

        'ラヂオボタンの判定
        'Aling
        For lIndex = 0 To gruopLayout.Controls.Count - 1
            If TypeOf gruopLayout.Controls(lIndex) Is RadioButton Then
                If CType(gruopLayout.Controls(lIndex), RadioButton).Checked Then
                    lStatus = CType(CType(gruopLayout.Controls(lIndex), RadioButton).Tag, Integer)
                    Exit For
                End If
            End If
        Next

        ' Tag 0, 1 and 2 map to alignment 4, 5 and 6. Any other tag leaves sALIGNMENT at its
        ' initial value. Alignment 4 is the 原寸 layout used by the size check below and by Load.
        Select Case lStatus
            Case 0
                clSetImage.sALIGNMENT = 4
            Case 1
                clSetImage.sALIGNMENT = 5
            Case 2
                clSetImage.sALIGNMENT = 6
        End Select

        'Angle
        lStatus = -1
        For lIndex = 0 To gruopAngle.Controls.Count - 1
            If TypeOf gruopAngle.Controls(lIndex) Is RadioButton Then
                If CType(gruopAngle.Controls(lIndex), RadioButton).Checked Then
                    lStatus = CType(CType(gruopAngle.Controls(lIndex), RadioButton).Tag, Integer)
                    Exit For
                End If
            End If
        Next
        ' lStatus is reset before the angle loop. It stays -1 when no angle button is checked.
        Select Case lStatus
            Case 0
                clSetImage.sANGLE = 0
            Case 1
                clSetImage.sANGLE = 90
            Case 2
                clSetImage.sANGLE = 180
            Case 3
                clSetImage.sANGLE = 270
            ' No checked angle button, or a tag outside 0 to 3, keeps the angle already stored.
            Case Else
                clSetImage.sANGLE = PD_PRINTIMAGE_SET.sANGLE
        End Select

        '幅
        If textWidth.Text = vbNullString Then
            ' An empty box gives 0, which the check below treats as "not given".
            clSetImage.sRECTWIDTH = 0
        Else
            ' Entries are one tenth of the stored unit. For example, "12.500" is stored as 125.
            clSetImage.sRECTWIDTH = CSng(textWidth.Text) * 10
        End If
        '高さ
        If textHeight.Text = vbNullString Then
            clSetImage.sRECTHEIGHT = 0
        Else
            clSetImage.sRECTHEIGHT = CSng(textHeight.Text) * 10
        End If

        '指定方法＝原寸のときはサイズ不要だが、
        '指定方法≠原寸のときは幅・高さ必須にしたい
        If clSetImage.sALIGNMENT <> 4 Then
            If clSetImage.sRECTWIDTH = 0 Then
                MsgBox("原寸以外を選んだ場合、横サイズは必ず指定してください。", vbInformation)
                textWidth.Focus()
                Return
            End If

            If clSetImage.sRECTHEIGHT = 0 Then
                MsgBox("原寸以外を選んだ場合、縦サイズは必ず指定してください。", vbInformation)
                textHeight.Focus()
                Return
            End If
        End If

        '印刷時非表示
        Select Case PD_PRINTIMAGE_SET.sDATATYPE
            Case 11
                If checkPrintOff.Checked = True Then
                    clSetImage.sDATATYPE = 12
                Else
                    clSetImage.sDATATYPE = 11
                End If

            Case 12
                If checkPrintOff.Checked = False Then
                    clSetImage.sDATATYPE = 11
                Else
                    clSetImage.sDATATYPE = 12
                End If

            Case Else

                clSetImage.sDATATYPE = PD_PRINTIMAGE_SET.sDATATYPE
        End Select

        '透過
        If CheckTransparent.Checked = True Then
            ' Only a checked transparency box stores 1; unchecked stores 0.
            clSetImage.sAUTOSET = 1
        Else
            clSetImage.sAUTOSET = 0
        End If

        'その他を更新する
        clSetImage.sIMAGEHEIGHT = PD_PRINTIMAGE_SET.sIMAGEHEIGHT
        clSetImage.sIMAGEWIDTH = PD_PRINTIMAGE_SET.sIMAGEWIDTH

        ' The shared settings are replaced only after all validation has passed.
        PD_PRINTIMAGE_SET = clSetImage

        ' Callers using ShowDialog see OK only on this path.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    'キャンセルボタン
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' Cancel never writes PD_PRINTIMAGE_SET, so the previous settings stay in force.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '終了処理
    Private Sub dSIMAGE_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This runs on every close, after both OK and Cancel.
        Call PS_SETSTATUS(0, "")
    End Sub

    'キーリリース
    Private Sub dSIMAGE_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' This receives keys before the focused control because Load sets KeyPreview.
        Call PS_FORMKEYDOWN(e, Me)
    End Sub

    'キープレス
    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' This handler and the LostFocus one are attached in Load rather than by Handles. Setting
        ' Handled to True drops the typed character.
        e.Handled = PF_KEYPRESS(PD_TYPECHECK.DEC_NO, e.KeyChar)
    End Sub

    'フォーカスが外れた場合
    Private Sub txtBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If CType(sender, TextBox).Text <> vbNullString Then
            ' Text is normalised to three decimals; for example, "12.5" becomes "12.500" and
            ' non-numeric text becomes "0.000". Empty text is left empty so OK reads it as 0.
            CType(sender, TextBox).Text = String.Format("{0:##0.000}", If(IsNumeric(CType(sender, TextBox).Text), CDbl(CType(sender, TextBox).Text), 0))
        End If
    End Sub

    'ロード時処理
    Private Sub dSIMAGE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ctlObject As Control
        Dim NodeList As System.Xml.XmlNodeList
        Dim xElement As System.Xml.XmlElement
        Dim i As Integer
        Dim ii As Integer

        ' This lets the form's KeyDown handler see keys first.
        KeyPreview = True

        '画面の項目名を取得する
        Me.Text = basXML.PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, _
                                     "DspMessage", _
                                     Me.Name, _
                                     "Form", _
                                     "Text", _
                                     Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '画面項目へフォントを設定
        Me.Font = PD_FONT_POPUP

        '画面の項目名を取得する(ポップアップレベル)
        Try
            ' Only direct children of the form are visited here. Entries are looked up by form and
            ' control name. A ComboBoxList entry requires the control to be a ComboBox and each
            ' item to carry an Index attribute.
            For Each ctlObject In Me.Controls
                'コントロールの設定値を項目別に設定
                NodeList = basXML.PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, _
                                                          "DspMessage", _
                                                          Me.Name, _
                                                          "Control", _
                                                          "Item" & basXML.PF_XMLSTRING_INDEX(ctlObject.Name), _
                                                          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                If NodeList.Count > 0 Then
                    For i = 0 To NodeList(0).ChildNodes.Count - 1
                        Select Case NodeList(0).ChildNodes(i).Name
                            Case "Text"
                                ctlObject.Text = NodeList(0).ChildNodes(i).InnerText
                            Case "ToolTip"
                                ToolTip1.SetToolTip(ctlObject, NodeList(0).ChildNodes(i).InnerText)
                            Case "ComboBoxList"
                                For ii = 0 To NodeList(0).ChildNodes(i).ChildNodes.Count - 1
                                    xElement = CType(NodeList(0).ChildNodes(i).ChildNodes(ii), System.Xml.XmlElement)
                                    'リスト名を設定
                                    CType(ctlObject, ComboBox).Items.Add(New CL_COMBOCOLUMN(CInt(xElement.GetAttribute("Index")), _
                                                                           NodeList(0).ChildNodes(i).ChildNodes(ii).InnerText))
                                Next
                        End Select
                    Next
                End If
            Next
        Catch ex As Exception
            ' Any failure shows the message and skips the remaining controls, but Load still goes
            ' on to fill in the values.
            MsgBox(Err.Description)
        End Try

        '値を設定する
        '幅
        With textHeight
            ' Both size boxes share the same numeric filter and formatter.
            AddHandler .KeyPress, AddressOf Me.txtBox_KeyPress
            AddHandler .LostFocus, AddressOf Me.txtBox_LostFocus
        End With
        With textWidth
            AddHandler .KeyPress, AddressOf Me.txtBox_KeyPress
            AddHandler .LostFocus, AddressOf Me.txtBox_LostFocus
        End With

        'Aling
        Select Case PD_PRINTIMAGE_SET.sALIGNMENT
            ' 原寸 needs no size, so the boxes start disabled. Checking radioLayout0 also raises its
            ' CheckedChanged handler, which leaves them disabled.
            Case 4
                radioLayout0.Checked = True
                textHeight.Enabled = False
                textWidth.Enabled = False
            Case 5
                radioLayout1.Checked = True
            Case 6
                radioLayout2.Checked = True
            ' With all layout buttons cleared, OK finds none checked and falls back to alignment
            ' 4.
            Case Else
                radioLayout0.Checked = False
                radioLayout1.Checked = False
                radioLayout2.Checked = False
        End Select

        'Angle
        Select Case PD_PRINTIMAGE_SET.sANGLE
            Case 0
                radioAngle0.Checked = True
            Case 90
                radioAngle90.Checked = True
            Case 180
                radioAngle180.Checked = True
            Case 270
                radioAngle270.Checked = True
            ' With all angle buttons cleared, OK keeps the stored angle.
            Case Else
                radioAngle0.Checked = False
                radioAngle90.Checked = False
                radioAngle180.Checked = False
                radioAngle270.Checked = False
        End Select

        'sIMAGEHEIGTとsRECTHEIGTの二つがあるため,分岐する
        If PD_PRINTIMAGE_SET.sALIGNMENT = 4 Then
            '原寸の場合
            If PD_PRINTIMAGE_SET.sIMAGEHEIGHT <> -1 Then
                ' In 原寸 mode the boxes show the image's own size, and -1 leaves a box empty. For
                ' example, 125 shows as "12.500". OK later saves whatever these boxes hold as the
                ' rectangle size.
                textHeight.Text = String.Format("{0:##0.000}", CDbl(PD_PRINTIMAGE_SET.sIMAGEHEIGHT * 0.1))
            End If
            If PD_PRINTIMAGE_SET.sIMAGEWIDTH <> -1 Then
                textWidth.Text = String.Format("{0:##0.000}", CDbl(PD_PRINTIMAGE_SET.sIMAGEWIDTH * 0.1))
            End If
        Else
            '原寸ではない場合
            If PD_PRINTIMAGE_SET.sRECTHEIGHT <> -1 Then
                textHeight.Text = String.Format("{0:##0.000}", CDbl(PD_PRINTIMAGE_SET.sRECTHEIGHT * 0.1))
            End If
            If PD_PRINTIMAGE_SET.sRECTWIDTH <> -1 Then
                textWidth.Text = String.Format("{0:##0.000}", CDbl(PD_PRINTIMAGE_SET.sRECTWIDTH * 0.1))
            End If
        End If

        '印刷時非表示
        Select Case PD_PRINTIMAGE_SET.sDATATYPE
            ' Only types 11 and 12 offer the print-off option; the checked state reflects which of
            ' the two is current.
            Case 11
                checkPrintOff.Enabled = True
                checkPrintOff.Checked = False
            Case 12
                checkPrintOff.Enabled = True
                checkPrintOff.Checked = True
            Case Else
                checkPrintOff.Visible = False
                checkPrintOff.Checked = False
        End Select

        '透過設定
        If 1 = PD_PRINTIMAGE_SET.sAUTOSET Then
            CheckTransparent.Checked = True
        Else
            CheckTransparent.Checked = False
        End If

    End Sub

    '表示方式の切り替えを行う
    Private Sub radioLayout_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioLayout0.CheckedChanged
        ' Only radioLayout0 is wired, but selecting another button in the group clears
        ' radioLayout0 and raises this event too. So the handler runs on every layout change.
        Dim rdoButton As RadioButton
        Dim blnChangeStatus As Boolean = False

        ' Each child of the group is cast to RadioButton. The size boxes are enabled exactly when
        ' a button other than radioLayout0 is checked.
        For Each rdoButton In gruopLayout.Controls
            If rdoButton.Checked Then
                If rdoButton.Name <> "radioLayout0" Then
                    blnChangeStatus = True
                    Exit For
                End If
            End If
        Next
        textHeight.Enabled = blnChangeStatus
        textWidth.Enabled = blnChangeStatus
    End Sub

End Class
