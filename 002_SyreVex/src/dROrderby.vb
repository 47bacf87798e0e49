''' <summary>
''' A modal dialog that builds a comma-separated sort specification from a list of fields. On load
''' it lists the fields: code 0 for the registration number, codes 1 to n for the rows of
''' PD_DATATABLE_MASKBAS, and code 501 only under menu MS0401. It then rebuilds the chosen-order
''' list from any customOrderby the caller set before showing the form. The ascending and descending
''' buttons append entries whose second subitem holds a clause such as "D_No Asc", "W_No Desc" or
''' "F007 Asc". Run joins those clauses back into customOrderby and closes with OK.
''' </summary>
Friend Class dROrderby
    ''' <summary>
    ''' Starts as an empty string, which VB's string comparison treats as equal to Nothing, so Load
    ''' shows no preset entries.
    ''' </summary>
    Private _customOrderby As String = ""
    Public Property customOrderby() As String
        Get
            Return _customOrderby
        End Get
        Set(ByVal Value As String)
            _customOrderby = Value
        End Set
    End Property

    Private Sub dROrderby_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load

        ' The name is set before the XML lookups because they key on Me.Name.
        Me.Name = "dROrderby"
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, _
                                   "DspMessage", Me.Name, _
                                   "Form", "Text", , , , , , , )
        Me.Font = PD_FONT_POPUP
        ' Any exception from the control text setup is caught and ignored, so the form still
        ' opens.
        Try
            PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, _
                                    Me.Name, _
                                    Me, _
                                    Me.ToolTip1, )
        Catch ex As Exception

        End Try

        listField.Font = Me.Font
        listOrderby.Font = Me.Font

        Dim item As New ListViewItem
        With listField
            item.Text = (0).ToString
            item.SubItems.Add("登録番号")
            .Items.Add(item)
            ' Each field code is the 1-based row position, so code n reads row n-1. This keeps
            ' codes 0 and 501 free for the fixed entries.
            For i As Integer = 1 To PD_DATATABLE_MASKBAS.Rows.Count
                item = New ListViewItem
                item.Text = i
                item.SubItems.Add(PD_DATATABLE_MASKBAS.Rows(i - 1).Item("F_Name").ToString)
                .Items.Add(item)
            Next i

            If PD_SYORI.sMenuRet = "MS0401" Then
                item = New ListViewItem
                item.Text = CStr(501)
                item.SubItems.Add("作業連番")
                .Items.Add(item)
            End If

        End With

        ' Covers both Nothing and "", since VB compares them as equal.
        If customOrderby = Nothing Then Exit Sub
        Dim fUseCode As String = Nothing
        ' Run always ends the string with a comma, so the last piece is empty and is skipped
        ' below.
        Dim rowList() As String = customOrderby.Split(","c)
        For i As Integer = 0 To rowList.Length - 1
            If rowList(i) = Nothing Then Continue For
            Dim Item2 As New ListViewItem

            ' Entries are recognised by substring, and any entry without "Asc" is shown as
            ' descending.
            If rowList(i).Contains("D_No") Then
                If rowList(i).Contains("Asc") Then
                    Item2.Text = "登録番号 [昇順]"
                Else
                    Item2.Text = "登録番号 [降順]"
                End If
                Item2.SubItems.Add(rowList(i))

            ElseIf rowList(i).Contains("W_No") Then
                If rowList(i).Contains("Asc") Then
                    Item2.Text = "作業連番 [昇順]"
                Else
                    Item2.Text = "作業連番 [降順]"
                End If
                Item2.SubItems.Add(rowList(i))

            Else
                ' Characters 2 to 4 after trimming are parsed as the field code. For example,
                ' "F012 Desc" gives "012", then 12, then "12", which matches the listField item
                ' whose text is "12".
                fUseCode = CInt(rowList(i).Trim.Substring(1, 3)).ToString
                For j As Integer = 0 To listField.Items.Count - 1
                    If fUseCode = listField.Items.Item(j).Text Then
                        If rowList(i).Contains("Asc") Then
                            Item2.Text = listField.Items.Item(j).SubItems(1).Text & " [昇順]"
                        Else
                            Item2.Text = listField.Items.Item(j).SubItems(1).Text & " [降順]"
                        End If
                        Item2.SubItems.Add(rowList(i))
                        Exit For
                    End If
                Next
            End If
            listOrderby.Items.Add(Item2)

        Next

    End Sub

    Private Sub buttonAsc_Click(sender As Object, e As EventArgs) Handles buttonAsc.Click

        ' With no selection the click does nothing, and only the first selected field is used.
        If listField.SelectedItems.Count = 0 Then Exit Sub

        Dim item As New ListViewItem
        item = listField.SelectedItems.Item(0)

        If listOrderby.Items.Count > 0 Then
            For i As Integer = 0 To listOrderby.Items.Count - 1
                ' An entry counts as a duplicate when its display text is the field name followed by
                ' " [", so the same field cannot be added in either direction.
                If item.SubItems(1).Text & " [" = Microsoft.VisualBasic.Left(listOrderby.Items(i).Text, Len(item.SubItems(1).Text) + 2) Then
                    ' A duplicate shows the overlap message and adds nothing.
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                                    "DspMessage", Me.Name, "Control", _
                                    "Item" & PF_XMLSTRING_INDEX(NameOf(buttonAsc)), _
                                    "MsgBox" & PF_XMLSTRING_INDEX("Overlap"), , , , , , )
                    Exit Sub
                End If
            Next i
        End If

        Dim setingitem As New ListViewItem

        setingitem.Text = item.SubItems(1).Text & " [昇順]"
        ' Code 0 maps to D_No, 501 to W_No, and any other code to F plus three digits. For
        ' example, code 7 gives "F007 Asc", the form Load parses back.
        Select Case CInt(item.Text)
            Case 0
                setingitem.SubItems.Add("D_No Asc")
            Case 501
                setingitem.SubItems.Add("W_No Asc")
            Case Else
                setingitem.SubItems.Add("F" & Format(CInt(item.Text), "000") & " Asc")
        End Select
        listOrderby.Items.Add(setingitem)

    End Sub

    Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click

        ' An empty order list shows a message and leaves customOrderby unchanged.
        If listOrderby.Items.Count = 0 Then

            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                            "DspMessage", Me.Name, "Control", _
                            "Item" & PF_XMLSTRING_INDEX(NameOf(buttonRun)), _
                            "MsgBox" & PF_XMLSTRING_INDEX("Nothing"), , , , , , )
            Exit Sub
        End If

        Dim sorderby As String = ""
        For i As Integer = 0 To listOrderby.Items.Count - 1
            ' Two entries, "D_No Asc" then "F012 Desc", give "D_No Asc,F012 Desc,". The list order
            ' sets the sort priority.
            sorderby = sorderby & listOrderby.Items(i).SubItems(1).Text & ","
        Next
        Me.customOrderby = sorderby

        ' Setting DialogResult closes the modal dialog and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub buttonDesc_Click(sender As Object, e As EventArgs) Handles buttonDesc.Click

        If listField.SelectedItems.Count = 0 Then Exit Sub

        Dim item As New ListViewItem
        item = listField.SelectedItems.Item(0)

        Dim str As String = item.SubItems(1).Text
        Dim orderText As String = Nothing

        If listOrderby.Items.Count > 0 Then
            For i As Integer = 0 To listOrderby.Items.Count - 1
                orderText = listOrderby.Items(i).Text
                ' PadRight prevents Substring from throwing when an existing entry is shorter than
                ' the field name plus two. The duplicate rule is the same as for the ascending
                ' button.
                If str & " [" = (orderText.PadRight(str.Length + 2)).Substring(0, str.Length + 2) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                                    "DspMessage", Me.Name, "Control", _
                                    "Item" & PF_XMLSTRING_INDEX(NameOf(buttonDesc)), _
                                    "MsgBox" & PF_XMLSTRING_INDEX("Overlap"), , , , , , )
                    Exit Sub
                End If
            Next i
        End If

        Dim setingitem As New ListViewItem

        setingitem.Text = item.SubItems(1).Text & " [降順]"
        Select Case CInt(item.Text)
            Case 0
                setingitem.SubItems.Add("D_No Desc")
            Case 501
                setingitem.SubItems.Add("W_No Desc")
            Case Else
                ' ToString("000") pads the same way as Format, so code 12 gives "F012 Desc".
                setingitem.SubItems.Add("F" & CInt(item.Text).ToString("000") & " Desc")
        End Select
        listOrderby.Items.Add(setingitem)

    End Sub

    Private Sub buttonClear_Click(sender As Object, e As EventArgs) Handles buttonClear.Click

        ' An empty list is left alone without asking for confirmation.
        If listOrderby.Items.Count = 0 Then Exit Sub

        Dim xMsgSet As PD_XML_MSGBOX_TYPE
        ' Only a No answer cancels, and any other result clears the list.
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                                          "DspMessage", Me.Name, "Control", _
                                          "Item" & PF_XMLSTRING_INDEX(NameOf(buttonClear)), _
                                          "MsgBox" & PF_XMLSTRING_INDEX("Run"), , , , , , ) Then
            Exit Sub
        End If

        listOrderby.Items.Clear()

    End Sub

End Class
