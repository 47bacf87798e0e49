''' <summary>
''' Implements a two-stage modal dialog that records delivery and license-period data. The Load
''' handler reads the expected password from the display-message XML, hides the data-entry controls,
''' and prefills them from LicensePeriod.xml under the common application-data folder. On the first
''' stage, OK compares the typed password with S_PAS; a match hides the password controls and
''' reveals the entry fields. On the second stage, OK validates the input, asks for confirmation,
''' rewrites LicensePeriod.xml, and stores the Kushizashi setting in the license XML between two
''' calls to basProtect.PF_LICENCE_FUNCTION.
''' </summary>
Public Class dSDeliveryDate

    ''' <summary>
    ''' Filled by the Load handler from the message XML, then compared against textPassword in the
    ''' OK handler.
    ''' </summary>
    Private S_PAS As String  'パスワード

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' A focused button keeps default handling, so Enter clicks it; on other controls, Enter
        ' without Alt or Ctrl moves focus instead.
        If TypeOf Me.ActiveControl Is System.Windows.Forms.Button Then
            'ボタンの場合は、規定の処理を行う
            Return MyBase.ProcessDialogKey(keyData)

        ElseIf (keyData And System.Windows.Forms.Keys.KeyCode) = System.Windows.Forms.Keys.Enter AndAlso (keyData And (System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Control)) = 0 Then

            'Enterキーが押された時は、次のコントロールにフォーカスを移す
            'Shiftキーが押されている時は、逆順にする
            Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            ' Returning True marks the key as handled, so the form's default Enter action does not
            ' fire as well.
            Return True
        End If

        '通常の処理
        Return MyBase.ProcessDialogKey(keyData)

    End Function
    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' Setting DialogResult closes a dialog shown with ShowDialog and reports Cancel to the
        ' caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        Dim sLicensePeriod As String        'ライセンス期間格納ファイル保存先

        ' The password box's visibility acts as the stage flag: once the password matches, it is
        ' hidden, so the next OK click takes the Else branch.
        If Me.textPassword.Visible = True Then
            ' No password in the message file (none is shipped) opens nothing: a blank entry would equal it.
            If S_PAS <> "" AndAlso S_PAS = Me.textPassword.Text Then
                labelDeliverydate.Visible = True
                textDeliverydate.Visible = True
                labelPeriod.Visible = True
                textPeriod.Visible = True
                labelYear.Visible = True
                Me.textDeliverydate.Focus()
                labelPassword.Visible = False
                textPassword.Visible = False
                LabelFunctionControl.Visible = True
                checkKushizashi.Visible = True
            Else
                'メッセージBOX処理
                basXML.PF_XMLMSGBOX(
                    BasConst.PD_SYSTEM_SETTING.sDspMessageXML,
                    "DspMessage",
                    Me.Name,
                    "MsgBox" & basXML.PF_XMLSTRING_INDEX("PasswordMiss"))
            End If
        Else

            ' IsDate is checked first so that the CDate conversion used when building the file
            ' cannot throw.
            If Not IsDate(Me.textDeliverydate.Text) Then
                'メッセージBOX処理
                basXML.PF_XMLMSGBOX(
                    BasConst.PD_SYSTEM_SETTING.sDspMessageXML,
                    "DspMessage",
                    Me.Name,
                    "MsgBox" & basXML.PF_XMLSTRING_INDEX("DeliverydateMiss"))
                Exit Sub
            End If

            '*** ver2　**************************************'
            If BasConst.PD_SYSTEM_SETTING.sSyskbn <> 2 Then
                ' Period is only required and validated when sSyskbn is not 2; with 2, an empty
                ' Period element is written instead.
                If Not IsNumeric(Me.textPeriod.Text) Then
                    'メッセージBOX処理
                    basXML.PF_XMLMSGBOX(
                        BasConst.PD_SYSTEM_SETTING.sDspMessageXML,
                        "DspMessage",
                        Me.Name,
                        "MsgBox" & basXML.PF_XMLSTRING_INDEX("PeriodMiss"))
                    ' Exiting without setting DialogResult keeps the dialog open so the entry can
                    ' be corrected.
                    Exit Sub
                End If
            End If
            '*** ver2 **************************************'
            '確認メッセージ
            If vbNo = basXML.PF_XMLMSGBOX(
                BasConst.PD_SYSTEM_SETTING.sDspMessageXML,
                "DspMessage",
                Me.Name,
                "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
                ' Answering No leaves every file untouched.
                Exit Sub
            End If
            'ライセンス期間格納ファイル保存先する
            sLicensePeriod = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Sytemex\LicensePeriod.xml"

            Dim enc = System.Text.Encoding.GetEncoding("utf-8")
            Dim lines(4) As String
            Dim S_OLD As String

            ' The old Kushizashi value must be read before WriteAllLines runs, because the
            ' rewritten file contains no Kushizashi element.
            S_OLD = basXML.PF_GETXMLSELECTNODESINNERTEXT(sLicensePeriod, "Root", "Kushizashi")
            lines(0) = "<?xml version=""1.0"" encoding=""utf-8""?>"
            lines(1) = "<Root>"
            ' The text is reformatted rather than copied, so a single-digit month or day comes out
            ' zero-padded; "/" is the culture's date separator.
            lines(2) = "  <Deliverydate>" & CDate(Me.textDeliverydate.Text).ToString("yyyy/MM/dd") & "</Deliverydate>"
            '*** ver2 **************************************'
            If BasConst.PD_SYSTEM_SETTING.sSyskbn = 2 Then
                lines(3) = "  <Period>" & "</Period>"
            Else
                ' CInt rounds any value IsNumeric accepted, e.g. "3.6" becomes 4 and "2.5" becomes
                ' 2 (banker's rounding).
                lines(3) = "  <Period>" & CInt(Me.textPeriod.Text).ToString() & "</Period>"
            End If
            lines(4) = "</Root>"

            ' Replaces the whole file; WriteAllLines throws if the Sytemex folder does not exist.
            System.IO.File.WriteAllLines(sLicensePeriod, lines, enc)

            '解除する
            Call basProtect.PF_LICENCE_FUNCTION()

            '*** ver2 **************************************'
            Dim sKushizashi As String

            sKushizashi = "OFF"

            'オプションチェックを外した場合「OFF」をセットする
            sKushizashi = "OFF"
            ' Checked gives "ON"; unchecked gives "OFF", unless the old value was "Test", in which
            ' case "Test" is kept.
            If checkKushizashi.Checked Then
                'チェックが入った
                sKushizashi = "ON"
            Else
                'チェックがはずれた
                If S_OLD = "Test" Then
                    '試用の場合として、今のままにする
                    sKushizashi = S_OLD
                End If
            End If

            'ライセンスデータに書き込む
            basXML.PF_SETXMLSTRING(sKushizashi, BasConst.PD_LicenseXML, "Root", "Kushizashi")

            '再暗号
            Call basProtect.PF_LICENCE_FUNCTION()
            '*** ver2 **************************************'

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If


    End Sub

    ''' <summary>
    ''' Runs before the form is shown, so the title, font, control captions and password are in
    ''' place before the user can click.
    ''' </summary>
    Private Sub dSDeliveryDate_Load(sender As Object, e As EventArgs) Handles Me.Load
        'メッセージXMLの取得

        Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(
            BasConst.PD_SYSTEM_SETTING.sDspMessageXML,
            "DspMessage",
            Me.Name,
            "Form",
            "Text")

        Font = BasConst.PD_FONT_POPUP
        Call BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, Nothing)

        ' 起動位置を決める
        StartPosition = FormStartPosition.CenterParent

        'パスワード取得
        S_PAS = basXML.PF_GETXMLSELECTNODESINNERTEXT(
            BasConst.PD_SYSTEM_SETTING.sDspMessageXML,
            "DspMessage",
            Me.Name,
            "Password")

        ' Only the password controls are visible at first; the data fields are revealed after the
        ' password matches.
        labelDeliverydate.Visible = False
        textDeliverydate.Visible = False
        labelPeriod.Visible = False
        textPeriod.Visible = False
        labelYear.Visible = False

        ' ライセンス期間格納ファイル保存先する
        Dim sLicensePeriod As String
        Dim S_KUSHI As String

        sLicensePeriod = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Sytemex\LicensePeriod.xml"
        ' Prefilling from the existing file shows the current values when the dialog is reopened.
        textDeliverydate.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(sLicensePeriod, "Root", "Deliverydate")
        textPeriod.Text = basXML.PF_GETXMLSELECTNODESINNERTEXT(sLicensePeriod, "Root", "Period")

        '納品情報　串刺し印刷機能
        LabelFunctionControl.Visible = False
        checkKushizashi.Visible = False

        S_KUSHI = basXML.PF_GETXMLSELECTNODESINNERTEXT(sLicensePeriod, "Root", "Kushizashi")

        ' When the stored value is "Test", the checkbox keeps its designer default instead of
        ' taking the system setting.
        If S_KUSHI = "Test" Then
            '試用の場合は、一旦退避する
        Else
            checkKushizashi.Checked = BasConst.PD_SYSTEM_SETTING.sKushizashi
        End If

    End Sub
End Class
