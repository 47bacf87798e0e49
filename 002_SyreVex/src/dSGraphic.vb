''' <summary>
''' Edits the rectangle, line, colors, fill and slope of a graphic item held in the shared
''' PD_PRINTIMAGE_SET. On load it labels its controls from the XML message file, wires numeric and
''' color handlers onto its text boxes, and fills the fields from PD_PRINTIMAGE_SET, dividing stored
''' numbers by 10. Text boxes reformat to three decimals when they lose focus, and a zero height or
''' width picks the slope. OK refuses a zero height and width together; otherwise it multiplies each
''' number by 10, stores -1 for empty fields and writes the whole set back to PD_PRINTIMAGE_SET,
''' while Cancel leaves it untouched.
''' </summary>
Public Class dSGraphic
    ' OKボタン押下
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        ' Compares the formatted text, so it catches values that txtBox_LostFocus turned into
        ' "0.000"; only both being zero is refused, and a single zero dimension is accepted.
        If textHeight.Text = "0.000" AndAlso textWidth.Text = "0.000" Then
            'ゼロのエラーメッセージ
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", _
             "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("Zero"))
        Else
            ' テキストボックスとコンボボックスの値を格納
            Dim Result As PC_PRINTIMAGE_CONTEXT = Nothing
            ' Each number is stored as the entered value times 10, and an empty box as -1, which
            ' dSGraphic_Load treats as unset and leaves blank; e.g. "12.345" is stored as 123.45
            ' and shown again as "12.345".
            If textTop.Text = "" Then
                Result.sRECTTOP = -1
            Else
                Result.sRECTTOP = CSng(textTop.Text) * 10
            End If
            If txtLeft.Text = "" Then
                Result.sRECTLEFT = -1
            Else
                Result.sRECTLEFT = CSng(txtLeft.Text) * 10
            End If
            If textHeight.Text = "" Then
                Result.sRECTHEIGHT = -1
            Else
                Result.sRECTHEIGHT = CSng(textHeight.Text) * 10
            End If
            If textWidth.Text = "" Then
                Result.sRECTWIDTH = -1
            Else
                Result.sRECTWIDTH = CSng(textWidth.Text) * 10
            End If
            If textLine.Text = "" Then
                Result.sGRAPHICLINE = -1
            Else
                Result.sGRAPHICLINE = CSng(textLine.Text) * 10
            End If
            ' Both branches store the box's back color; Load leaves the box untouched when the
            ' stored color is transparent.
            If textColor.BackColor = Color.Transparent Then
                Result.sGRAPHICCOLOR = Color.Transparent
            Else
                Result.sGRAPHICCOLOR = textColor.BackColor
            End If
            ' An empty fill choice becomes 2, which Load matches to no item and so shows blank
            ' again.
            If comboFill.Text = "" Then
                Result.sGRAPHICFILL = 2
            Else
                Result.sGRAPHICFILL = CType(comboFill.SelectedItem.CL_COMBOCOLUMN_INDEX, Byte)
            End If
            ' 背景色
            If textBackColor.BackColor = Color.Transparent Then
                Result.sFONTCOLOR = Color.Transparent
            Else
                Result.sFONTCOLOR = textBackColor.BackColor
            End If

            ' An empty slope becomes 2, which Load shows as "水平", the same choice a zero height
            ' selects.
            If comboSlope.Text = "" Then
                Result.sGRAPHICSLOPE = 2
            Else
                Result.sGRAPHICSLOPE = CType(comboSlope.SelectedItem.CL_COMBOCOLUMN_INDEX, Byte)
            End If
            ' 値を設定
            PD_PRINTIMAGE_SET = Result
            ' ダイアログ閉じる
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' Closing raises FormClosed, which calls PS_SETSTATUS.
            Me.Close()
        End If
    End Sub
    ' ｷｬﾝｾﾙボタン押下
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' Cancel returns without touching PD_PRINTIMAGE_SET, so the stored settings keep their
        ' previous values.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ' フォームクローズ後
    Private Sub dSGraphic_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs after both OK and Cancel close the form, and for any other close.
        PS_SETSTATUS(0, "")
    End Sub

    ''' <summary>
    ''' KeyPreview is turned on in Load, so keys reach this handler before the focused control and
    ''' are passed to PS_FORMKEYDOWN.
    ''' </summary>
    Private Sub dSGraphic_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        PS_FORMKEYDOWN(e, Me)
    End Sub
    ' フォームロード
    Private Sub dSGraphic_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' キー設定 無効
        Me.KeyPreview = True
        ' Ｆｏｒｍタイトル
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")
        ' フォント選択
        Me.Font = PD_FONT_POPUP
        ' 文字列設定
        Dim DspContorolNodes As System.Xml.XmlElement
        Dim ListNodes As System.Xml.XmlNodeList
        Try
            ' Only direct children of the form are visited; for each, the first matching XML item
            ' supplies its text, tooltip and combo items.
            For Each Control As Control In Me.Controls
                Debug.Print(Control.Name)
                ' デフォルトの設定を取得
                ListNodes = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", _
                     "Item" & PF_XMLSTRING_INDEX(Control.Name))
                ' デフォルトで設定を変更
                If ListNodes.Count > 0 Then
                    For i As Integer = 0 To ListNodes(0).ChildNodes.Count - 1
                        Select Case ListNodes(0).ChildNodes(i).Name
                            Case "Text"
                                Control.Text = ListNodes(0).ChildNodes(i).InnerText
                            Case "ToolTip"
                                ToolTip1.SetToolTip(Control, ListNodes(0).ChildNodes(i).InnerText)
                            ' Each child of ComboBoxList becomes one CL_COMBOCOLUMN whose Index
                            ' attribute is the number later cast to Byte in OK_Button_Click.
                            Case "ComboBoxList"
                                For j As Integer = 0 To ListNodes(0).ChildNodes(i).ChildNodes.Count - 1
                                    DspContorolNodes = ListNodes(0).ChildNodes(i).ChildNodes(j)
                                    CType(Control, Windows.Forms.ComboBox).Items.Add(New CL_COMBOCOLUMN(CInt(DspContorolNodes.GetAttribute("Index")), _
                                        ListNodes(0).ChildNodes(i).ChildNodes(j).InnerText))
                                Next
                        End Select
                    Next
                End If
            Next
        Catch ex As Exception
            ' A failure for one control ends the whole labelling loop, and the controls after it
            ' keep their designer text.
            MsgBox(Err.Description)
        End Try
        ' Its lists show their Japanese items (PS_COMBOITEMHEIGHT).
        PS_COMBOITEMHEIGHT(Me)
        ' イベント共通設定
        For Each Control As Control In Me.Controls
            ' Load runs once per dialog, so each text box gets its handlers once; the two color
            ' boxes open a color dialog on click instead of reformatting on focus loss.
            If TypeOf Control Is TextBox Then
                With Control
                    Select Case Control.Name
                        Case "textColor", "textBackColor"
                            ' 色指定のテキストボックス
                            AddHandler .KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf txtBox_KeyPress)
                            AddHandler .Click, New System.EventHandler(AddressOf txtColor_Click)
                        Case Else
                            AddHandler .KeyPress, New System.Windows.Forms.KeyPressEventHandler(AddressOf txtBox_KeyPress)
                            AddHandler .LostFocus, New System.EventHandler(AddressOf txtBox_LostFocus)
                    End Select
                End With
            End If
        Next
        ' 設定変更
        If PD_PRINTIMAGE_SET.sGRAPHICCOLOR.Name <> Color.Transparent.Name Then
            ' 色設定有
            textColor.BackColor = PD_PRINTIMAGE_SET.sGRAPHICCOLOR
        End If
        ' Besides transparent, an empty color also leaves the background box as it is.
        If PD_PRINTIMAGE_SET.sFONTCOLOR.Name <> Color.Transparent.Name Then
            ' 色設定有
            Select Case PD_PRINTIMAGE_SET.sFONTCOLOR.Name
                Case Color.Empty.Name
                Case Else
                    textBackColor.BackColor = PD_PRINTIMAGE_SET.sFONTCOLOR
            End Select
        End If
        ' Negative values mean unset (-1 from OK), so those boxes stay empty; stored values are
        ' divided back, e.g. 50 shows as "5.000".
        If PD_PRINTIMAGE_SET.sRECTTOP >= 0 Then
            textTop.Text = String.Format("{0:##0.000}", PD_PRINTIMAGE_SET.sRECTTOP * 0.1)
        End If
        If PD_PRINTIMAGE_SET.sRECTLEFT >= 0 Then
            txtLeft.Text = String.Format("{0:##0.000}", PD_PRINTIMAGE_SET.sRECTLEFT * 0.1)
        End If
        If PD_PRINTIMAGE_SET.sRECTHEIGHT >= 0 Then
            textHeight.Text = String.Format("{0:##0.000}", PD_PRINTIMAGE_SET.sRECTHEIGHT * 0.1)
        End If
        If PD_PRINTIMAGE_SET.sRECTWIDTH >= 0 Then
            textWidth.Text = String.Format("{0:##0.000}", PD_PRINTIMAGE_SET.sRECTWIDTH * 0.1)
        End If
        If PD_PRINTIMAGE_SET.sGRAPHICLINE >= 0 Then
            textLine.Text = String.Format("{0:##0.000}", PD_PRINTIMAGE_SET.sGRAPHICLINE * 0.1)
        End If
        ' Setting the text raises comboFill_TextChanged; for 0 that turns the background box white
        ' and disables it, overriding the color restored above. Values other than 0 and 1, such as
        ' the default 2, leave the combo blank.
        If PD_PRINTIMAGE_SET.sGRAPHICFILL >= 0 Then
            Select Case PD_PRINTIMAGE_SET.sGRAPHICFILL
                Case 0
                    comboFill.Text = "透明"
                Case 1
                    comboFill.Text = "不透明"
            End Select
        End If
        ' The values 0 to 3 map to the four slope names; any other value leaves the combo blank.
        If PD_PRINTIMAGE_SET.sGRAPHICSLOPE >= 0 Then
            Select Case PD_PRINTIMAGE_SET.sGRAPHICSLOPE
                Case 0
                    comboSlope.Text = "右下がり"
                Case 1
                    comboSlope.Text = "左下がり"
                Case 2
                    comboSlope.Text = "水平"
                Case 3
                    comboSlope.Text = "垂直"
            End Select
        End If
    End Sub

    ' テキストボックスフォーカス喪失
    Private Sub txtBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Empty text compares equal to Nothing in Visual Basic, so a cleared box stays empty and
        ' is later saved as -1.
        If CType(sender, TextBox).Text <> Nothing Then
            With CType(sender, TextBox)
                ' Non-numeric text becomes 0; e.g. "7" becomes "7.000" and "abc" becomes "0.000".
                .Text = String.Format("{0:##0.000}", If(IsNumeric(.Text), CDbl(.Text), 0))
                Debug.Print(.Name)
                Select Case .Name.ToString
                    Case "textHeight"
                        ' A zero height selects the horizontal slope and a zero width the vertical
                        ' one, the names Load uses for 2 and 3.
                        If .Text = "0.000" Then
                            comboSlope.Text = "水平"
                        End If
                    Case "textWidth"
                        If .Text = "0.000" Then
                            comboSlope.Text = "垂直"
                        End If
                End Select
            End With
        End If
    End Sub

    ' キープレス
    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        '数値のみ
        e.Handled = PF_KEYPRESS(PD_TYPECHECK.DEC_NO, e.KeyChar)
    End Sub

    ' 色設定クリック
    Private Sub txtColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' 色設定ダイアログ　表示
        Dim Dialog As New ColorDialog()
        ' The dialog opens on textColor's color, and the chosen color goes to whichever box raised
        ' the click; Cancel leaves that box unchanged.
        Dialog.Color = textColor.BackColor
        If Dialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            sender.BackColor = Dialog.Color
        End If
    End Sub

    ''' <summary>
    ''' Keeps the background box in step with the fill: "透明" forces white and locks the box, and any
    ''' other text re-enables it without restoring the previous color.
    ''' </summary>
    Private Sub comboFill_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboFill.TextChanged
        Dim Combo As ComboBox = CType(sender, ComboBox)

        If Combo.Text = "透明" Then
            textBackColor.BackColor = Color.White
            textBackColor.Enabled = False
        Else
            textBackColor.Enabled = True
        End If

        Combo = Nothing
    End Sub
End Class
