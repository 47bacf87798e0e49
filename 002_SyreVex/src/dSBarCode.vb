' A modal dialog that edits the barcode print settings held in the shared PD_PRINTIMAGE_SET
' structure. Load copies that structure into the combo boxes and text boxes, then attaches numeric
' key filtering and focus-loss reformatting to the text boxes. OK builds a new context from every
' control and replaces PD_PRINTIMAGE_SET with it before closing with DialogResult.OK. Cancel
' closes without writing. In dialogs, Enter moves focus like Tab unless a button has focus.
Option Strict Off
Option Explicit On
Public Class dSBarCode
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter counts only when neither Alt nor Ctrl is held, so Alt+Enter and Ctrl+Enter still reach
    ''' the base handler. Shift+Enter moves focus backwards.
    ''' </summary>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' フォーカスを持っているコントロールがButtonの場合
        ' AcceptButtonから自動的にEnterが来るのを抑止し、
        ' フォーカスがあるコントロールへ通知(通常の動作: 例えば押されたフォーカスがButtonにあればClickイベントが通知)
        If TypeOf ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf ((keyData And Keys.KeyCode) = Keys.Enter) AndAlso _
            ((keyData And (Keys.Alt Or Keys.Control)) = Keys.None) Then
            ' The argument is True for forward movement, so it is negated from the Shift bit.
            ' Returning True marks the key as consumed, so the form's AcceptButton never sees this
            ' Enter.
            ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If

    End Function
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        ' A fresh context is filled rather than the shared one being edited. Fields whose combo
        ' text is blank keep whatever New gives them, except sBARTYPE, which is forced to 0.
        ' wdbData only receives the TryParse result for the element width.
        Dim wBARCODE As BasConst.PC_PRINTIMAGE_CONTEXT = New BasConst.PC_PRINTIMAGE_CONTEXT, wdbData As Double = 0
        'SQlネットワーク対応 ===>
        With wBARCODE
            If comboType.Text <> "" Then
                ' The stored value is the item's CL_COMBOCOLUMN_INDEX, not its list position. Load
                ' searches for the item by this same value. The code assumes that non-empty text
                ' means an item is selected; a null SelectedItem would fail on the member access.
                .sBARTYPE = CType(comboType.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            Else
                .sBARTYPE = 0
            End If
            If comboRotate.Text <> "" Then
                .sBARROTATE = CType(comboRotate.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboCheckChar.Text <> "" Then
                .sBARCHECKSET = CType(comboCheckChar.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboMsgVisible.Text <> "" Then
                .sBARMESSAGESET = CType(comboMsgVisible.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboJanGaid.Text <> "" Then
                .sBARFlATHEIGHT = CType(comboJanGaid.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboCode128St.Text <> "" Then
                .sBARCODE128START = CType(comboCode128St.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboItfBar.Text <> "" Then
                .sBARITFSHOWBEARER = CType(comboItfBar.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboNw7Check.Text <> "" Then
                .sBARNW7CHECKSUM = CType(comboNw7Check.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboQRmodel.Text <> "" Then
                .sBARQRMODEL = CType(comboQRmodel.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboQRLevel.Text <> "" Then
                .sBARQRLEVEL = CType(comboQRLevel.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboQRVersion.Text <> "" Then
                .sBARQRVERSION = CType(comboQRVersion.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
            If comboQRMask.Text <> "" Then
                .sBARQRMASK = CType(comboQRMask.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
            End If
        End With
        With wBARCODE
            ' In VB string comparison Nothing equals "", so this test is true for an empty box.
            ' The 0 default then applies.
            If Nothing = textHeight.Text Then
                .sBARHEIGHT = 0
            Else
                ' CType from String to Double uses the current culture and throws on non-numeric
                ' text. Nothing here catches that. The KeyPress filter and LostFocus reformatting
                ' normally keep these boxes numeric.
                .sBARHEIGHT = CType(textHeight.Text, Double)
            End If
            If Nothing = textElmWidth.Text Then
                .sBARELEMENTWIDTH = 0
            Else
                ' Unlike the other boxes, element width is parsed with TryParse, so bad text
                ' becomes 0 instead of throwing. It is stored in hundredths as an Integer: "0.25"
                ' gives 25. CInt rounds halves to even, so "0.125" gives 12.5 and then 12. Load
                ' divides by 100 again.
                If Double.TryParse(textElmWidth.Text, wdbData) Then
                    .sBARELEMENTWIDTH = CInt(wdbData * 100)
                Else
                    .sBARELEMENTWIDTH = 0
                End If
            End If
            If Nothing = textElmParc.Text Then
                ' An empty ratio box falls back to 2.5 rather than 0, unlike the size fields.
                .sBARBARRATIO = 2.5
            Else
                .sBARBARRATIO = CType(textElmParc.Text, Double)
            End If

            If Nothing = textBarWidth.Text Then
                .sBARWIDTH = 0
            Else
                .sBARWIDTH = CType(textBarWidth.Text, Double)
            End If
            If Nothing = textBarParc.Text Then
                .sBARBLACKRATIO = 100
            Else
                ' Conversion to Integer rounds halves to even, so "2.5" is stored as 2. An empty
                ' box gives 100.
                .sBARBLACKRATIO = CType(textBarParc.Text, Integer)
            End If
            If Nothing = textMsgWidth.Text Then
                .sBARCHARWIDTH = 0
            Else
                .sBARCHARWIDTH = CType(textMsgWidth.Text, Double)
            End If
            If Nothing = textMsgHeight.Text Then
                .sBARCHARHEIGHT = 0
            Else
                .sBARCHARHEIGHT = CType(textMsgHeight.Text, Double)
            End If
            ' Start and stop codes are packed into one string by position, and Load splits it back
            ' at characters 0 and 1. A blank start with stop "A" packs to "A", which reloads as
            ' start "A" and a blank stop.
            .sBARSTARTSTOP = comboStartCD.Text + comboStopCD.Text

            If Nothing = textPostalBar.Text Then
                ' An empty postal point box defaults to 8.
                .sBARYUBINPOINT = 8
            Else
                .sBARYUBINPOINT = CType(textPostalBar.Text, Double)
            End If
            '内容設定
            PD_PRINTIMAGE_SET = wBARCODE
            ' PD_PRINTIMAGE_SET has already been replaced by the time the caller sees OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End With
        'SQlネットワーク対応 <===
    End Sub
    ''' <summary>
    ''' PD_PRINTIMAGE_SET is left as it was, so edits made in this dialog are discarded.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears status bar slot 0 whenever the dialog is disposed, whichever button closed it.
    ''' </summary>
    Private Sub dSBarCode_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        'ステータスバー更新
        PS_SETSTATUS(0, "")
    End Sub


    Private Sub dSBarCode_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Receives keys pressed in child controls only because Load sets KeyPreview.
        PS_FORMKEYDOWN(e, Me)
    End Sub

    Private Sub dSBarCode_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        With Me
            ' The caption comes from the display-message XML, keyed by the form's Name.
            Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")
            Me.Font = PD_FONT_POPUP
            'XMLにコントロールへの項目があればXMLを優先として設定
            Try
                ' Failures while applying XML control settings are swallowed, so the dialog still
                ' opens with its designer texts.
                PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1)
            Catch ex As Exception
            End Try

            .KeyPreview = True
            'SQlネットワーク対応 ===>
            With PD_PRINTIMAGE_SET
                'バーコードタイプ
                If .sBARTYPE <> 0 Then
                    ' Each candidate is selected in turn until its CL_COMBOCOLUMN_INDEX equals the
                    ' stored value. If no item matches, the last item stays selected: with stored
                    ' 5 and items valued 1, 2, 3, the combo ends on 3. A stored 0 skips the search
                    ' and keeps the designer's default selection.
                    For i = 0 To comboType.Items.Count - 1
                        comboType.SelectedIndex = i
                        If CType(comboType.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARTYPE Then
                            Exit For
                        End If
                    Next
                End If
                'バーコード回転
                For i = 0 To comboRotate.Items.Count - 1
                    ' Rotation has no zero guard, so a stored 0 is searched like any other value.
                    ' With no match it also ends on the last item.
                    comboRotate.SelectedIndex = i
                    If CType(comboRotate.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARROTATE Then
                        Exit For
                    End If
                Next
                'チェックデジット
                If .sBARCHECKSET <> 0 Then
                    For i = 0 To comboCheckChar.Items.Count - 1
                        comboCheckChar.SelectedIndex = i
                        If CType(comboCheckChar.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARCHECKSET Then
                            Exit For
                        End If
                    Next
                End If
                'メッセージ表示
                If .sBARMESSAGESET <> 0 Then
                    For i = 0 To comboMsgVisible.Items.Count - 1
                        comboMsgVisible.SelectedIndex = i
                        If CType(comboMsgVisible.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARMESSAGESET Then
                            Exit For
                        End If
                    Next
                End If
                'JANガイドバー幅比
                If .sBARFlATHEIGHT <> 0 Then
                    For i = 0 To comboJanGaid.Items.Count - 1
                        comboJanGaid.SelectedIndex = i
                        If CType(comboJanGaid.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARFlATHEIGHT Then
                            Exit For
                        End If
                    Next
                End If
                'Code128スタートコードセット
                If .sBARCODE128START <> 0 Then
                    For i = 0 To comboCode128St.Items.Count - 1
                        comboCode128St.SelectedIndex = i
                        If CType(comboCode128St.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARCODE128START Then
                            Exit For
                        End If
                    Next
                End If
                'ITFベーラーバー表示
                If .sBARITFSHOWBEARER <> 0 Then
                    For i = 0 To comboItfBar.Items.Count - 1
                        comboItfBar.SelectedIndex = i
                        If CType(comboItfBar.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARITFSHOWBEARER Then
                            Exit For
                        End If
                    Next
                End If
                'NW-7 チェックデジット取得
                If .sBARNW7CHECKSUM <> 0 Then
                    For i = 0 To comboNw7Check.Items.Count - 1
                        comboNw7Check.SelectedIndex = i
                        If CType(comboNw7Check.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARNW7CHECKSUM Then
                            Exit For
                        End If
                    Next
                End If
                'QRコードモデル
                If .sBARQRMODEL <> 0 Then
                    For i = 0 To comboQRmodel.Items.Count - 1
                        comboQRmodel.SelectedIndex = i
                        If CType(comboQRmodel.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARQRMODEL Then
                            Exit For
                        End If
                    Next
                End If
                'QRコード訂正レベル
                If .sBARQRLEVEL <> 0 Then
                    For i = 0 To comboQRLevel.Items.Count - 1
                        comboQRLevel.SelectedIndex = i
                        If CType(comboQRLevel.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARQRLEVEL Then
                            Exit For
                        End If
                    Next
                End If
                'QRコードバージョン
                If .sBARQRVERSION <> 0 Then
                    For i = 0 To comboQRVersion.Items.Count - 1
                        comboQRVersion.SelectedIndex = i
                        If CType(comboQRVersion.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARQRVERSION Then
                            Exit For
                        End If
                    Next
                End If
                'QRコードマスクパターン
                If .sBARQRMASK <> 0 Then
                    ' Any exception while stepping through the mask items stops the search
                    ' silently. The combo keeps whichever index was reached.
                    Try
                        For i = 0 To comboQRMask.Items.Count - 1
                            comboQRMask.SelectedIndex = i
                            If CType(comboQRMask.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = .sBARQRMASK Then
                                Exit For
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End If

                'バーコード高さ
                textHeight.Text = .sBARHEIGHT.ToString("0.00")
                'バーコードエレメント幅
                textElmWidth.Text = (.sBARELEMENTWIDTH * 0.01).ToString("0.00")
                'エレメント細太比
                textElmParc.Text = .sBARBARRATIO.ToString
                'バーコード幅
                textBarWidth.Text = .sBARWIDTH.ToString("0.00")
                'バーコード幅細太比
                textBarParc.Text = .sBARBLACKRATIO.ToString
                'メッセージ文字幅
                textMsgWidth.Text = .sBARCHARWIDTH.ToString("0.00")
                'メッセージ文字高
                textMsgHeight.Text = .sBARCHARHEIGHT.ToString("0.00")
                ' Nothing <> string is true only for non-empty text. PadRight(2) guarantees both
                ' Substring calls have a character, so a one-character value "B" gives start "B"
                ' and a blank stop.
                If Nothing <> .sBARSTARTSTOP Then
                    'スタートコード
                    comboStartCD.Text = .sBARSTARTSTOP.PadRight(2).Substring(0, 1).Trim
                    'ストップコード
                    comboStopCD.Text = .sBARSTARTSTOP.PadRight(2).Substring(1, 1).Trim
                End If

                'カスタマバーコードポイント
                textPostalBar.Text = .sBARYUBINPOINT.ToString
            End With
            'SQlネットワーク対応 <===

            '変更イベント追加
            With Me.textHeight
                ' The handlers are attached here rather than with Handles, so they apply only to
                ' the boxes listed. Decimal boxes are reformatted to two places; bar ratio and
                ' postal point are reformatted to whole numbers.
                AddHandler .KeyPress, AddressOf txtBoxNumber_KeyPress
                AddHandler .LostFocus, AddressOf txtBoxDbl_LostFocus
            End With
            With Me.textBarWidth
                AddHandler .KeyPress, AddressOf txtBoxNumber_KeyPress
                AddHandler .LostFocus, AddressOf txtBoxDbl_LostFocus
            End With
            With Me.textBarParc
                AddHandler .KeyPress, AddressOf txtBoxNumber_KeyPress
                AddHandler .LostFocus, AddressOf txtBoxInt_LostFocus
            End With
            With Me.textElmWidth
                AddHandler .KeyPress, AddressOf txtBoxNumber_KeyPress
                AddHandler .LostFocus, AddressOf txtBoxDbl_LostFocus
            End With
            With Me.textElmParc
                AddHandler .KeyPress, AddressOf txtBoxNumber_KeyPress
                AddHandler .LostFocus, AddressOf txtBoxDbl_LostFocus
            End With
            With Me.textMsgHeight
                AddHandler .KeyPress, AddressOf txtBoxNumber_KeyPress
                AddHandler .LostFocus, AddressOf txtBoxDbl_LostFocus
            End With

            With Me.textMsgWidth
                AddHandler .KeyPress, AddressOf txtBoxNumber_KeyPress
                AddHandler .LostFocus, AddressOf txtBoxDbl_LostFocus
            End With

            With Me.textPostalBar
                AddHandler .KeyPress, AddressOf txtBoxNumber_KeyPress
                AddHandler .LostFocus, AddressOf txtBoxInt_LostFocus
            End With

            ' PrintImageSampleと同様部具は未実装の為非表示
            Me.labelMsgWidth.Visible = False
            ' The hidden width box is still read on OK, so it keeps writing back the value Load
            ' placed in it.
            Me.textMsgWidth.Visible = False
        End With
    End Sub
    Private Sub txtBoxNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Setting Handled to True drops the typed character. The decision rests entirely on
        ' PF_KEYPRESS in NUMBER mode.
        e.Handled = PF_KEYPRESS(BasConst.CLS_KEYPRESS_ENUM.NUMBER, e.KeyChar)
    End Sub
    Private Sub txtBoxDbl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If CType(sender, TextBox).Text <> Nothing Then
            ' Reformats to two decimals, so "3" becomes "3.00", matching the format Load uses.
            ' CDbl throws if the text is not numeric.
            CType(sender, TextBox).Text = CDbl(CType(sender, TextBox).Text).ToString("0.00")
        End If
    End Sub
    Private Sub txtBoxInt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Empty text is left alone, so OK applies the defaults of 100 for bar ratio and 8 for
        ' postal point.
        With CType(sender, TextBox)
            If .Text <> Nothing Then
                ' CInt rounds to even, so "2.5" becomes "2" and "12.7" becomes "13".
                .Text = CInt(.Text).ToString
            End If
        End With
    End Sub
End Class
