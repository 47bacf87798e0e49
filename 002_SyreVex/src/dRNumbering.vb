''' <summary>
''' Collects the settings for a numbering run and hands them back to the caller through customField,
''' customSelect and customStart. Load fills the field list with the numeric fields from
''' PD_DATATABLE_MASKBAS. It fills the source list with one entry per counter row, followed by a
''' final explicit-start entry that enables the start box. buttonRun validates the inputs in turn,
''' stores them, asks for confirmation and closes with DialogResult OK. buttonNumber opens
''' dRNumberTable on the counter family picked in the source list.
''' </summary>
Public Class dRNumbering

    Property customField As String = ""
    Property customSelect As String = ""
    Property customStart As Integer = 0

    ''' <summary>
    ''' ALT+TABで戻った時にEnterですぐにボタンが押されないよう調整したキーイベント処理
    ''' </summary>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        '押下されたのがボタンコントロールならフォームの処理に任せる
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        End If

        Const MODKEY As Keys = Keys.Alt Or Keys.Control
        ' Enterのみかを調べる
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And MODKEY) = 0 Then
            ' ShiftキーによりTabとShift+Tabを入れ替える
            Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            ' イベント発生しない
            Return True
        End If

        ' Every other key reaches the normal dialog handling here, and so does Enter with Alt or
        ' Ctrl.
        Return MyBase.ProcessDialogKey(keyData)

    End Function

    Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click

        Dim vMsgBox As New basXML.PD_XML_MSGBOX_TYPE()

        ' The checks run in order: field, then source, then start value. The first failure shows
        ' its message and stops before anything is stored.
        If comboField.Text = "" Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"),
                                "MsgBox" & basXML.PF_XMLSTRING_INDEX("NothingField"),
                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        If comboSelect.Text = "" Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"),
                                "MsgBox" & basXML.PF_XMLSTRING_INDEX("NothingSelect"),
                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        ' Only the last source entry, the explicit start, needs a numeric start value. Load adds
        ' it last, so this index test depends on that order.
        If comboSelect.SelectedIndex = comboSelect.Items.Count - 1 Then
            If Not IsNumeric(textStart.Text) Then
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                            "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"),
                            "MsgBox" & basXML.PF_XMLSTRING_INDEX("NothingStart"),
                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Exit Sub
            End If
        End If

        customField = comboField.Text
        customSelect = comboSelect.Text
        ' After any selection, counter entries hold the "1" set by
        ' comboSelect_SelectedIndexChanged, so customStart is 1 for them. An empty box gives 0.
        If textStart.Text = "" Then
            customStart = 0
        Else
            ' CInt rounds decimals to even, so "2.5" gives 2. Non-numeric text is stopped above.
            customStart = CInt(textStart.Text)
        End If

        vMsgBox = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                    "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"),
                                    "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run"),
                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        ' The field name is put in front of the configured confirmation text. If the answer is No,
        ' the dialog stays open, but the three properties have already been overwritten above.
        If MsgBoxResult.No = MsgBox(comboField.Text & vMsgBox.sMSGTEXT, vMsgBox.sMSGSTYLE, vMsgBox.sMSGTITLE) Then
            Exit Sub
        End If

        ' Setting OK before Close is what tells the caller of ShowDialog that the properties hold
        ' a confirmed choice.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

    Private Sub dRNumbering_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.Name = "dRNumbering"

        Me.Text = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                         "Form", "Text",
                                         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        Me.Font = BasConst.PD_FONT_POPUP

        Try
            BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing)
        Catch ex As Exception

        End Try

        With comboField
            ' The loop starts at row 1, so row 0 of PD_DATATABLE_MASKBAS is never offered. Only
            ' rows whose F_Type equals the compared literal exactly are added.
            For ii As Integer = 1 To BasConst.PD_DATATABLE_MASKBAS.Rows.Count - 1 Step 1
                If "数値" = BasConst.PD_DATATABLE_MASKBAS.Rows(ii).Item("F_Type").ToString Then
                    .Items.Add(BasConst.PD_DATATABLE_MASKBAS.Rows(ii).Item("F_Name"))
                End If
            Next ii
        End With

        With comboSelect

            Dim vDT As DataTable = New DataTable
            Dim vSL As String = "Select * From SHFdCnt Order By FdNo"
            Dim vDA As New OleDb.OleDbDataAdapter(vSL, BasConst.PDCONNECTION_HOJYO)
            vDA.Fill(vDT)
            ' This loop also starts at 1. For example, a counter table with 4 rows yields entries
            ' numbered 1 to 3, so each entry's number is its row index.
            For ii As Integer = 1 To vDT.Rows.Count - 1 Step 1
                .Items.Add("システム連番" & ii)
            Next
            vDT = New DataTable
            vSL = "Select * From SMDtCnt Order By DtNo"
            vDA = New OleDb.OleDbDataAdapter(vSL, BasConst.PD_connection_DATA)
            vDA.Fill(vDT)
            For ii As Integer = 1 To vDT.Rows.Count - 1 Step 1
                .Items.Add("データ別連番" & ii)
            Next
            vDT.Dispose()
            vDA.Dispose()

            ' This must stay the last item, because buttonRun and comboSelect_SelectedIndexChanged
            ' find it by the index Count - 1.
            .Items.Add("初期値指定")
        End With

        ' The start box is usable only while the explicit-start entry is selected.
        labelStart.Enabled = False
        textStart.Enabled = False

    End Sub

    Private Sub comboSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboSelect.SelectedIndexChanged

        ' Both branches reset the start to "1", so switching entries discards any typed start
        ' value.
        If comboSelect.SelectedIndex = comboSelect.Items.Count - 1 Then
            labelStart.Enabled = True
            textStart.Enabled = True
            textStart.Text = "1"
        Else
            labelStart.Enabled = False
            textStart.Enabled = False
            textStart.Text = "1"
        End If

    End Sub

    Private Sub buttonNumber_Click(sender As Object, e As EventArgs) Handles buttonNumber.Click

        Dim vMsgBox As New basXML.PD_XML_MSGBOX_TYPE()
        Dim vTable As String = ""

        ' The first four characters identify the counter family, and both prefixes are exactly
        ' four characters long. The explicit-start entry or an empty selection falls through to
        ' the message branch.
        Select Case Microsoft.VisualBasic.Left(comboSelect.Text, 4)
            Case "システム"
                vTable = "System"
            Case "データ別"
                vTable = "Data"
            Case Else
                vMsgBox = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                                     "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonNumber"),
                                                     "MsgBox" & basXML.PF_XMLSTRING_INDEX("NothingField"),
                                                     Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                MsgBox(comboField.Text & vMsgBox.sMSGTEXT, vMsgBox.sMSGSTYLE, vMsgBox.sMSGTITLE)
                Exit Sub
        End Select

        ' dRNumberTable treats any customTable other than "System" as the data counter table, so
        ' "Data" selects SMDtCnt. Edits saved there are not reread here, so the source list keeps
        ' the entry count from Load.
        Dim vdRNumberTable As New dRNumberTable()
        vdRNumberTable.customTable = vTable
        vdRNumberTable.ShowDialog(Me)

    End Sub

End Class
