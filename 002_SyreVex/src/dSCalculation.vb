''' <summary>
''' A dialog that edits one print item's calculation setting, which is held in the shared
''' PD_PRINTIMAGE_SET.sCALCULATION. Load removes the image-related choices that do not apply and
''' parses any saved setting back into the controls. The combo's TextChanged handler then enables,
''' labels and fills the start, take-out and special inputs for the chosen kind. OK checks a 特殊
''' expression, then packs the inputs into one string: a wide flag, a three-digit start, a
''' three-digit take-out, the kind name and the special text. Load reads csImgTbl's first two
''' characters when the data type is 1 or 2, so callers set it before showing the form.
''' </summary>
Public Class dSCalculation
    ''' <summary>
    ''' Compared in Load against "PL" and "PP". Padding to two characters lets a shorter value such
    ''' as "P" become "P " instead of failing in Substring.
    ''' </summary>
    Public Property csImgTbl As String = Nothing

    ''' <summary>
    ''' Treats Enter like Tab. When a button has focus, keys go to the base handling so Enter still
    ''' presses it. Otherwise a plain Enter, with no Ctrl or Alt, moves focus and returns True so no
    ''' further dialog-key processing happens.
    ''' </summary>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        '処理説明：ENTERキーを押された場合、次のコントロールへ移動
        'リターン:True:移動完了False:移動失敗
        'パラメータ: keyData:キーコード
        'コントロール内にボタンの場合
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
            'コントロール内にボタン無しの場合
        Else
            If (keyData And Keys.KeyCode) = Keys.Return AndAlso
                        (keyData And (Keys.Control Or Keys.Alt)) = 0 Then

                ' Passes forward = True unless Shift is held, so Shift+Enter moves focus to the
                ' previous control.
                Call Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)

                Return True
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the calculation string back to the shared setting and closes with OK. An empty
    ''' selection clears the setting. A rejected 特殊 expression shows a message and returns, leaving
    ''' the dialog open and the setting unchanged.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        ' Reused for two jobs: first as the length of the text between brackets, later as a
        ' counter of bracket characters.
        Dim intSakujo As Integer
        Dim psCalculation As String
        Dim psCalculationClear As String
        Dim psSpecial As String

        '未入力の場合
        If comboSelect.Text = "" Then
            PD_PRINTIMAGE_SET.sCALCULATION = ""
        Else
            '特殊式の場合
            If "特殊" = comboSelect.Text Then
                '文字切り出し用
                psSpecial = textSpecial.Text
                psCalculationClear = Nothing
                intSakujo = 0
                Dim intSakujo2 As Integer = 0


                '指定されていない場合
                If Nothing = psSpecial Then
                    psCalculationClear = Nothing
                Else
                    '文字の切り出し
                    psCalculationClear = Nothing

                    ' Rebuilds the expression one character at a time. Bracketed tokens are
                    ' checked and normalized, and other characters are copied. The loop index is
                    ' moved forward inside the body to skip each token.
                    For intI = 0 To psSpecial.Length - 1
                        '[]検索
                        If "[" = psSpecial.Substring(intI, 1) Then
                            ' Gives the length between '[' and the next ']'. For "[12]+1" at index
                            ' 0, IndexOf returns 3, so the length is 3-0-1 = 2. With no ']',
                            ' IndexOf returns -1 and the result is negative.
                            intSakujo = psSpecial.IndexOf("]"c, intI + 1) - intI - 1
                            '後ろに]が無かった場合
                            If 0 > intSakujo Then
                                psCalculationClear = Nothing
                                Exit For
                            Else
                                '項目番号の場合
                                If IsNumeric(psSpecial.Substring(intI + 1, intSakujo)) Then
                                    ' An empty token "[]" has length 0 and gives "", which is not
                                    ' numeric. It then fails the name check below and is rejected.
                                    intSakujo2 = CInt(psSpecial.Substring(intI + 1, intSakujo))

                                    '帳票No、ファイルNoの判断
                                    If (0 <= intSakujo2 AndAlso ((intSakujo2 <= 200) OrElse (501 <= intSakujo2)) AndAlso ((intSakujo2 <= 501) OrElse (511 <= intSakujo2))) AndAlso intSakujo2 <= 515 Then
                                        ' Pads to three digits, so "[7]" becomes "[007]".
                                        psCalculationClear = psCalculationClear & "[" & intSakujo2.ToString("000") & "]"

                                        '不正な場合
                                    Else
                                        psCalculationClear = Nothing
                                        Exit For
                                    End If

                                    '項目番号以外の場合
                                Else
                                    '「PC」「MR」「SR」「DR」のみ登録可能
                                    Select Case psSpecial.Substring(intI + 1, intSakujo).ToUpper
                                        ' The match ignores case, but the token is appended in its
                                        ' original casing.
                                        Case "PC", "MR", "SR", "DR"
                                            psCalculationClear = psCalculationClear & "[" & psSpecial.Substring(intI + 1, intSakujo) & "]"
                                        Case Else
                                            psCalculationClear = Nothing
                                            Exit For
                                    End Select
                                End If
                            End If
                            ' Moves the index onto the ']'. The For's own increment then steps
                            ' past it: for "[12]+1", 0 + 3 = 3, and the next pass reads '+' at 4.
                            intI = intI + (intSakujo + 1)
                        Else
                            ' Characters outside brackets, such as operators, digits and
                            ' parentheses, are copied unchanged.
                            psCalculationClear = psCalculationClear & psSpecial.Substring(intI, 1)
                        End If
                    Next
                End If

                '後ろの記号正常性チェック
                If Nothing <> psCalculationClear Then
                    ' The expression must end in ')', ']', a digit, '"' or '~'. The nested check
                    ' then requires it to start with '[', '(', a digit, '"', '~' or a letter A–Z
                    ' in either case. The empty Case bodies mean accepted.
                    Select Case psCalculationClear.Substring(psCalculationClear.Length - 1, 1).ToUpper
                        Case ")", "]", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", """", "~"
                            '先頭が括弧、数字、記号または半角英字の場合
                            Select Case psCalculationClear.Substring(0, 1).ToUpper
                                Case "[", "(", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", """", "~"
                                Case "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M",
                                     "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"
                                Case Else
                                    psCalculationClear = Nothing
                            End Select
                        Case Else
                            psCalculationClear = Nothing
                    End Select

                    '括弧の数の確認
                    intSakujo = 0
                    ' Counts '[' and ']' together and checks only that the total is even. The
                    ' parentheses are checked the same way. For example, "[001]+(2" passes the
                    ' bracket count of 2 but fails the parenthesis count of 1.
                    If psCalculationClear <> Nothing Then
                        For intI = 0 To psCalculationClear.Length - 1
                            Select Case psCalculationClear.Substring(intI, 1)
                                Case "[", "]"
                                    intSakujo = intSakujo + 1
                            End Select
                        Next
                        '半端な場合
                        If intSakujo Mod 2 = 1 Then
                            psCalculationClear = Nothing
                        End If
                        If psCalculationClear <> Nothing Then
                            intSakujo = 0
                            For intI = 0 To psCalculationClear.Length - 1
                                Select Case psCalculationClear.Substring(intI, 1)
                                    Case "(", ")"
                                        intSakujo = intSakujo + 1
                                End Select
                            Next
                            '半端な場合
                            If intSakujo Mod 2 = 1 Then
                                psCalculationClear = Nothing
                            End If
                        End If
                    End If
                End If

                ' In VB an empty string also equals Nothing here. These checks only decide whether
                ' to continue; the stored expression is textSpecial's text as typed.
                If Nothing = psCalculationClear Then
                    '【エラー内容】:計算式の作成ができません。
                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
                                            "Control",
                                                "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                                                    "MsgBox" & PF_XMLSTRING_INDEX("Defect"))
                    Exit Sub
                End If
            End If

            ' Layout read back by Load: index 0 is the wide flag, 1–3 the start, 4–6 the take-out,
            ' the kind name from 7, then the special text.
            psCalculation = ""

            '全角変換
            If checkWide.Checked Then
                psCalculation = "1"
            Else
                psCalculation = "0"
            End If

            '開始桁
            psCalculation = psCalculation & Microsoft.VisualBasic.Right("000" & textStart.Text, 3)

            ' A dummy-print take-out has one decimal and is stored in tenths. "2.5" becomes 25 and
            ' then "025", and Load multiplies by 0.1 to get "2.5" back.
            If "ダミー印刷" = comboSelect.Text Then
                '取出桁
                psCalculation = psCalculation & Microsoft.VisualBasic.Right("000" & (CType(textTakeout.Text, Single) * 10).ToString("000"), 3)
            Else
                ' Right("000" & text, 3) pads "7" to "007" but keeps only the last three
                ' characters of longer text, so "1234" becomes "234".
                psCalculation = psCalculation & Microsoft.VisualBasic.Right("000" & textTakeout.Text, 3)
            End If

            '計算種
            psCalculation = psCalculation & comboSelect.Text
            ' 特殊 is two characters, so for that kind the special text starts at index 9, which is
            ' where Load reads it.
            psCalculation = psCalculation & textSpecial.Text

            ' The caller reads this shared value. It changes only on this OK path.
            PD_PRINTIMAGE_SET.sCALCULATION = psCalculation
        End If

        ' フォームを OK としてクローズする
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancel leaves PD_PRINTIMAGE_SET.sCALCULATION untouched.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' フォームを Cancel としてクローズする
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' 【機能】:画面閉じる時ステータスバーメッセージクリア
    ''' 【戻値】:なし
    ''' </summary>
    Private Sub dSCalculation_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        'ステータスバーメッセージクリア
        Call BasForm.PS_SETSTATUS(Nothing, "")

    End Sub
    ''' <summary>
    ''' Receives the form's keys because Load sets KeyPreview.
    ''' </summary>
    Private Sub dSCalculation_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Call BasForm.PS_FORMKEYDOWN(e, Me)
    End Sub

    ''' <summary>
    ''' 【機能】ロード時可変処理
    ''' </summary>
    Private Sub dSCalculation_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Lets the form see key presses before the focused control does.
        Me.KeyPreview = True
        'フォームタイトル設定
        Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                   Name, "Form", "Text")
        Font = PD_FONT_POPUP
        ' A failed control setup shows an error message. Any exception is ignored so that loading
        ' continues.
        Try
            'コントロール項目の設定
            If Not PF_FORMCONTROLSET(
                                PD_SYSTEM_SETTING.sDspMessageXML,
                                Name,
                                Me,
                                ToolTip1) Then
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage",
                                  "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
            End If
        Catch ex As Exception
        End Try

        Dim bolImage As Boolean = False
        Dim psCalculation As String
        Dim intIdx As Integer

        '帳票項目であった場合
        If 2 = PD_PRINTIMAGE_SET.sDATATYPE Then
            ' Item 14 stays in the list only for data type 2 with a "PL" prefix.
            If "PL" = csImgTbl.PadRight(2).Substring(0, 2) Then
                bolImage = True
            End If
        End If

        '一覧にイメージデータが無かった場合
        If False = bolImage Then
            '一覧からシンボル（プレビュー）を探し出す
            For intI As Integer = 0 To comboSelect.Items.Count - 1

                ' Items are CL_COMBOCOLUMN entries, and only the first item whose index is 14 is
                ' removed.
                If "14" = CType(comboSelect.Items(intI), BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString Then
                    comboSelect.Items.RemoveAt(intI)
                    Exit For
                End If
            Next
        End If

        ' Resets the flag so the item 15 check starts fresh.
        bolImage = False
        '帳票項目であった場合
        If 1 = PD_PRINTIMAGE_SET.sDATATYPE Then
            ' Item 15 stays in the list only for data type 1 with a "PP" prefix.
            If "PP" = csImgTbl.PadRight(2).Substring(0, 2) Then
                bolImage = True
            End If
        End If

        If False = bolImage Then
            '一覧からシンボル（プレビュー）を探し出す
            For intI As Integer = 0 To comboSelect.Items.Count - 1
                If "15" = CType(comboSelect.Items(intI), BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString Then
                    comboSelect.Items.RemoveAt(intI)
                    Exit For
                End If
            Next
        End If

        psCalculation = PD_PRINTIMAGE_SET.sCALCULATION

        ' The special expression box uses the popup font two points larger.
        textSpecial.Font = New Font(PD_FONT_POPUP.Name, PD_FONT_POPUP.SizeInPoints + 2)

        ' An empty saved setting also counts as Nothing. In that case the controls keep the
        ' defaults set when the combo text changes.
        If psCalculation <> Nothing Then

            '計算式の設定
            If -1 = psCalculation.IndexOf("特殊") Then
                ' The kind name runs from index 7 to the end, so "1001003部分列" gives "部分列". Setting
                ' Text runs TextChanged first, and the fields set below then replace its defaults.
                comboSelect.Text = psCalculation.Substring(7)
            Else
                comboSelect.Text = "特殊"
                ' Index 9 skips the seven header characters and the two-character kind name.
                textSpecial.Text = psCalculation.Substring(9)
            End If

            '全角変換
            If "1" = psCalculation.Substring(0, 1) Then
                checkWide.Checked = True
            Else
                checkWide.Checked = False
            End If

            '開始桁
            textStart.Text = CInt(psCalculation.Substring(1, 3)).ToString

            '取出桁
            intIdx = psCalculation.IndexOf("ダミー")
            If -1 = intIdx Then
                ' CInt removes the padding, so "007" is shown as "7".
                textTakeout.Text = CInt(psCalculation.Substring(4, 3)).ToString
            Else
                ' Turns stored tenths back into one decimal: "025" × 0.1 gives "2.5".
                textTakeout.Text = (CInt(psCalculation.Substring(4, 3)) * 0.1).ToString("0.0")
            End If
        End If
        ' LostFocusイベントハンドラを追加する
        AddHandler textStart.LostFocus, AddressOf textBox_LostFocus
        ' Both boxes share one handler, which fills in a default when a box is left empty.
        AddHandler textTakeout.LostFocus, AddressOf textBox_LostFocus

    End Sub

    ''' <summary>
    ''' 開始桁・取出桁が未入力の場合に既定値を設定する。
    ''' </summary>
    Private Sub textBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Dim clsTextBox As System.Windows.Forms.TextBox
        'イベント発生元オブジェクトをTextBoxにキャストする
        clsTextBox = DirectCast(sender, System.Windows.Forms.TextBox)

        ' An empty take-out becomes "1.0" for dummy print and "1" otherwise. An empty start
        ' becomes "1". In VB, empty text also equals Nothing.
        If "textTakeout" = clsTextBox.Name Then
            If "ダミー印刷" = comboSelect.Text Then
                If Nothing = clsTextBox.Text Then
                    clsTextBox.Text = "1.0"
                Else
                    ' Normalizes a dummy-print take-out to one decimal, e.g. "2" becomes "2.0".
                    ' Text that is not a number is replaced by the default.
                    If IsNumeric(clsTextBox.Text) Then
                        clsTextBox.Text = CType(clsTextBox.Text, Single).ToString("0.0")
                    Else
                        clsTextBox.Text = "1.0"
                    End If
                End If
            Else
                If Nothing = clsTextBox.Text Then
                    clsTextBox.Text = "1"
                End If
            End If
        Else
            If Nothing = clsTextBox.Text Then
                clsTextBox.Text = "1"
            End If
        End If
        clsTextBox = Nothing
    End Sub

    ''' <summary>
    ''' 処理説明：計算式の選択に応じた入力項目の設定
    ''' </summary>
    Private Sub cboCalcu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboSelect.TextChanged

        ' With no kind chosen, all inputs are cleared and disabled and the labels and tooltips
        ' return to their Default texts.
        If "" = comboSelect.Text Then
            checkWide.Enabled = False
            textSpecial.Text = ""
            textStart.Text = ""
            textTakeout.Text = ""
            textSpecial.Enabled = False
            textStart.Enabled = False
            textTakeout.Enabled = False
            labelStart.Text = PF_GETXMLSELECTNODESINNERTEXT(
                                    PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                        Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelStart"), "Text" & PF_XMLSTRING_INDEX("Default"))
            ToolTip1.SetToolTip(Me.textStart,
                                PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                                  Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textStart"), "ToolTip" & PF_XMLSTRING_INDEX("Default")))
            labelTakeout.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                                  Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelTakeout"), "Text" & PF_XMLSTRING_INDEX("Default"))
            ToolTip1.SetToolTip(Me.textTakeout,
                                PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                                  Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textTakeout"), "ToolTip" & PF_XMLSTRING_INDEX("Default")))
            Exit Sub
        End If

        ' Labels and tooltips go back to Default every time, so the Cycle texts set for dummy
        ' print do not remain after another kind is chosen.
        labelStart.Text = PF_GETXMLSELECTNODESINNERTEXT(
                            PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelStart"), "Text" & PF_XMLSTRING_INDEX("Default"))
        ToolTip1.SetToolTip(Me.textStart,
                            PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                              Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textStart"), "ToolTip" & PF_XMLSTRING_INDEX("Default")))
        labelTakeout.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                              Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelTakeout"), "Text" & PF_XMLSTRING_INDEX("Default"))
        ToolTip1.SetToolTip(Me.textTakeout,
                            PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                              Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textTakeout"), "ToolTip" & PF_XMLSTRING_INDEX("Default")))

        checkWide.Enabled = True

        Select Case comboSelect.Text
            Case "部分列"
                textStart.Enabled = True
                textTakeout.Enabled = True
                ' Defaults are filled only when there is no saved setting, so values loaded from
                ' an existing setting are kept.
                If "" = PD_PRINTIMAGE_SET.sCALCULATION Then
                    textStart.Text = "1"
                    textTakeout.Text = PD_PRINTIMAGE_SET.sLENG.ToString
                End If
                textSpecial.Enabled = False
                textSpecial.Text = ""
            Case "０=空白"
                textStart.Text = "1"
                textStart.Enabled = False
                textTakeout.Enabled = False
                textSpecial.Enabled = False
                textSpecial.Text = ""
            ' These kinds use a fixed two-character take-out starting at position 1.
            Case "日", "日固定", "月", "月固定", "和暦", "和暦固定", "西暦2桁"
                textStart.Enabled = False
                textStart.Text = "1"
                textTakeout.Enabled = False
                textTakeout.Text = "2"
                textSpecial.Enabled = False
                textSpecial.Text = ""
            Case "西暦4桁"
                textStart.Enabled = False
                textStart.Text = "1"
                textTakeout.Enabled = False
                textTakeout.Text = "4"
                textSpecial.Enabled = False
                textSpecial.Text = ""
            Case "漢数字", "印刷+1", "複行集計表示"
                textStart.Enabled = False
                textStart.Text = "1"
                textTakeout.Enabled = False
                textTakeout.Text = PD_PRINTIMAGE_SET.sLENG.ToString
                textSpecial.Enabled = False
                textSpecial.Text = ""
            Case "特殊"
                textStart.Enabled = False
                textStart.Text = "1"
                textTakeout.Enabled = True
                ' The take-out is reset to the item length even when a setting is being edited.
                ' Load sets the saved take-out only after the combo text, so the saved value still
                ' wins there.
                textTakeout.Text = PD_PRINTIMAGE_SET.sLENG.ToString
                textSpecial.Enabled = True
                ' With no saved setting, the expression defaults to a reference to this item.
                ' Fixed-text items 301–400 get "[DR]" and 401–500 get "[SR]", and others get the
                ' padded field number, so 12 becomes "[012]".
                If "" = PD_PRINTIMAGE_SET.sCALCULATION Then
                    Select Case PD_PRINTIMAGE_SET.sDATATYPE
                        Case 5  '固定文字
                            Select Case PD_PRINTIMAGE_SET.sFILDSNO
                                Case 301 To 400
                                    textSpecial.Text = "[DR]"
                                Case 401 To 500
                                    textSpecial.Text = "[SR]"
                                Case Else
                                    textSpecial.Text = "[" & Format(PD_PRINTIMAGE_SET.sFILDSNO, "000") & "]"
                            End Select
                        Case Else
                            textSpecial.Text = "[" & Format(PD_PRINTIMAGE_SET.sFILDSNO, "000") & "]"
                    End Select
                End If
            ' Dummy print reuses the start and take-out boxes with Cycle labels and tooltips. The
            ' defaults are 0 and "3.0", in the one-decimal form that OK stores as tenths.
            Case "ダミー印刷"
                labelStart.Text = PF_GETXMLSELECTNODESINNERTEXT(
                                    PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                        Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelStart"), "Text" & PF_XMLSTRING_INDEX("Cycle"))
                ToolTip1.SetToolTip(Me.textStart,
                                    PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                                      Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textStart"), "ToolTip" & PF_XMLSTRING_INDEX("Cycle")))
                labelTakeout.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                                      Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelTakeout"), "Text" & PF_XMLSTRING_INDEX("Cycle"))
                ToolTip1.SetToolTip(Me.textTakeout,
                                    PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                                                      Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textTakeout"), "ToolTip" & PF_XMLSTRING_INDEX("Cycle")))

                textStart.Enabled = True
                textTakeout.Enabled = True
                If "" = PD_PRINTIMAGE_SET.sCALCULATION Then
                    textStart.Text = "0"
                    textTakeout.Text = (3.0F).ToString("0.0")
                End If
                textSpecial.Enabled = False
                textSpecial.Text = ""
        End Select

    End Sub

    ''' <summary>
    ''' Stops the Enter key press from reaching the special expression box itself.
    ''' </summary>
    Private Sub txtCalcu_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles textSpecial.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Fixed-text items numbered above 300 allow only 特殊. Any other choice shows a message and
    ''' clears the selection. Clearing raises this event again with empty text, which returns at the
    ''' Nothing check.
    ''' </summary>
    Private Sub comboSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboSelect.SelectedIndexChanged
        Select Case PD_PRINTIMAGE_SET.sDATATYPE
            Case 5 '固定文字
                Select Case PD_PRINTIMAGE_SET.sFILDSNO
                    Case Is > 300
                        If Nothing = comboSelect.Text Then
                            Exit Sub
                        End If
                        If "特殊" = comboSelect.Text Then
                        Else
                            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
                                                "Control",
                                                    "Item" & PF_XMLSTRING_INDEX("comboSelect"),
                                                    "MsgBox" & PF_XMLSTRING_INDEX("Option"))
                            comboSelect.SelectedItem = Nothing
                        End If
                End Select
        End Select

    End Sub
End Class
