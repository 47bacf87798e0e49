' Shows one of two counter tables in a grid and writes edits back when the form closes. The caller
' sets customTable before showing the form: "System" loads SHFdCnt through PDCONNECTION_HOJYO, and
' any other value loads SMDtCnt through PD_connection_DATA. Load fills the shared adapter and
' table, binds them to a grid it creates at run time, and sizes the form to fit. A cell change
' sets the dirty flag, and closing saves only when that flag is set and the prompt is not answered
' No.
Imports System.Data.OleDb

Public Class dRNumberTable

    Property customTable As String = ""

    ''' <summary>
    ''' Load names the created grid with this, and FormClosing finds the grid again through it, so
    ''' both uses must stay in step.
    ''' </summary>
    Private S_DGV As String = "dgvNumber"
    ''' <summary>
    ''' Load replaces this with an adapter holding the chosen SELECT, and FormClosing builds its
    ''' update commands from that SELECT.
    ''' </summary>
    Private S_ADP As New OleDbDataAdapter
    Private S_TBL As New DataTable

    ''' <summary>
    ''' Dirty flag. Any cell edit made after binding sets it, and only FormClosing reads it.
    ''' </summary>
    Private S_CHK As Boolean = False

    Private Sub dRNumberTable_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If S_CHK = True Then

            ' Answering No leaves without saving. e.Cancel is not set, so the form still closes
            ' and the edits are dropped.
            If MsgBoxResult.No =
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                    "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("Change"),
                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                Exit Sub
            Else
                With CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW)
                    ' Commits the edit still pending in the current row into S_TBL, so that Update
                    ' can see it.
                    CType(.CurrentRow.DataBoundItem, DataRowView).EndEdit()
                End With
                ' The command builder derives UPDATE, INSERT and DELETE commands from the
                ' adapter's SELECT, so it must exist when Update runs.
                Dim vCB As New OleDbCommandBuilder(S_ADP)
                S_ADP.Update(S_TBL)
                vCB.Dispose()
            End If

        End If

    End Sub

    Private Sub dRNumberTable_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim vSQL$ = ""
        Dim iColW% = 0
        Dim vCtl As New CS_DATAGRIDVIEW

        Me.Name = "dRNumberTable"

        Select Case customTable
            Case "System"
                Me.Text = "システム"
            Case Else
                Me.Text = "データ別"
        End Select

        Me.Text &= basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                          "Form", "Text",
                                          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        Me.Font = BasConst.PD_FONT_POPUP

        vCtl.Name = S_DGV
        Me.Controls.Add(vCtl)

        BasForm.PF_FORMGRIDSET(Me, Me.Name, vCtl,
                               BasConst.PD_SYSTEM_SETTING.sRunMessageXML, customTable)

        With vCtl
            .Location = New Point(0, 0)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .ShowCellToolTips = True
        End With

        If customTable = "System" Then
            vSQL = "Select * From SHFdCnt Order By FdNo"
            S_ADP = New OleDbDataAdapter(vSQL, BasConst.PDCONNECTION_HOJYO)
        Else
            vSQL = "Select * From SMDtCnt Order By DtNo"
            S_ADP = New OleDbDataAdapter(vSQL, BasConst.PD_connection_DATA)
        End If

        S_ADP.Fill(S_TBL)
        iColW = 0
        With vCtl
            .Columns(0).ReadOnly = True
            .DataSource = S_TBL
            ' Sums only the visible column widths. For example, a row header of 41, visible
            ' columns of 100 and 80, and a scroll bar of 17 give a width of 238.
            For ii As Integer = 0 To .ColumnCount - 1
                If .Columns(ii).Visible = True Then
                    iColW += .Columns(ii).Width
                End If
            Next
            .Width = .RowHeadersWidth + iColW + SystemInformation.VerticalScrollBarWidth
            ' Every row is assumed to be as tall as row 0. An empty table adds no row height.
            .Height = .ColumnHeadersHeight + If(.Rows.Count = 0, 0, .Rows(0).Height * .Rows.Count) + SystemInformation.HorizontalScrollBarHeight
            ' The handler is attached only after DataSource is set, so nothing done while binding
            ' can set S_CHK.
            AddHandler .CellValueChanged, AddressOf gridView_CellValueChanged
        End With

        Me.ClientSize = New Size(vCtl.Width, vCtl.Height)

    End Sub

    Private Sub gridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)

        S_CHK = True

    End Sub

End Class
