''' <summary>
''' Collects up to 100 alternative values for one chosen field and one comparison operator, and
''' turns them into a SQL-style condition in which each filled value becomes a parenthesised test
''' joined by Or. On Shown the form builds 100 numbered label/text-box pairs, shows ten at a time
''' and fills the field list; choosing a field reloads the operator list for that field's data
''' category. The scroll bar's value is the first visible row, and sTxtScl repositions the rows
''' whenever it changes, while arrow and Enter keys in a text box step focus between rows and nudge
''' the scroll bar. OK (button or F5) validates, builds the condition and picks the table, storing
''' them in the three public properties before closing with DialogResult.OK; Cancel (button or F12)
''' closes with DialogResult.Cancel.
''' </summary>
Public Class dRSelectOR

    ''' <summary>
    ''' Finished condition text, e.g. "(F007 = 5) Or (F007 = 8)"; set only when OK succeeds.
    ''' </summary>
    Public Property customSQL As String = ""
    ''' <summary>
    ''' True when the chosen field's mask row has F_Dnp "True", which also selects the Lines variant
    ''' of the table.
    ''' </summary>
    Public Property customLin As Boolean = False
    ''' <summary>
    ''' Table name picked from PD_SYORI.sMenuRet; stays empty for menus other than MS0201, MS0401
    ''' and MS0301.
    ''' </summary>
    Public Property customTbl As String = ""

    ' Pageupdown(キー上下)でフォーカスを移動し、キー上下でスクロールバー
    Private Sub textOR_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) 
        '
        Select Case e.KeyCode

            ' 行データの上下
            Case System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Enter
                ' The Tag holds the row number given in Shown, so row 100 has no row below and the
                ' key is ignored.
                If CType(sender, System.Windows.Forms.TextBox).Tag.ToString = "100" Then
                    '
                Else
                    ' If the next row is scrolled out of view, the scroll bar advances by one
                    ' first; its ValueChanged handler calls sTxtScl, so the row becomes visible
                    ' before it takes focus.
                    If Not (Me.Controls("textOR" & CInt(CType(sender, System.Windows.Forms.TextBox).Tag) + 1)).Visible Then
                        With VScrollBar1
                            ' A value v shows rows v to v+9, so 91 is the value at which rows
                            ' 91-100 fill the ten slots.
                            If .Value = 91 Then
                                .Value = 1
                            Else
                                .Value = .Value + 1
                            End If
                        End With
                    End If
                    Me.Controls("textOR" & CInt(CType(sender, System.Windows.Forms.TextBox).Tag) + 1).Focus()
                End If

                ' 行データの上下

            Case System.Windows.Forms.Keys.Up
                ' Row 1 has no row above, so Up does nothing there.
                If CType(sender, System.Windows.Forms.TextBox).Tag.ToString = "1" Then
                    '
                Else
                    ' Stepping the value down by one brings the row above back into view; value 1
                    ' is already the top.
                    If Not (Me.Controls("textOR" & CInt(CType(sender, System.Windows.Forms.TextBox).Tag) - 1)).Visible Then
                        With VScrollBar1
                            If .Value <> 1 Then .Value = .Value - 1
                        End With
                    End If
                    Me.Controls("textOR" & CInt(CType(sender, System.Windows.Forms.TextBox).Tag) - 1).Focus()
                End If

        End Select
        '
    End Sub

    Private Sub S_BUTTON_OK()

        Dim strMessage As PD_XML_MSGBOX_TYPE = Nothing
        Dim blnFnd As Boolean

        '検索項目未選択
        If Nothing = comboField.Text Then
            ' VB compares Nothing to a String as an empty string, so an empty field box also lands
            ' here and shows the message read from the XML.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboField"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        '比較式未選択
        If Nothing = comboEnzan.Text Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboEnzan"), "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        blnFnd = False
        ' At least one of the 100 boxes must hold text; the first non-empty one ends the search.
        For inxR As Integer = 1 To 100
            If CType(Me.Controls("textOR" & CStr(inxR)), System.Windows.Forms.TextBox).Text <> "" Then
                blnFnd = True
                Exit For
            End If
        Next

        If blnFnd = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("NothingOR"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        '
        Dim blnLinN As Boolean = False

        '
        Dim strToHF As String = ""

        Dim strFDNm As String = ""
        Dim strType As String = ""
        ' The fixed names map straight to their columns and types; every other name is looked up
        ' in the mask table by F_Name.
        Select Case CType(Me.Controls("comboField"), System.Windows.Forms.ComboBox).Text
            Case "登録番号"
                strFDNm = "D_No"
                strType = "数値"
            Case "印刷日時"
                strFDNm = "Print_Date"
                strType = "日付"
            Case "作業連番"
                strFDNm = "W_No"
                strType = "数値"
            Case Else
                '
                For fX As Integer = 0 To PD_DATATABLE_MASKALL.Rows.Count - 1
                    If PD_DATATABLE_MASKALL.Rows(fX).Item("F_Name").ToString =
                        CType(Me.Controls("comboField"), System.Windows.Forms.ComboBox).Text Then
                        ' The column name is "F" plus F_No padded to three digits, e.g. F_No 7
                        ' gives "F007".
                        strFDNm = "F" & Format(CType(PD_DATATABLE_MASKALL.Rows(fX).Item("F_No").ToString, Integer), "000")
                        strType = PD_DATATABLE_MASKALL.Rows(fX).Item("F_Type").ToString
                        '
                        If PD_DATATABLE_MASKALL.Rows(fX).Item("F_Dnp").ToString = "True" Then
                            blnLinN = True
                        End If
                        Exit For
                    End If
                Next
                '
        End Select
        '
        Dim strSQL As String = ""
        ' The delimiter follows the field type: quotes for text types, # for date types, and none
        ' for numbers, checks and anything else.
        Select Case strType
            Case "文字列", "メモ", "メモ画像"
                strSQL = "'"
            Case "日付", "日時"
                strSQL = "#"
            Case Else
        End Select
        '

        Dim strTbl As String = ""

        ' The menu code chooses between the DM and DH table families; blnLinN then picks the Lines
        ' variant within it.
        Select Case PD_SYORI.sMenuRet
            Case "MS0201", "MS0401"
                If (blnLinN = True) Then
                    strTbl = "DMDataLines"
                Else
                    strTbl = "DMData"
                End If
            Case "MS0301"
                If (blnLinN = True) Then
                    strTbl = "DHDataLines"
                Else
                    strTbl = "DHData"
                End If
            Case Else
                ' なにもなし
        End Select

        Dim strRec As String = ""
        ' Each non-empty box adds one parenthesised condition, and " Or " goes before every
        ' condition after the first.
        For inxR As Integer = 1 To 100
            If CType(Me.Controls("textOR" & CStr(inxR)), System.Windows.Forms.TextBox).Text <> "" Then
                If strRec <> "" Then
                    strRec = strRec & " Or "
                End If

                Dim strRaw As String = CType(Me.Controls("textOR" & CStr(inxR)), System.Windows.Forms.TextBox).Text
                Dim strVal As String = strRaw
                Dim strDlm As String = strSQL
                Dim dtmTmp As Date
                Dim decTmp As Decimal
                Dim intTmp As Integer
                ' Inside quotes, each single quote is doubled so the value stays one literal, e.g.
                ' c'd becomes 'c''d'.
                If strSQL = "'" Then
                    strVal = strVal.Replace("'", "''")
                ElseIf strSQL = "#" Then
                    ' A parseable date is rewritten in a fixed invariant format inside #...#; text
                    ' that isn't a date falls back to a quoted string.
                    If Not Date.TryParse(strRaw, dtmTmp) Then
                        strDlm = "'"
                        strVal = strRaw.Replace("'", "''")
                    Else
                        strVal = dtmTmp.ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
                    End If
                ElseIf Not Decimal.TryParse(strRaw, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, decTmp) Then
                    strDlm = "'"
                    strVal = strRaw.Replace("'", "''")
                End If

                Dim strInt As String
                ' strInt feeds only the year, month and day operators: an integer goes in as
                ' digits, anything else as a quoted literal passed to Cint.
                If Integer.TryParse(strRaw, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, intTmp) Then
                    strInt = intTmp.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    strInt = "'" & strRaw.Replace("'", "''") & "'"
                End If

                Select Case CType(Me.Controls("comboEnzan"), System.Windows.Forms.ComboBox).Text
                    Case "一致"
                        ' For a check field, only the exact text チェックなし means False; any other
                        ' text in the box tests for True.
                        If strType = "チェック" Then
                            If strVal = "チェックなし" Then
                                strRec = strRec & "(" & strFDNm & " = False)"
                            Else
                                strRec = strRec & "(" & strFDNm & " = True)"
                            End If
                        Else
                            strRec = strRec & "(" & strFDNm & " = " &
                                                    strDlm & strVal & strDlm & ")"
                        End If
                    Case "不一致"
                        ' The negative operators and 以下 and 未満 add an Is Null alternative, so rows
                        ' with no value in the field match as well.
                        strRec = strRec & "((" & strFDNm & " <> " &
                                                    strDlm & strVal & strDlm & ") Or ([" & strFDNm & "] Is Null))"
                    Case "先頭一致"
                        ' Like patterns put % after, before or around the value; e.g. 含む with ab
                        ' on F007 gives "(F007 Like '%ab%')".
                        strRec = strRec & "(" & strFDNm & " Like " &
                                                    strDlm & strVal & "%" & strDlm & ")"
                    Case "先頭不一致"
                        strRec = strRec & "((" & strFDNm & " Not Like " &
                                                    strDlm & strVal & "%" & strDlm & ") Or ([" & strFDNm & "] Is Null))"
                    Case "後方一致"
                        strRec = strRec & "(" & strFDNm & " Like " &
                                                    strDlm & "%" & strVal & strDlm & ")"
                    Case "後方不一致"
                        strRec = strRec & "((" & strFDNm & " Not Like " &
                                                    strDlm & "%" & strVal & strDlm & ") Or ([" & strFDNm & "] Is Null))"
                    Case "含む"
                        strRec = strRec & "(" & strFDNm & " Like " &
                                                    strDlm & "%" & strVal & "%" & strDlm & ")"
                    Case "含まない"
                        strRec = strRec & "((" & strFDNm & " Not Like " &
                                                    strDlm & "%" & strVal & "%" & strDlm & ") Or ([" & strFDNm & "] Is Null))"
                    Case "以上"
                        strRec = strRec & "(" & strFDNm & " >= " &
                                                    strDlm & strVal & strDlm & ")"
                    Case "以下"
                        strRec = strRec & "((" & strFDNm & " <= " &
                                                    strDlm & strVal & strDlm & ") Or ([" & strFDNm & "] Is Null))"
                    Case "超過"
                        strRec = strRec & "(" & strFDNm & " > " &
                                                    strDlm & strVal & strDlm & ")"
                    Case "未満"
                        strRec = strRec & "((" & strFDNm & " < " &
                                                    strDlm & strVal & strDlm & ") Or ([" & strFDNm & "] Is Null))"
                    Case "空白"
                        ' 空白 ignores the typed text; each non-empty box still adds the same Is
                        ' Null test.
                        strRec = strRec & "(" & strFDNm & " Is Null)"
                    Case "年で選択"
                        ' Example: 年で選択 with 2020 gives "(Year(F007) = Cint(2020))".
                        strRec = strRec & "(Year(" & strFDNm & ") = Cint(" & strInt & "))"
                    Case "月で選択"
                        strRec = strRec & "(Month(" & strFDNm & ") = Cint(" & strInt & "))"
                    Case "日で選択"
                        strRec = strRec & "(Day(" & strFDNm & ") = Cint(" & strInt & "))"
                    Case Else

                End Select

            End If
        Next

        ' These properties carry the result out of the dialog; they are written only on this path,
        ' just before the dialog closes with OK.
        customSQL = strRec
        customLin = blnLinN
        customTbl = strTbl

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub S_BUTTON_CANCEL()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' F5 and F12 act as the OK and Cancel buttons.
    ''' </summary>
    Private Sub dRSelectOR_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        '
        Select Case e.KeyCode
            Case Keys.F5
                S_BUTTON_OK()
            Case Keys.F12
                S_BUTTON_CANCEL()
            Case Else
                '
        End Select
        '
    End Sub

    Private Sub dRSelectOR_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' フォームコントロールの設定を行う
        Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.Font = PD_FONT_POPUP

        ' Any exception from the control set-up is discarded, so the form still opens.
        Try
            ' コントロール初期設定
            PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing)
        Catch ex As Exception
        End Try
        ' Mono draws no text on a button too low for its line of Japanese text, as キャンセル (the Designer's 23 px; the
        ' text needs 27 with the button's margins): both take the height of キャンセル's text, its PreferredSize once it sizes itself.
        buttonCancel.AutoSize = True
        ' Both buttons get the same height, taken from キャンセル once AutoSize is on.
        buttonOK.Height = buttonCancel.PreferredSize.Height : buttonCancel.Height = buttonOK.Height
        '

    End Sub

    Private Sub comboField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboField.SelectedIndexChanged
        '
        Dim xmlNodeL As Xml.XmlNodeList = Nothing
        '
        Dim sVType = ""
        ' Index 0 is always 登録番号, which Shown places first in the list.
        Select Case CType(Me.Controls("comboField"), System.Windows.Forms.ComboBox).SelectedIndex
            Case 0
                sVType = "Numeric"
            Case Else
                ' 作業連番 sits after the last mask row, so it must be handled before the row lookup,
                ' where SelectedIndex - 1 would equal Rows.Count and fall outside the table.
                If Me.comboField.Text = "作業連番" Then
                    sVType = "Numeric"
                Else
                    '
                    With PD_DATATABLE_MASKALL
                        ' List positions 1 onward follow the mask rows in order, so row
                        ' SelectedIndex - 1 belongs to the chosen entry; its F_Type is mapped to
                        ' one of the four operator categories.
                        Select Case CType(.Rows(CType(Me.Controls("comboField"), System.Windows.Forms.ComboBox).SelectedIndex - 1).Item("F_Type").ToString, String)
                            Case "数値"
                                sVType = "Numeric"
                            Case "日付", "日時"
                                sVType = "Date"
                            Case "チェック"
                                sVType = "Check"
                            Case Else
                                sVType = "String"
                        End Select
                    End With
                    '
                End If
        End Select

        ' The category name selects which operator list is read from the message XML.
        xmlNodeL = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "ComboBoxList" & PF_XMLSTRING_INDEX(sVType), "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '
        With CType(Me.Controls("comboEnzan"), System.Windows.Forms.ComboBox)
            ' The list is cleared first, so choosing another field replaces the operators rather
            ' than adding to them.
            .Items.Clear()
            For inxL As Integer = 0 To xmlNodeL.Count - 1
                .Items.Add(xmlNodeL.Item(inxL).FirstChild.InnerText)
            Next
        End With

    End Sub

    ''' <summary>
    ''' Shows the ten rows starting at intIdx and hides all others, e.g. intIdx 5 shows rows 5-14,
    ''' with row 5 just below the separator line and each later row 30 pixels lower.
    ''' </summary>
    Private Sub sTxtScl(intIdx As Integer)

        Dim intYs As Integer = LineShape1.Y1 + 10                       ' テキスト行開始

        Dim intLw As Integer = 10
        Dim intCw As Integer = 40
        Dim intTw As Integer = Me.ClientSize.Width - intCw - VScrollBar1.Width - 5

        Dim intTbc As Integer = 0

        Try
            '
            For inxR As Integer = 1 To 100
                ' intTbc counts the rows placed so far; after ten, every remaining row is hidden.
                If intTbc < 10 Then
                    '
                    If intIdx > inxR Then   ' 画面より上
                        CType(Me.Controls("labelOR" & CStr(inxR)), System.Windows.Forms.Label).Visible = False
                        CType(Me.Controls("textOR" & CStr(inxR)), System.Windows.Forms.TextBox).Visible = False
                    Else                    ' 画面内 or 以下
                        '
                        With CType(Me.Controls("labelOR" & CStr(inxR)), System.Windows.Forms.Label)
                            .Visible = True
                            .Top = intYs
                        End With
                        '
                        With CType(Me.Controls("textOR" & CStr(inxR)), System.Windows.Forms.TextBox)
                            .Visible = True
                            ' The text box sits 2 pixels above its label, the same offset Shown
                            ' uses.
                            .Top = intYs - 2
                        End With
                        '
                        intTbc = intTbc + 1
                        intYs = intYs + 30
                    End If

                Else                    ' 画面以下
                    CType(Me.Controls("labelOR" & CStr(inxR)), System.Windows.Forms.Label).Visible = False
                    CType(Me.Controls("textOR" & CStr(inxR)), System.Windows.Forms.TextBox).Visible = False
                End If
                '
            Next

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    Private Sub VScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar1.ValueChanged
        ' The scroll bar's value is the first visible row number.
        sTxtScl(VScrollBar1.Value)
    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        S_BUTTON_OK()
    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        S_BUTTON_CANCEL()
    End Sub

    Private Sub dRSelectOR_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Refresh draws the form before the 100 row pairs are built.
        Me.Refresh()

        ' 描画開始位置
        Dim intYs As Integer = comboEnzan.Top + comboEnzan.Height + 20
        Dim intXs As Integer = 5
        ' The label column is wide enough for a three-digit row number such as 100, plus 5 pixels.
        Dim intLw As Integer = 5 + PF_STRINGWIDTH(Me.Font, "000", 0)
        Dim intCw As Integer = 5 + intLw
        Dim intTw As Integer = Me.ClientSize.Width - intCw - VScrollBar1.Width - 5

        For inxR As Integer = 1 To 100
            Dim newLabel As New Label
            newLabel.Name = "labelOR" & inxR
            newLabel.Text = inxR.ToString
            newLabel.Left = intXs
            newLabel.Top = intYs
            newLabel.Width = intLw
            newLabel.TextAlign = ContentAlignment.MiddleCenter
            Me.Controls.Add(newLabel)

            Dim newText As New TextBox
            newText.Name = "textOR" & inxR
            ' The Tag is the row number that textOR_KeyDown uses to find the neighbouring box by
            ' name.
            newText.Tag = inxR
            newText.Left = intCw
            newText.Top = intYs - 2
            newText.Width = intTw
            Me.Controls.Add(newText)

            AddHandler newText.KeyDown, AddressOf textOR_KeyDown                                 ' KeyDown追加

            intYs = intYs + 30                          ' 次の画面位置

            ' After the tenth row, the client height is cut to fit exactly ten rows, which is how
            ' many sTxtScl shows at once.
            If inxR = 10 Then
                '
                Me.ClientSize = New Size(Me.ClientSize.Width, intYs - 2) '←高さ FormSize
                '
            End If

            ' Rows 11-100 start hidden until scrolling brings them in.
            If inxR > 10 Then
                newLabel.Visible = False
                newText.Visible = False
            End If

        Next

        '
        With Me.VScrollBar1
            .Height = Me.ClientSize.Height - .Top - 3
            ' The range 1-100 matches the row numbers, since the value is passed to sTxtScl as the
            ' first visible row.
            .Minimum = 1
            .Maximum = 100
            .Value = 1
        End With
        '

        Dim dtbTmp As String()

        ' The array holds 登録番号, one entry per mask row and, for MS0301 only, 作業連番; e.g. 3 mask
        ' rows give ReDim dtbTmp(3), four entries, or ReDim dtbTmp(4) for MS0301.
        If PD_SYORI.sMenuRet = "MS0301" Then
            ReDim dtbTmp(PD_DATATABLE_MASKALL.Rows.Count + 1)
        Else
            ReDim dtbTmp(PD_DATATABLE_MASKALL.Rows.Count)
        End If

        dtbTmp(0) = "登録番号"
        For inxM As Integer = 0 To PD_DATATABLE_MASKALL.Rows.Count - 1
            dtbTmp(inxM + 1) = PD_DATATABLE_MASKALL.Rows(inxM).Item(1).ToString
        Next
        If PD_SYORI.sMenuRet = "MS0301" Then
            dtbTmp(PD_DATATABLE_MASKALL.Rows.Count + 1) = "作業連番"
        End If
        '
        Me.comboField.Items.AddRange(dtbTmp)

        Dim ctlTx1 As System.Windows.Forms.TextBox = CType(Me.Controls("textOR" & 1), System.Windows.Forms.TextBox)

        ' 区切り線
        With Me.LineShape1
            .X1 = 0
            ' The separator sits 10 pixels above the first text box, and sTxtScl lays out rows
            ' from this line's Y1.
            .Y1 = ctlTx1.Top - 10
            .X2 = Me.VScrollBar1.Left - 5
            .Y2 = ctlTx1.Top - 10
            .Enabled = False
        End With

    End Sub

End Class
