''' <summary>
''' A dialog that lets the user pick up to 30 fields from the rows of BasConst.PD_DATATABLE_MASKBAS,
''' then returns the picks through csRequired. On load, each row becomes a list item with its F_No
''' as the text and its F_Name as a subitem. Any entries already in csRequired are then selected
''' again. OK turns the selection back into the same semicolon-separated format, or refuses and
''' shows a message when more than 30 items are selected. Cancel empties csRequired. The caller sets
''' csRequired before showing the dialog and reads it after the dialog returns.
''' </summary>
Public Class dSRequired

    Public Property csRequired As String

    Private Sub dSRequired_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load


        '// フォーム名称
        Me.Name = "dSRequired"


        '// フォームテキスト
        Me.Text = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
            "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '// ポップアップフォントを割り当てる
        Me.Font = BasConst.PD_FONT_POPUP

        '// フォームコントロールの設定
        Try
            ' Any exception from the shared control setup is swallowed, so the list is still
            ' filled even if the message XML lacks entries for this form.
            BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1, Nothing)
        Catch ex As Exception

        End Try


        listField.Font = Me.Font

        Dim lvitm As New ListViewItem()

        With listField

            .MultiSelect = True

            '//項目のデザインデータを設定
            For intI = 0 To BasConst.PD_DATATABLE_MASKBAS.Rows.Count - 1
                ' A new item is created for each row, so the instance made before the loop is
                ' replaced and never added.
                lvitm = New ListViewItem
                lvitm.Text = BasConst.PD_DATATABLE_MASKBAS.Rows(intI).Item("F_No").ToString()
                lvitm.SubItems.Add(BasConst.PD_DATATABLE_MASKBAS.Rows(intI).Item("F_Name").ToString())
                .Items.Add(lvitm)
            Next

        End With

        If csRequired <> "" Then
            Dim fsplit() As String

            ' csRequired holds tokens such as "F005;F012", in the same format that buttonOK_Click
            ' writes.
            fsplit = csRequired.Split(";"c)

            With listField

                For intI = 0 To fsplit.Length - 1
                    ' Substring(1) drops the leading "F" and Integer.Parse removes the zero
                    ' padding, so "F005" becomes "5". That text is searched as an exact,
                    ' case-insensitive match on item text only, not subitems. Tokens with no
                    ' matching item are skipped.
                    If .FindItemWithText(Integer.Parse(fsplit(intI).Substring(1)).ToString(), False, 0, False) IsNot Nothing Then
                        listField.Items(.FindItemWithText(Integer.Parse(fsplit(intI).Substring(1)).ToString(), False, 0, False).Index).Selected = True
                    End If
                Next intI

            End With

        End If

    End Sub

    Private Sub buttonOK_Click(sender As System.Object, e As System.EventArgs) Handles buttonOK.Click

        ' The count picks the outcome: none selected returns an empty string, more than 30 keeps
        ' the dialog open, and anything else builds the list.
        Select Case listField.SelectedIndices.Count
            Case 0

                csRequired = ""

            Case Is > 30

                Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
                             "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("Excess"),
                             Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Leaving here skips setting DialogResult and closing, so the user can reduce the
                ' selection and press OK again.
                Exit Sub
            Case Else

                Dim sData As String = ""

                With listField
                    For intI = 0 To .SelectedIndices.Count - 1
                        If "" <> sData Then
                            sData = sData & ";"
                        End If
                        ' Each number is padded to three digits after "F", so items "5" and "12"
                        ' give "F005;F012", which the load code can parse again.
                        sData = sData & "F" & Integer.Parse(.SelectedItems(intI).Text).ToString("000")

                    Next intI
                End With

                csRequired = sData

        End Select

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Clearing csRequired means a cancelled dialog leaves the same value as an OK with nothing
    ''' selected, so the caller must check DialogResult to tell them apart.
    ''' </summary>
    Private Sub buttonCancel_Click(sender As System.Object, e As System.EventArgs) Handles buttonCancel.Click

        '// キャンセル
        csRequired = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub


    Private Sub listField_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles listField.MouseClick

        With listField
            ' This only warns when a click takes the selection past 30. The selection itself stays
            ' as it is, and OK enforces the limit.
            If .SelectedIndices.Count > 30 Then

                Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
                     "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("Excess"),
                     Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            End If
        End With
    End Sub

End Class
