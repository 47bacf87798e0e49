''' <summary>
''' Shows the public DataTable Dt read-only in a grid that fills the form, with its caption taken
''' from the message XML under the form's name.
''' </summary>
Public Class dRDatakakunin
    Public Dt As New DataTable
    Private WithEvents DgvData As New CS_DATAGRIDVIEW

    Private Sub DrDatakakunin_Load(Sender As Object, e As EventArgs) Handles MyBase.Load
        Text = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.Font = BasConst.PD_FONT_LIST
        Dim Dgv As New DataGridView
        Dgv.Name = "Dgv"
        Dgv.Dock = DockStyle.Fill
        Dgv.Font = BasConst.PD_FONT_LIST
        Dgv.ReadOnly = True
        Dgv.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Dgv.AllowUserToAddRows = False
        Dgv.Visible = True
        ' Dt is bound only during Load, so callers fill it before showing the form. With rows
        ' present, the form's height becomes ten times the first row's height.
        Dgv.DataSource = Dt
        Controls.Add(Dgv)
        Dgv.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        If 0 < Dgv.Rows.Count Then
            Height = Dgv.Rows(0).Height * 10
        End If
    End Sub
End Class
