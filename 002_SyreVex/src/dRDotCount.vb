' Counts the non-white pixels of the shared bitmap PD_BMPDOT and turns that count into an ink cost
' per sheet. Load fills the captions from the message XML and reads the total shot count into
' D_DotTotal. The count runs when focus reaches buttonRet and pumps messages, so a click on that
' same button can set D_Cancel and stop it. After a finished count the ink and total boxes appear,
' and validating either one calls S_COST with D_DotCount and D_DotTotal, while Enter moves focus
' like Tab between fields.
Imports System.Threading

Public Class dRDotCount
    Public Property CSP_PRN_DPIX() As Integer = 300
    Public Property CSP_PRN_DPIY() As Integer = 300
    ''' <summary>
    ''' Set by buttonRet_Click and polled inside the counting loops; the loops only see a click
    ''' because Application.DoEvents lets the click run in the middle of a count.
    ''' </summary>
    Private D_Cancel As Boolean = False
    ''' <summary>
    ''' Non-white pixel count from the last counting run; it stays 0 until a run ends, which keeps
    ''' S_COST from dividing by it.
    ''' </summary>
    Private D_DotCount As Integer = 0
    ''' <summary>
    ''' Total shot count, seeded from the "TotalShot" XML entry on load and replaced when textTotal
    ''' is edited to a different value.
    ''' </summary>
    Private D_DotTotal As Integer = 0

    ''' <summary>
    ''' Buttons keep normal Enter handling; elsewhere Enter without Alt or Control moves focus
    ''' forward, and Shift+Enter moves it back.
    ''' </summary>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) _
        As Boolean


        'フォーカスがボタンの場合、単純にEnterキーを受け付ける
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        End If

        'ENTERが押された時は、SHIFTの状態をみてTabキーを送信する
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso _
           (keyData And (Keys.Alt Or Keys.Control)) = Keys.None Then
            '次のコントロールにフォーカスを移動する
            Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)

            '元のキー入力は捨てる
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' During a count this button acts as cancel, and after the count it just closes the form; it
    ''' sets the flag either way.
    ''' </summary>
    Private Sub buttonRet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRet.Click
        If D_Cancel = False Then
            D_Cancel = True
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' The count starts whenever buttonRet receives focus, and the whole pixel scan runs inside
    ''' this handler.
    ''' </summary>
    Private Sub buttonRet_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRet.Enter

        'BMP準備がでるまで まつ
