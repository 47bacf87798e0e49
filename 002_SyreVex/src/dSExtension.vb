' A dialog for the extended print settings of one print element: alignment, scale, rotation,
' character gap, the automatic fit mode with its width, line count and leading text, vertical text
' and the do-not-print flag. Shown copies the shared PD_PRINTIMAGE_SET into the controls, and OK
' builds a new PC_PRINTIMAGE_CONTEXT from them and assigns it back before closing with
' DialogResult.OK. Each radio group is read through the Tag of its checked button, and handlers
' keep the enabled state of the text boxes consistent with the chosen fit mode and alignment.
' Lengths are stored as ten times the value shown, so a stored 125 appears as "12.500". The
' fit-mode handlers are attached only at the end of Shown, while the alignment and angle handlers
' are attached in Load and so already run while Shown fills the form.
Option Strict On
Option Explicit On

Public Class dSExtension

    '   *********************************************************************************
    '       機能        : 印刷要素の拡張書式設定処理
    '
    '       返り値      : SetEzPrintStyleEx構造体
    '
    '       機能説明    : なし
    '
    '       備考        : なし
    '   *********************************************************************************

    Private sMsg As PD_XML_MSGBOX_TYPE = Nothing

    ''' <summary>
    ''' Enter without Ctrl or Alt moves focus like Tab, and Shift+Enter moves it backwards, so the
    ''' fields can be filled in with Enter.
    ''' </summary>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overloads Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' When a button has focus, Enter keeps its default handling so it still presses that
        ' button.
        If TypeOf Me.ActiveControl Is Button Then
            ' デフォルトの処理に任せる
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then
            ' Enterキーの処理を抑制
            ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            ' True marks the key as handled, so no further dialog-key processing runs for it.
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    '*-------------------------------
    '* フォームが閉じる直前のイベント
    '*-------------------------------
    Private Sub dSExtension_FormClosed1(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close, whether through OK, Cancel or the window frame, and resets the
        ' status through PS_SETSTATUS with 0 and an empty text.
        Call PS_SETSTATUS(0, "")
    End Sub

    '*-------------------------------
    '* フォームキーダウン
    '*-------------------------------
    Private Sub dSExtension_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Keys from child controls reach here only because Load sets KeyPreview.
        Call PS_FORMKEYDOWN(e, Me)
    End Sub

    '***************************************
    '       LOADイベント
    '***************************************
    Private Sub dSExtension_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lets the form's KeyDown handler see keys before the focused control does.
        Me.KeyPreview = True

        ' The caption is looked up in the display-message XML under this form's Name.
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        Me.Font = PD_FONT_POPUP

        ' If control texts or tooltips cannot be set, an error box naming the form is shown, but
        ' loading carries on with the controls as they are.
        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing) = False Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
        End If

        '------------------
        '倍率テキストボックス設定
        '------------------
        With textScaling
            ' 数字と制御文字（バックスペース）以外を拒否
            AddHandler .KeyPress, AddressOf TxtBox_KeyPress
        End With

        '------------------
        '文字間設定
        '------------------
        With textPich
            ' 数字と制御文字（バックスペース）以外を拒否
            AddHandler .KeyPress, AddressOf TxtBox_KeyPress
            ' フォーカスを失ったときに表示形式を統一する
            AddHandler .LostFocus, AddressOf TxtBox_LostFocus
        End With

        '------------------
        '文字配置
        '------------------
        ' 選択状態が変わったらラジオボタンの制御を更新する
        AddHandler radioLeft.CheckedChanged, AddressOf RdoHaichi_CheckedChanged
        ' The handler is shared by the whole group and fires both for the button being unchecked
        ' and for the one being checked, so it reads the group's state rather than the sender.
        AddHandler radioRight.CheckedChanged, AddressOf RdoHaichi_CheckedChanged
        AddHandler radioCenter.CheckedChanged, AddressOf RdoHaichi_CheckedChanged
        AddHandler radioJust.CheckedChanged, AddressOf RdoHaichi_CheckedChanged

        '------------------
        '自動設定領域幅
        '------------------
        With textWidth
            ' 数字と制御文字（バックスペース）以外を拒否
            AddHandler .KeyPress, AddressOf TxtBox_KeyPress
            ' フォーカスを失ったときに表示形式を統一する
            AddHandler .LostFocus, AddressOf TxtBox_LostFocus
        End With

        '------------------
        '折り返し時の行数（テキストの行数とは関係ない）
        '------------------
        With textLines
            ' 数字と制御文字（バックスペース）以外を拒否
            AddHandler .KeyPress, AddressOf TxtBox_KeyPress
            ' フォーカスを失ったときに表示形式を統一する
            AddHandler .LostFocus, AddressOf TxtBox_LostFocus
        End With

        '------------------
        '回転ラジオボタン
        '------------------
        AddHandler radioAngle0.CheckedChanged, AddressOf RdoAngle_CheckedChanged
        ' Attached in Load, so when Shown restores the angle this already sets labelWidth to
        ' match.
        AddHandler radioAngle90.CheckedChanged, AddressOf RdoAngle_CheckedChanged
        AddHandler radioAngle180.CheckedChanged, AddressOf RdoAngle_CheckedChanged
        AddHandler radioAngle270.CheckedChanged, AddressOf RdoAngle_CheckedChanged

    End Sub

    ' テキストボックスにキー入力があった場合の処理
    Private Sub TxtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' A True result from PF_KEYPRESS sets Handled, which drops the character before it reaches
        ' the box.
        e.Handled = PF_KEYPRESS(PD_TYPECHECK.DEC_NO, e.KeyChar)
    End Sub

    ' テキストボックスがフォーカスを失った場合の処理
    Private Sub TxtBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An empty box stays empty so that OK can treat it as "not specified".
        If CType(sender, TextBox).Text <> vbNullString Then
            ' Non-numeric text becomes 0, shown as "0.000"; for example "12.5" becomes "12.500",
            ' and "1234.5" keeps all its digits as "1234.500".
            CType(sender, TextBox).Text = String.Format("{0:##0.000}", If(IsNumeric(CType(sender, TextBox).Text), CDbl(CType(sender, TextBox).Text), 0))
        End If
    End Sub

    '********************************************
    '       ＯＫボタンイベント
    '********************************************
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        Dim iloop As Integer = 0
        ' sRdoTag is reused by all three group loops. It is reset before the angle loop only. A
        ' group with no checked button otherwise keeps the tag found in the group before it.
        Dim sRdoTag As Integer = 0

        ' Built fresh rather than copied from PD_PRINTIMAGE_SET, so only the fields assigned below
        ' carry values from this dialog.
        Dim sPRINTIMAGE As New PC_PRINTIMAGE_CONTEXT
        ' An empty scale keeps the dialog open with the cursor in that box, shows no message and
        ' leaves PD_PRINTIMAGE_SET unchanged.
        If textScaling.Text = vbNullString Then
            textScaling.Focus()
            Return
        End If
        ' A scale of "150" is stored as 150; no ×10 step applies here.
        sPRINTIMAGE.sSCALING = CInt(textScaling.Text)
        If textPich.Text <> vbNullString Then
            ' A gap of "1.250" is stored as 12.5, which Shown turns back into "1.250".
            sPRINTIMAGE.sCHARGAP = CSng(textPich.Text) * 10
        Else
            sPRINTIMAGE.sCHARGAP = 0
        End If

        '文字配置
        For iloop = 0 To groupAlign.Controls.Count - 1
            ' Takes the Tag of the first checked RadioButton and skips any other control type; if
            ' none is checked the tag stays 0.
            If TypeOf groupAlign.Controls.Item(iloop) Is RadioButton Then
                If CType(groupAlign.Controls.Item(iloop), RadioButton).Checked = True Then
                    sRdoTag = CInt(CType(groupAlign.Controls.Item(iloop), RadioButton).Tag)
                    Exit For
                End If
            End If
        Next
        ' Tags 0 to 3 follow the order Left, Right, Center, Justified; another tag leaves
        ' sALIGNMENT as New set it.
        Select Case sRdoTag
            Case 0
                sPRINTIMAGE.sALIGNMENT = VP.ALIGN.Left  '左
            Case 1
                sPRINTIMAGE.sALIGNMENT = VP.ALIGN.Right  '右
            Case 2
                sPRINTIMAGE.sALIGNMENT = VP.ALIGN.Center  '中央
            Case 3
                ' 3 is the value for justified that Shown and RdoHaichi also test.
                sPRINTIMAGE.sALIGNMENT = 3  '均等
        End Select

        '回転
        sRdoTag = -1
        ' With -1, a group that has no checked button reaches Case Else instead of being read as
        ' 0°.
        For iloop = 0 To groupAngle.Controls.Count - 1
            If TypeOf groupAngle.Controls.Item(iloop) Is RadioButton Then
                If CType(groupAngle.Controls.Item(iloop), RadioButton).Checked = True Then
                    sRdoTag = CInt(CType(groupAngle.Controls.Item(iloop), RadioButton).Tag)
                    Exit For
                End If
            End If
        Next
        Select Case sRdoTag
            Case 0
                sPRINTIMAGE.sANGLE = 0   '0°
            Case 1
                sPRINTIMAGE.sANGLE = 90    '90°
            Case 2
                sPRINTIMAGE.sANGLE = 180   '180°
            Case 3
                sPRINTIMAGE.sANGLE = 270   '270°
            Case Else
                ' Shown unchecks every angle button when the stored angle is not 0, 90, 180 or
                ' 270, so that angle is kept here; for example a stored 45 stays 45.
                sPRINTIMAGE.sANGLE = PD_PRINTIMAGE_SET.sANGLE
        End Select

        '自動調整
        For iloop = 0 To groupAutoSet.Controls.Count - 1
            If TypeOf groupAutoSet.Controls.Item(iloop) Is RadioButton Then
                If CType(groupAutoSet.Controls.Item(iloop), RadioButton).Checked = True Then
                    sRdoTag = CInt(CType(groupAutoSet.Controls.Item(iloop), RadioButton).Tag)
                    Exit For
                End If
            End If
        Next
        Select Case sRdoTag
            Case 0
                sPRINTIMAGE.sAUTOSET = VP.OPSET.Nomal  'なし
            Case 1
                sPRINTIMAGE.sAUTOSET = VP.OPSET.Scaling  '縮小
            Case 2
                sPRINTIMAGE.sAUTOSET = VP.OPSET.LineFeed  '折り返し
        End Select

        '自動調整時の領域幅
        If textWidth.Text = vbNullString Then    '領域幅指定なし
            ' 0 means no width, and the fit-mode check below rejects that for Scaling and
            ' LineFeed.
            sPRINTIMAGE.sAUTOWIDTH = 0
        Else
            ' "12.000" is stored as 120.
            sPRINTIMAGE.sAUTOWIDTH = CSng(textWidth.Text) * 10
        End If

        '折り返し時の行数
        If textLines.Text = vbNullString Then    '行数指定なし
            sPRINTIMAGE.sAUTOLINES = 0
        Else
            ' The line count uses the same ×10 scale; "3.000" is stored as 30, which Shown shows
            ' again as "3.000".
            sPRINTIMAGE.sAUTOLINES = CSng(textLines.Text) * 10
        End If

        '折り返し時の行頭文字
        If textBegin.Text = vbNullString Then
            sPRINTIMAGE.sAUTOBEGIN = ""
        Else
            sPRINTIMAGE.sAUTOBEGIN = textBegin.Text
        End If

        '自動設定領域幅指定されてないのに縮小を選択した
        If sPRINTIMAGE.sAUTOSET <> VP.OPSET.Nomal Then
            ' Any fit mode other than Nomal needs a width, so the cursor moves to the width box
            ' and the dialog stays open without saving.
            If sPRINTIMAGE.sAUTOWIDTH = 0 Then
                textWidth.Focus()
                Return
            End If
            ' Wrapping is always left-aligned, the same rule that RdoAuto applies by checking Left
            ' and disabling the other alignment buttons.
            If sPRINTIMAGE.sAUTOSET = VP.OPSET.LineFeed And sPRINTIMAGE.sALIGNMENT <> VP.ALIGN.Left Then
                sPRINTIMAGE.sALIGNMENT = VP.ALIGN.Left
            End If
        End If

        '文字列方向
        If radioVertical.Checked = True Then
            '縦書きを選択していた
            sPRINTIMAGE.sFONT = New System.Drawing.Font("@" & PD_FONT_PRINT.Name, PD_FONT_PRINT.SizeInPoints)
        Else
            ' Horizontal text is stored as no font at all; the vertical branch prefixes the print
            ' font name with "@", which makes System.Drawing set GdiVerticalFont, and Shown checks
            ' that flag.
            sPRINTIMAGE.sFONT = Nothing
        End If

        '印刷しない
        sPRINTIMAGE.sTRANSPARENT = checkTransparent.Checked

        ' The result is handed back through PD_PRINTIMAGE_SET. Cancel and the early returns above
        ' leave it unchanged.
        PD_PRINTIMAGE_SET = sPRINTIMAGE

        ' Reached only after every check above has passed and PD_PRINTIMAGE_SET has been replaced.
        Me.DialogResult = DialogResult.OK
        Me.Close()
        Exit Sub
    End Sub

    '********************************************
    '       自動調整ラジオボタンイベント
    '********************************************
    Private Sub RdoAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Also fires for the button that lost its check, so returning early here makes the body
        ' run once per change.
        If CType(sender, RadioButton).Checked = False Then Exit Sub
        Dim sRdoTag As Integer = 0

        ' Reads the checked button of the group instead of the sender; Tags 0, 1 and 2 mean none,
        ' Scaling and LineFeed.
        For P_i = 0 To groupAutoSet.Controls.Count - 1
            If TypeOf groupAutoSet.Controls.Item(P_i) Is RadioButton Then
                If CType(groupAutoSet.Controls.Item(P_i), RadioButton).Checked = True Then
                    sRdoTag = CInt(CType(groupAutoSet.Controls.Item(P_i), RadioButton).Tag)
                    Exit For
                End If
            End If
        Next
        Select Case sRdoTag
            Case 0  '設定しない
                ' Clearing the boxes makes OK store a width and line count of 0 and an empty
                ' leading text.
                textWidth.Text = vbNullString
                textWidth.Enabled = False
                textWidth.BackColor = SystemColors.Control

                textLines.Text = vbNullString
                textLines.Enabled = False
                textLines.BackColor = SystemColors.Control

                textBegin.Text = vbNullString
                textBegin.Enabled = False
                textBegin.BackColor = SystemColors.Control

                textPich.Enabled = True
                textPich.BackColor = Color.White
                radioRight.Enabled = True
                radioCenter.Enabled = True
                radioJust.Enabled = True

            Case 1  '縮小
                textWidth.Enabled = True
                textWidth.BackColor = Color.White

                textLines.Text = vbNullString
                textLines.Enabled = False
                textLines.BackColor = SystemColors.Control

                textBegin.Text = vbNullString
                textBegin.Enabled = False
                textBegin.BackColor = SystemColors.Control

                ' Scaling fixes the character gap at 0 and locks the box, so OK stores 0.
                textPich.Text = "0.000"
                textPich.Enabled = False
                textPich.BackColor = SystemColors.Control

                radioRight.Enabled = True
                radioCenter.Enabled = True
                radioJust.Enabled = True

                ' Shown on each switch to Scaling made after the form has appeared, because this
                ' handler is attached only at the end of Shown.
                MessageBox.Show("拡大縮小設定をした場合、領域幅は必ず指定してください。", PD_APPTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Case 2  '折り返し
                textWidth.Enabled = True
                textWidth.BackColor = Color.White
                textLines.Enabled = True
                textLines.BackColor = Color.White
                textBegin.Enabled = True
                textBegin.BackColor = Color.White

                ' Checking Left fires RdoHaichi, which takes its Case Else and enables the gap box
                ' before the other alignment buttons are disabled.
                radioLeft.Checked = True
                textPich.Enabled = True
                textPich.BackColor = Color.White
                radioRight.Enabled = False
                radioCenter.Enabled = False
                radioJust.Enabled = False

                MessageBox.Show("折り返し設定をした場合、文字の配置が左に固定されます。" & vbNewLine & "領域幅も必ず指定してください。", PD_APPTITLE, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Select
    End Sub

    ' 文字配置が変わった時に見なおしする
    Private Sub RdoHaichi_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' There is no early exit for the button that lost its check, so this runs twice per
        ' change, and both runs read the same group state.
        Dim sRdoTag As Integer = 0

        For P_i = 0 To groupAlign.Controls.Count - 1
            If TypeOf groupAlign.Controls.Item(P_i) Is RadioButton Then
                If CType(groupAlign.Controls.Item(P_i), RadioButton).Checked = True Then
                    sRdoTag = CInt(CType(groupAlign.Controls.Item(P_i), RadioButton).Tag)
                    Exit For
                End If
            End If
        Next
        Select Case sRdoTag
            ' Right and center cannot be combined with wrapping, so LineFeed falls back to Nomal,
            ' which fires RdoAuto and clears the fit boxes.
            Case 1, 2    '右、中央
                If radioAutoSet2.Checked = True Then
                    radioAutoSet0.Checked = True
                End If
                ' Under Scaling the gap stays locked at 0.
                If radioAutoSet1.Checked = False Then textPich.Enabled = True
            Case 3  '均等
                textPich.Enabled = False
                textPich.Text = "0.000"
                ' Justified text is spread across the width, so the width box is opened even when
                ' no fit mode is selected; Shown does the same for a stored alignment of 3.
                If textWidth.Enabled = False Then   '以前と状態が逆なら
                    textWidth.BackColor = Color.White
                    textWidth.Enabled = True
                End If
                If radioAutoSet2.Checked = True Then
                    radioAutoSet0.Checked = True
                End If
            Case Else
                ' Left, or a group with no checked button, leaves the gap box editable.
                textPich.Enabled = True
        End Select
    End Sub

    ' 回転が変わったときに表示を切り替える
    Private Sub RdoAngle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iloop As Integer = 0
        Dim sRdoTag As Integer = 0

        With groupAngle.Controls
            '回転
            For iloop = 0 To .Count - 1
                If TypeOf .Item(iloop) Is RadioButton Then
                    If CType(.Item(iloop), RadioButton).Checked = True Then
                        sRdoTag = CInt(CType(.Item(iloop), RadioButton).Tag)
                        Exit For
                    End If
                End If
            Next
        End With

        ' At 90° or 270° the width is measured along the other axis, so the label changes to the
        ' XML "Height" text, matching Shown, which uses sRECTHEIGHT for those angles.
        Select Case sRdoTag
            Case 1, 3   '90度,270度
                labelWidth.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelWidth"), "Text" & PF_XMLSTRING_INDEX("Height"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Case Else  '0度,180度
                labelWidth.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelWidth"), "Text" & PF_XMLSTRING_INDEX("Width"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Select
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' Cancel closes without touching PD_PRINTIMAGE_SET.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    '均等の場合、文字間隔は常に0
    Private Sub radioJust_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioJust.CheckedChanged
        ' When Shown restores a justified alignment this runs before the stored gap is written
        ' further down Shown, so a stored gap of 0 or more replaces "0.000".
        If radioJust.Checked = True Then textPich.Text = "0.000"
    End Sub

    '*-------------------------------
    '* フォーム表示時の処理
    '*-------------------------------
    Private Sub dSExtension_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        '------------------
        '文字配置
        '------------------
        Select Case PD_PRINTIMAGE_SET.sALIGNMENT
            ' The alignment handler fires here, while the fit-mode radios still have their
            ' designer state.
            Case VP.ALIGN.Left  'Left
                radioLeft.Checked = True
            Case VP.ALIGN.Right  'Right
                radioRight.Checked = True
            Case VP.ALIGN.Center  'Center
                radioCenter.Checked = True
            Case 3  'Just
                radioJust.Checked = True
            Case Else
                ' With no button checked, OK reads tag 0 and saves Left.
                radioLeft.Checked = False
                radioRight.Checked = False
                radioCenter.Checked = False
                radioJust.Checked = False
        End Select

        '------------------
        '拡大率
        '------------------
        If Not (PD_PRINTIMAGE_SET.sSCALING = -1) Then
            ' A stored -1 leaves the box as it is, and 0 is shown as 100.
            If PD_PRINTIMAGE_SET.sSCALING = 0 Then
                textScaling.Text = "100"
            Else
                textScaling.Text = PD_PRINTIMAGE_SET.sSCALING.ToString
            End If
        End If

        '------------------
        '回転
        '------------------
        Select Case PD_PRINTIMAGE_SET.sANGLE
            ' The angle handler fires here and sets labelWidth for the restored angle.
            Case 0
                radioAngle0.Checked = True
            Case 90
                radioAngle90.Checked = True
            Case 180
                radioAngle180.Checked = True
            Case 270
                radioAngle270.Checked = True
            Case Else
                ' With no angle checked, OK keeps the stored angle.
                radioAngle0.Checked = False
                radioAngle90.Checked = False
                radioAngle180.Checked = False
                radioAngle270.Checked = False
        End Select

        '------------------
        '文字の間隔
        '------------------
        If PD_PRINTIMAGE_SET.sCHARGAP >= 0 Then
            ' A stored 12.5 is shown as "1.250"; a negative value leaves the box unchanged.
            textPich.Text = String.Format("{0:0.000}", (PD_PRINTIMAGE_SET.sCHARGAP * 0.1))
        End If

        '------------------
        '自動設定
        '------------------
        Select Case PD_PRINTIMAGE_SET.sAUTOSET
            Case VP.OPSET.Nomal  'なし
                ' RdoAuto is not attached yet, so none of its messages or side effects happen
                ' while the mode is restored.
                radioAutoSet0.Checked = True
            Case VP.OPSET.Scaling  '縮小
                radioAutoSet1.Checked = True
            Case VP.OPSET.LineFeed  '折り返し
                radioAutoSet2.Checked = True
            Case Else
                ' With no mode checked, OK reads whatever tag the angle loop left and maps it to a
                ' fit mode.
                radioAutoSet0.Checked = False
                radioAutoSet1.Checked = False
                radioAutoSet2.Checked = False
        End Select

        '------------------
        '自動設定にあわせて入力ボックスの可否を設定
        '------------------
        Select Case PD_PRINTIMAGE_SET.sAUTOSET
            ' Repeats RdoAuto's enabling rules by hand, because that handler is not attached yet.
            Case VP.OPSET.Nomal
                textWidth.Text = vbNullString
                textWidth.Enabled = False
                textWidth.BackColor = SystemColors.Control

                textLines.Text = vbNullString
                textLines.Enabled = False
                textLines.BackColor = SystemColors.Control

                textBegin.Text = vbNullString
                textBegin.Enabled = False
                textBegin.BackColor = SystemColors.Control
            Case VP.OPSET.Scaling
                textWidth.Enabled = True
                textWidth.BackColor = Color.White

                textLines.Text = vbNullString
                textLines.Enabled = False
                textLines.BackColor = SystemColors.Control

                textBegin.Text = vbNullString
                textBegin.Enabled = False
                textBegin.BackColor = SystemColors.Control
            Case VP.OPSET.LineFeed
                textWidth.Enabled = True
                textWidth.BackColor = Color.White
                textLines.Enabled = True
                textLines.BackColor = Color.White
                textBegin.Enabled = True
                textBegin.BackColor = Color.White
        End Select

        '------------------
        '自動設定領域幅 - 自動設定時のみ対応（折り返し、最大幅に合わせたセンタリング等）
        '------------------
        If PD_PRINTIMAGE_SET.sAUTOWIDTH > 0 Then
            ' A stored 120 is shown as "12.000"; 0 or less leaves the box as the mode handling
            ' above set it.
            textWidth.Text = String.Format("{0:0.000}", (PD_PRINTIMAGE_SET.sAUTOWIDTH * 0.1))
        End If
        ' Justified alignment needs the width whatever the fit mode, so the box is opened again
        ' even after Nomal disabled it above.
        If PD_PRINTIMAGE_SET.sALIGNMENT = 3 Then    '均等のみ、自動設定で見えないが領域幅内で均等配置
            textWidth.Enabled = True
            textWidth.BackColor = Color.White
            If PD_PRINTIMAGE_SET.sAUTOWIDTH > 0 Then
                textWidth.Text = String.Format("{0:0.000}", (PD_PRINTIMAGE_SET.sAUTOWIDTH * 0.1))
            Else
                ' Without a stored width, the element's box size along the text direction is
                ' offered; for example at 90° with sRECTHEIGHT 300 the box shows "30.000".
                Select Case PD_PRINTIMAGE_SET.sANGLE
                    Case 0, 180
                        If PD_PRINTIMAGE_SET.sRECTWIDTH > 0 Then
                            textWidth.Text = String.Format("{0:0.000}", (PD_PRINTIMAGE_SET.sRECTWIDTH * 0.1))
                        End If
                    Case Else
                        If PD_PRINTIMAGE_SET.sRECTHEIGHT > 0 Then
                            textWidth.Text = String.Format("{0:0.000}", (PD_PRINTIMAGE_SET.sRECTHEIGHT * 0.1))
                        End If
                End Select
            End If
        End If

        '------------------
        '折り返した場合の行数
        '------------------
        If PD_PRINTIMAGE_SET.sAUTOLINES > 0 Then
            ' A stored 30 is shown as "3.000", matching the ×10 that OK applies.
            textLines.Text = String.Format("{0:0.000}", (PD_PRINTIMAGE_SET.sAUTOLINES * 0.1))
        End If

        '------------------
        '折り返した場合の行頭文字
        '------------------
        If PD_PRINTIMAGE_SET.sAUTOBEGIN <> "" Then
            ' Under Nomal or Scaling the box was disabled above but still shows any stored text,
            ' and OK saves it back unchanged.
            textBegin.Text = PD_PRINTIMAGE_SET.sAUTOBEGIN
        End If

        '------------------
        '文字の方向
        '------------------
        If Not PD_PRINTIMAGE_SET.sFONT Is Nothing Then
            ' GdiVerticalFont is true for a font whose name was given with the "@" prefix that OK
            ' adds for vertical text.
            If PD_PRINTIMAGE_SET.sFONT.GdiVerticalFont = True Then
                radioVertical.Checked = True
            Else
                radioHorizontal.Checked = True
            End If
        Else
            ' No stored font means horizontal, the reverse of what OK does.
            radioHorizontal.Checked = True
        End If

        '------------------
        '印刷しない
        '------------------
        checkTransparent.Checked = PD_PRINTIMAGE_SET.sTRANSPARENT

        '自動設定変更時のイベント登録（表示初期処理で実行しないようにShown後に登録）
        AddHandler radioAutoSet0.CheckedChanged, AddressOf RdoAuto_CheckedChanged
        AddHandler radioAutoSet1.CheckedChanged, AddressOf RdoAuto_CheckedChanged
        AddHandler radioAutoSet2.CheckedChanged, AddressOf RdoAuto_CheckedChanged
    End Sub
End Class
