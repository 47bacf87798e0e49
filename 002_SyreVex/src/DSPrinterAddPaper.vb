' A dialog for defining a custom paper size on a named printer. The caller sets the printer name
' and starting width and height, then shows the form. The user edits the size in millimetres or
' inches, and the form keeps both text boxes formatted to match the chosen unit. A paper name that
' already exists on the printer is refused. On OK the size is scaled to a whole number and passed
' to PF_PAPERADD. The new paper name is left in CsPaperName for the caller.
Imports System.Drawing.Printing

Public Class DSPrinterAddPaper
    ''' <summary>
    ''' CsPrinterName, CsWidth and CsHeight are inputs the caller sets before the form loads.
    ''' CsPaperName is written only after PF_PAPERADD succeeds.
    ''' </summary>
    Public Property CsPrinterName As String = ""
    Public Property CsPaperName As String = ""
    Public Property CsWidth As Single = 0.0
    Public Property CsHeight As Single = 0.0

    '---------------------------------------------------------------------------------
    ' Function  : ProcessDialogKey
    ' Summary   : キー処理
    ' Arguments : (i)keyData キーコード
    ' Return    : なし
    ' Create    : 2019.04.15
    ' Update    :
    '---------------------------------------------------------------------------------
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Enter without Ctrl or Alt moves focus to the next control, and Shift+Enter moves to the
        ' previous one. Returning True stops the base class from also handling the key.
        If (keyData And Keys.KeyCode) = Keys.Return AndAlso (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then
            Me.ProcessTabKey(Not ((keyData And Keys.Shift) = Keys.Shift))
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    '---------------------------------------------------------------------------------
    ' Function  : ButtonOK_Click
    ' Summary   : OK
    ' Arguments : (i)sender  発生オブジェクト
    '             (i)e       イベント
    ' Return    : なし(Void)
    ' Create    : 2019.04.15
    ' Update    :
    '---------------------------------------------------------------------------------
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        ' Compares strings rather than numbers; this catches a zero entry because
        ' TextBox_LostFocus and the unit switch always rewrite zero as "0.0" (millimetres) or
        ' "0.00" (inches).
        If TextBoxPaperName.Text = "" Or TextBoxWidth.Text = "0.00" Or TextBoxHeight.Text = "0.00" Or
            TextBoxWidth.Text = "0.0" Or TextBoxHeight.Text = "0.0" Then
            basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonOK"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Nothing"))
        Else
            Dim lgWidth As Integer
            Dim lgHeight As Integer

            If RadioButtonYard.Checked Then
                ' Inches are scaled up and then multiplied by 2.54 so both branches give the same
                ' scale. For example, 8.50 in gives 85000, then 215900, which matches 215.9 typed
                ' in millimetre mode.
                lgWidth = (CType(TextBoxWidth.Text, Single) * 10000)
                lgHeight = (CType(TextBoxHeight.Text, Single) * 10000)
                lgWidth = lgWidth * 2.54
                lgHeight = lgHeight * 2.54
            Else
                ' Millimetres times 1000; for example, 210.0 becomes 210000, stored as an Integer.
                lgWidth = (CType(TextBoxWidth.Text, Single) * 1000)
                lgHeight = (CType(TextBoxHeight.Text, Single) * 1000)
            End If

            ' Only a positive return from PF_PAPERADD counts as success. DialogResult and
            ' CsPaperName are set before closing so the caller can read them.
            If 0 < PF_PAPERADD(CsPrinterName, TextBoxPaperName.Text, lgWidth, lgHeight) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                CsPaperName = TextBoxPaperName.Text
                Me.Close()
            Else
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonOK"), "MsgBox" & PF_XMLSTRING_INDEX("Error"))
            End If
        End If
    End Sub

    '---------------------------------------------------------------------------------
    ' Function  : ButtonCancel_Click
    ' Summary   : Cancel
    ' Arguments : (i)sender  発生オブジェクト
    '             (i)e       イベント
    ' Return    : なし(Void)
    ' Create    : 2019.04.15
    ' Update    :
    '---------------------------------------------------------------------------------
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '---------------------------------------------------------------------------------
    ' Function  : DSPrinterAddPaper_Load
    ' Summary   : フォームロード
    ' Arguments : (i)sender  発生オブジェクト
    '             (i)e       イベント
    ' Return    : なし
    ' Create    : 2019.04.15
    ' Update    :
    '---------------------------------------------------------------------------------
    Private Sub DSPrinterAddPaper_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The window title comes from the message XML entry keyed by this form's Name.
        Me.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText

        ' DB設定フォントを適用
        Me.Font = PD_FONT_POPUP

        ' XMLファイルよりDB設定フォントに編集必要なコントロールの
        If Not BasForm.PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1) Then
        End If

        ' This is set before the CheckedChanged handler is attached below, so the initial values
        ' are not run through the unit conversion.
        RadioButtonMetric.Checked = True
        ' The initial values are shown in millimetre format, so a zero size appears as "0.0".
        TextBoxWidth.Text = CsWidth.ToString("##0.0")
        TextBoxHeight.Text = CsHeight.ToString("##0.0")

        ' These handlers are attached here rather than with Handles, after the initial text and
        ' radio state are in place.
        AddHandler TextBoxWidth.KeyPress, AddressOf Me.TextBox_KeyPress
        AddHandler TextBoxHeight.KeyPress, AddressOf Me.TextBox_KeyPress
        AddHandler TextBoxWidth.LostFocus, AddressOf Me.TextBox_LostFocus
        AddHandler TextBoxHeight.LostFocus, AddressOf Me.TextBox_LostFocus
        ' Only RadioButtonMetric is wired. Any switch between the two buttons changes its Checked
        ' state, so this one handler covers both directions.
        AddHandler RadioButtonMetric.CheckedChanged, AddressOf Me.RadioButtonUnit_CheckedChanged
    End Sub

    '---------------------------------------------------------------------------------
    ' Function  : TextBox_KeyPress
    ' Summary   : テキスト入力制限
    ' Arguments : (i)sender  発生オブジェクト
    '             (i)e       イベント
    ' Return    : なし
    ' Create    : 2019.04.15
    ' Update    :
    '---------------------------------------------------------------------------------
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' PF_KEYPRESS with mode 3 decides which characters are refused. A True result discards the
        ' keystroke.
        If BasForm.PF_KEYPRESS(3, e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    '---------------------------------------------------------------------------------
    ' Function  : TextBox_LostFocus
    ' Summary   : Lostfocus処理
    ' Arguments : (i)sender  発生オブジェクト
    '             (i)e       イベント
    ' Return    : なし
    ' Create    : 2019.04.15
    ' Update    :
    '---------------------------------------------------------------------------------
    Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim objTextBox As TextBox = CType(sender, TextBox)

        ' One decimal place in millimetre mode and two in inch mode, matching the zero strings
        ' checked in ButtonOK_Click. For example, "12" becomes "12.0" or "12.00".
        If RadioButtonMetric.Checked Then
            ' VB treats a Nothing string as empty here, so an empty box takes the else branch and
            ' becomes zero.
            If objTextBox.Text <> Nothing Then
                objTextBox.Text = String.Format("{0:##0.0}", CType(objTextBox.Text, Single))
            Else
                objTextBox.Text = "0.0"
            End If
        Else
            If objTextBox.Text <> Nothing Then
                objTextBox.Text = String.Format("{0:##0.00}", CType(objTextBox.Text, Single))
            Else
                objTextBox.Text = "0.00"
            End If
        End If

        objTextBox = Nothing
    End Sub

    '---------------------------------------------------------------------------------
    ' Function  : RadioButtonUnit_CheckedChanged
    ' Summary   : RadioButton状態が変更される時
    ' Arguments : (i)sender  発生オブジェクト
    '             (i)e       イベント
    ' Return    : なし
    ' Create    : 2019.04.19
    ' Update    :
    '---------------------------------------------------------------------------------
    Private Sub RadioButtonUnit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' ヤードポンド法(in)
        If RadioButtonMetric.Checked Then
            ' Metric has just become checked, so the boxes hold inches. For example, 8.50 × 25.4
            ' gives "215.9".
            TextBoxWidth.Text = (CType(TextBoxWidth.Text, Single) * 25.4).ToString("##0.0")
            TextBoxHeight.Text = (CType(TextBoxHeight.Text, Single) * 25.4).ToString("##0.0")
        Else ' メートル法(cm)
            ' Metric has just been cleared, so the boxes hold millimetres. For example, 215.9 /
            ' 25.4 gives "8.50".
            TextBoxWidth.Text = (CType(TextBoxWidth.Text, Single) / 25.4).ToString("##0.00")
            TextBoxHeight.Text = (CType(TextBoxHeight.Text, Single) / 25.4).ToString("##0.00")
        End If
    End Sub

    '---------------------------------------------------------------------------------
    ' Function  : TextBoxPaperName_Validating
    ' Summary   : TextBox入力するとき
    ' Arguments : (i)sender  発生オブジェクト
    '             (i)e       イベント
    ' Return    : なし
    ' Create    : 2019.04.19
    ' Update    :
    '---------------------------------------------------------------------------------
    Private Sub TextBoxPaperName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBoxPaperName.Validating
        ' The check is skipped when Cancel is the active control, so the dialog can still be
        ' cancelled with a duplicate name typed in.
        If Me.ActiveControl.Name = "ButtonCancel" Then Exit Sub

        Dim objPage As New Printing.PrintDocument
        Dim objPaperSw As Printing.PaperSize
        Dim strPrinterName As String = CsPrinterName
        Dim strPaperName As String = TextBoxPaperName.Text
        Dim blFlg As Boolean

        ' Setting PrinterName makes PaperSizes list that printer's papers rather than the default
        ' printer's.
        objPage.PrinterSettings.PrinterName = strPrinterName

        For Each objPaperSw In objPage.PrinterSettings.PaperSizes
            ' This is an exact, case-sensitive string match; the loop stops at the first hit.
            If objPaperSw.PaperName = strPaperName Then
                blFlg = True
                Exit For
            End If
        Next
        objPage.Dispose()

        If blFlg Then
            MessageBox.Show("同名の用紙が存在します。" & vbNewLine & "用氏名を変更してください。", BasConst.PD_APPTITLE, MessageBoxButtons.OK)
            ' Cancelling validation keeps focus in the paper-name box until the name is unique.
            e.Cancel = True
        End If
    End Sub
End Class