WAIT_DOTCOUNT:
        ' Polls once per second until PD_BMPDOT has been set elsewhere; DoEvents keeps the window
        ' responsive while it waits.
        If PD_BMPDOT Is Nothing Then
            Application.DoEvents()
            Thread.Sleep(1000)
            GoTo WAIT_DOTCOUNT
        End If

        Dim WK_TMP As Integer = 0
        ' Only pixels whose ARGB equals opaque white are skipped, so transparent or near-white
        ' pixels are counted as dots.
        Dim DotColor As Integer = System.Drawing.Color.White.ToArgb  '白

        Dim Img_W As Integer = PD_BMPDOT.Width
        Dim Img_H As Integer = PD_BMPDOT.Height
        Dim DpiX As Integer = PD_BMPDOT.HorizontalResolution
        Dim DpiY As Integer = PD_BMPDOT.VerticalResolution


        Clipboard.SetImage(PD_BMPDOT)

        With ProgressBar1
            .Style = ProgressBarStyle.Continuous
            .Minimum = 0
            ' One progress step per column: a 2000-pixel-wide image fills the bar after 2000 outer
            ' iterations.
            .Maximum = Img_W
            .Value = 0
        End With

        Dim X, Y As Integer
        WK_TMP = 0

        For X = 0 To Img_W - 1

            If D_Cancel = True Then Exit For

            For Y = 0 To Img_H - 1

                If D_Cancel = True Then Exit For

                If PD_BMPDOT.GetPixel(X, Y).ToArgb <> DotColor Then
                    WK_TMP = WK_TMP + 1
                End If


            Next
            ProgressBar1.Value += 1
            ' Lets the cancel click and the progress repaint be processed once per column.
            Application.DoEvents()
        Next

        'インク価格の入力
        If D_Cancel = True Then
            Me.Close()
        Else
            Dim WK_MSG As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, _
                                      "DspMessage", _
                                      Me.Name, _
                                      "Control", _
                                      "Item" & PF_XMLSTRING_INDEX("labelDot"), _
                                      "Text" & PF_XMLSTRING_INDEX("Complet"))
            ' The completion text carries a "_Dot_" placeholder, which is replaced by the count
            ' with thousands separators, e.g. 12345 becomes "12,345".
            labelDot.Text = WK_MSG.Replace("_Dot_", WK_TMP.ToString("#,##0"))


            WK_MSG = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, _
                                      "DspMessage", _
                                      Me.Name, _
                                      "Control", _
                                      "Item" & PF_XMLSTRING_INDEX("buttonRet"), _
                                      "Text" & PF_XMLSTRING_INDEX("Complet"))
            buttonRet.Text = WK_MSG

            ' Swaps the progress bar for the ink price and total shot inputs, which stay hidden
            ' until a count finishes.
            ProgressBar1.Visible = False
            labelInk.Visible = True
            textInk.Visible = True
            labelTotal.Visible = True
            textTotal.Visible = True
        End If
        ' Stored even after a cancel, so a partial count can be kept here.
        D_DotCount = WK_TMP
    End Sub

    Private Sub dRDotCount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Me.Font = PD_FONT_POPUP


        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, _
                                  "DspMessage", _
                                  Me.Name, _
                                  "Form", _
                                  "Text")

        Dim WK_MSG As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, _
                                  "DspMessage", _
                                  Me.Name, _
                                  "Control", _
                                  "Item" & PF_XMLSTRING_INDEX("labelDot"), _
                                  "Text" & PF_XMLSTRING_INDEX("Run"))
        labelDot.Text = WK_MSG
        WK_MSG = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, _
                                 "DspMessage", _
                                 Me.Name, _
                                 "Control", _
                                 "Item" & PF_XMLSTRING_INDEX("buttonRet"), _
                                 "Text" & PF_XMLSTRING_INDEX("Run"))
        buttonRet.Text = WK_MSG

        ' The XML text is converted implicitly to Integer, so that entry must hold a whole number
        ' within Integer range.
        D_DotTotal = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, _
                                  "DspMessage", _
                                  Me.Name, _
                                  "Form", _
                                  "TotalShot")

        labelInk.Visible = False
        textInk.Visible = False

        WK_MSG = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, _
                                 "DspMessage", _
                                 Me.Name, _
                                 "Control", _
                                 "Item" & PF_XMLSTRING_INDEX("labelInk"), _
                                 "Text")

        labelInk.Text = WK_MSG

        labelTotal.Visible = False
        textTotal.Visible = False
        WK_MSG = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, _
                                "DspMessage", _
                                Me.Name, _
                                "Control", _
                                "Item" & PF_XMLSTRING_INDEX("labelTotal"), _
                                "Text")

        labelTotal.Text = WK_MSG
        textTotal.Text = D_DotTotal.ToString("#,##0")

    End Sub

    Private Sub textInk_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles textInk.KeyPress, textTotal.KeyPress

        'シフト時の数字使用を抑止する
        PF_KEYPRESS(2, e.KeyChar)

    End Sub

    ''' <summary>
    ''' Shared by both boxes: empty text becomes "0", and a value is reformatted with thousands
    ''' separators, e.g. "1500" shows as "1,500"; a value beyond Integer range is reset to "0".
    ''' </summary>
    Private Sub textInk_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textInk.LostFocus, textTotal.LostFocus
        With CType(sender, TextBox)
            If .Text = "" Then
                .Text = "0"
            Else
                Try
                    .Text = CInt(.Text).ToString("#,##0")
                Catch ex As OverflowException
                    .Text = "0"
                End Try
            End If
        End With

    End Sub

    Private Sub textInk_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textInk.Validated
        ' Empty ink text leaves the cost uncalculated.
        If textInk.Text = "" Then Exit Sub

        S_COST()

    End Sub
    Private Sub textTotal_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles textTotal.Validated
        If textTotal.Text = "" Then
            textTotal.Text = "0"
        End If
        Try
            ' Recalculating only when the value changed avoids showing the cost message again on
            ' every validation; a value out of Integer range becomes "0", which sets D_DotTotal to
            ' 0 so S_COST returns without a message.
            If D_DotTotal = CInt(textTotal.Text) Then Exit Sub
        Catch ex As OverflowException
            textTotal.Text = "0"
        End Try

        D_DotTotal = CInt(textTotal.Text)
        S_COST()

    End Sub
    ''' <summary>
    ''' The cost per sheet is the ink price divided by the number of sheets the ink covers, taken as
    ''' total shots divided by counted dots.
    ''' </summary>
    Private Sub S_COST()
        If textInk.Text = "" Then Exit Sub

        ' Guards both divisions, so no message appears until a count has finished and a non-zero
        ' total is set.
        If D_DotTotal = 0 OrElse D_DotCount = 0 Then Exit Sub

        Dim D_Cost As Double

        ' Example: ink 5000, total 100000 and count 2000 give 100000/2000 = 50 sheets, then
        ' 5000/50 = 100.00 per sheet; "/" is floating-point division here.
        D_Cost = CDbl(textInk.Text) / (D_DotTotal / D_DotCount)

        MsgBox("１枚当たり " & D_Cost.ToString("#,##0.00") & "円です。" & _
              vbCrLf & vbCrLf & "計算式" & vbCrLf & "インク単価÷(総ショット数÷取得ショット数)", MsgBoxStyle.OkOnly, PD_APPTITLE)


    End Sub
End Class
