''' <summary>
''' Lists the DYData rows still waiting to be applied (Update_Check False and an Update_Date up to
''' today), and on OK copies them into the master tables. Load builds the grid, takes its layout
''' from PD_DATATABLE_MASKBAS through PS_GRIDLOAD, and fills it by a query on the shared data
''' connection. csCount must be set before the form is shown, because only Load reads it, into the
''' hint text. The OK handler runs its statements one after another through the shared PD_SQLWORK
''' string: it copies each masked field into DMData, then into DMDataLines when DYDataLines exists,
''' and last marks the pending rows as applied.
''' </summary>
Public Class dRUpdateRun
    Public Property csCount As Integer = 0
    Private Const C_DGV As String = "gridList"
    Private Sub dRUpdateRun_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim csDataTable As DataTable
        Dim csDataGridView As CS_DATAGRIDVIEW
        Me.KeyPreview = True

        Me.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText
        Me.Font = PD_FONT_POPUP
        ' Mono sizes this fixed dialog without a control box as if it had no caption, but takes its client from the size
        ' it scales to the font with one, so the client lost the caption's height under the buttons: it holds them again.
        Me.ClientSize = New Size(Me.ClientSize.Width, buttonOK.Top + buttonOK.PreferredSize.Height + 2)

        Dim csHint = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX(labelHint.Name), "Text").InnerText
        ' The _DATE_ placeholder gets today's date in the same yyyy/MM/dd form that the queries
        ' compare Update_Date against.
        csHint = csHint.Replace("_DATE_", Date.Today.ToString("yyyy/MM/dd"))
        csHint = csHint.Replace("_COUNT_", csCount)
        labelHint.Text = csHint

        csDataGridView = New CS_DATAGRIDVIEW
        csDataGridView.Name = C_DGV
        csDataGridView.Location = New Point(5, labelHint.Bottom + 5)
        ' The grid fills the gap between the hint and the Cancel button, with 5 pixels to spare on
        ' each side, since 10 is taken from both width and height.
        csDataGridView.Size = New Size(Me.ClientSize.Width - 10, buttonCansel.Top - labelHint.Bottom - 10)
        Me.Controls.Add(csDataGridView)

        With csDataGridView
            .Font = PD_FONT_POPUP
            .ReadOnly = True
            .ScrollBars = ScrollBars.Both
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ColumnHeadersHeight = .Font.Height * 1.2
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .EditMode = DataGridViewEditMode.EditOnEnter
            .AllowDrop = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With
        PS_GRIDLOAD(Me, csDataGridView, PD_DATATABLE_MASKBAS)
        ' The #...# date literal and this filter match the OK handler's statements, so the grid
        ' shows exactly the rows that OK will apply.
        PD_SQLWORK = "Select * From DYData Where Update_Check = False And Update_Date <= #" & Date.Today.ToString("yyyy/MM/dd") & "# Order By Update_Date"
        PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        csDataTable = New DataTable
        PDADAPTER_DATA.Fill(csDataTable)
        csDataGridView.DataSource = csDataTable
    End Sub

    Private Sub buttonCansel_Click(sender As Object, e As EventArgs) Handles buttonCansel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        Dim csWork As String = Nothing
        PD_SQLWORK = ""
        With PD_DATATABLE_MASKBAS
            ' Each mask row adds one assignment. For example, F_No 7 becomes F007, which gives
            ' DMData.F007 = [DYData].[F007]. Since Nothing equals an empty string in a VB string
            ' comparison, the comma is added only from the second field on.
            For intIdx = 0 To .Rows.Count - 1
                If Nothing <> PD_SQLWORK Then
                    PD_SQLWORK &= ","
                End If
                csWork = "F" & CInt(.Rows(intIdx).Item("F_No").ToString).ToString("000")
                PD_SQLWORK &= "DMData." & csWork & " = [DYData].[" & csWork & "]"
            Next
        End With
        PD_SQLWORK = "Update DMData Inner Join DYData On DMData.D_No = DYData.D_No Set " & PD_SQLWORK & " Where DYData.Update_Date<=#" & Date.Today.ToString("yyyy/MM/dd") & "# And Update_Check = False"
        PF_EXECUTENONQUERY(PD_SQLWORK)
        ' Lines are updated only when the DYDataLines table exists. Rows are matched on both D_No
        ' and L_No, and only for lines whose DYData header is still pending.
        If PF_TABLEEXISTS("DYDataLines") Then
            PD_SQLWORK = ""
            With PD_DATATABLE_MASKDBL
                For intIdx = 0 To .Rows.Count - 1
                    If Nothing <> PD_SQLWORK Then
                        PD_SQLWORK &= ","
                    End If
                    csWork = "F" & CInt(.Rows(intIdx).Item("F_No").ToString).ToString("000")
                    PD_SQLWORK &= "DMDataLines." & csWork & " = [DYDataLines].[" & csWork & "]"
                Next
            End With
            PD_SQLWORK = "Update DMDataLines Inner Join (DYDataLines inner join DYData on DYDataLines.D_No = DYData.D_No) on (DMDataLines.D_No = DYDataLines.D_No) And (DMDataLines.L_No = DYDataLines.L_No) Set " & PD_SQLWORK & " Where DYData.Update_Date<=#" & Date.Today.ToString("yyyy/MM/dd") & "# And Update_Check = False"
            PF_EXECUTENONQUERY(PD_SQLWORK)
        End If
        ' The flag is set last because both copying updates pick their rows by Update_Check =
        ' False, so marking the rows earlier would leave them nothing to copy.
        PD_SQLWORK = "Update DYData Set Update_Check=True Where DYData.Update_Date<=#" & Date.Today.ToString("yyyy/MM/dd") & "# And Update_Check = False"
        PF_EXECUTENONQUERY(PD_SQLWORK)
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRSaveReserve", "Form", "MsgBox" & PF_XMLSTRING_INDEX("Complete"))
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
