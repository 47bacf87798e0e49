Partial Module BasForm

    ''' <summary>Mono's grid takes the new row as being added while this field is set; .NET's grid has no such field.</summary>
    Private ReadOnly GRID_NEWROW As Reflection.FieldInfo = GetType(DataGridView).GetField("new_row_editing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    ''' <summary>UserAddedRow of a grid bound to a DataTable (FRComboList, FRReferenceList, FRComboData, FRReferenceData,
    ''' FRMailNo, FRMemory). Mono only (.NET adds the row as the user types into it): Mono adds the row as soon as the new
    ''' row is entered (click, ↓ or F1), and twice: the position change of its AddNew enters it again, which leaves the
    ''' first AddNew in the table as a blank row. It loses the pending row when the row is left, goes on taking the new row
    ''' as being added (no further new row is entered) and raises no DefaultValuesNeeded. Afterwards the pending row is
    ''' committed, the blank rows go and the grid takes new rows again (PS_GRID_DROPBLANK), the row gets the screen's
    ''' DefaultValuesNeeded, whose values become the table's defaults (a new row left as it came is blank), and the current
    ''' cell goes to it, in the column entered (CS_DATAGRIDVIEW keeps it: in an empty grid Mono's add enters the first);
    ''' its editor, which in an empty grid stays open from before the defaults, shows the default selected: a typed key
    ''' replaces it, as on .NET (it went beside it).</summary>
    Public Sub PS_GRID_USERADDEDROW(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs)
        Dim DGV As DataGridView = CType(sender, DataGridView)
        If GRID_NEWROW Is Nothing Then Exit Sub
        Dim COL As Integer = CType(DGV, CS_DATAGRIDVIEW).CustomNewRowColumn
        DGV.BeginInvoke(New MethodInvoker(Sub()
                                              Dim CM As CurrencyManager = CType(DGV.BindingContext(DGV.DataSource), CurrencyManager)
                                              If CM.Position < 0 OrElse Not CType(CM.Current, DataRowView).IsNew Then Exit Sub
                                              Dim ROW As DataRow = CType(CM.Current, DataRowView).Row
                                              PS_GRID_DROPBLANK(DGV, ROW)
                                              Dim GRIDROW As DataGridViewRow = DGV.Rows.Cast(Of DataGridViewRow).First(Function(R) TryCast(R.DataBoundItem, DataRowView)?.Row Is ROW)
                                              GetType(DataGridView).GetMethod("OnDefaultValuesNeeded", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(DGV, {New DataGridViewRowEventArgs(GRIDROW)})
                                              ROW.EndEdit()
                                              For Each C As DataColumn In ROW.Table.Columns : C.DefaultValue = ROW(C) : Next
                                              DGV.CurrentCell = GRIDROW.Cells(COL)
                                              DGV.RefreshEdit()
                                          End Sub))
    End Sub

    ''' <summary>F8 削除 of such a grid (FRComboData, FRReferenceData, FRMailNo): the rows selected by their headers, else
    ''' the current row, deleted through their bound rows, which the save then deletes (the new row is skipped; Mono's
    ''' Rows.Remove and RemoveAt drop only the grid row). Mono only: the current cell is let go first, since Mono moves
    ''' it off a deleted row under the old row number (its editor then writes that row's text into the next one) or onto
    ''' the new row, whose add leaves it on no row (the next click or save then fails).</summary>
    Public Sub PS_GRID_DELETEROWS(ByVal DGV As DataGridView)
        Dim ROWS As DataGridViewRow() = If(DGV.SelectedRows.Count = 0, {DGV.CurrentRow}, DGV.SelectedRows.Cast(Of DataGridViewRow).ToArray())
        DGV.CurrentCell = Nothing
        For Each ROW As DataGridViewRow In ROWS
            If Not ROW.IsNewRow Then CType(ROW.DataBoundItem, DataRowView).Delete()
        Next
    End Sub

    ''' <summary>Before a save from such a grid, and after a row is added: the pending row is committed (a grid without a
    ''' current cell edits none: the one Mono leaves pending after rows are read into a table bound empty goes) and the
    ''' blank rows (added rows that hold only the table's defaults, save KEEP) go, since the save refuses them as rows
    ''' without a number (compared as text: Mono's EndEdit writes an unchanged editor's empty text over a NULL, as on a
    ''' new row entered by Enter or ↓). The grid is bound to a copy of the table (KEEP becomes its row there), as Mono's grid keeps rows
    ''' bound to none otherwise. Mono only: meanwhile the grid is kept from entering the new row (which would add another),
    ''' afterwards it takes new rows again, and before a save its new row, which an add leaves as a plain row, is made its
    ''' own again (else the screen's next binding shows a second, empty row).</summary>
    Public Sub PS_GRID_DROPBLANK(ByVal DGV As DataGridView, Optional ByRef KEEP As DataRow = Nothing)
        Dim TBL As DataTable = CType(DGV.DataSource, DataTable)
        GRID_NEWROW?.SetValue(DGV, True)
        If DGV.CurrentCell IsNot Nothing Then DGV.BindingContext(TBL).EndCurrentEdit()
        Dim IDX As Integer = TBL.Rows.IndexOf(KEEP)
        TBL = TBL.Copy() : KEEP = If(IDX < 0, Nothing, TBL.Rows(IDX))
        For Each ROW As DataRow In TBL.Select(Nothing, Nothing, DataViewRowState.Added)
            If ROW IsNot KEEP AndAlso TBL.Columns.Cast(Of DataColumn).All(Function(C) ROW(C).ToString() = C.DefaultValue.ToString()) Then ROW.Delete()
        Next
        DGV.DataSource = TBL : If GRID_NEWROW Is Nothing Then Exit Sub
        GRID_NEWROW.SetValue(DGV, False) : If KEEP IsNot Nothing Then Exit Sub
        DGV.AllowUserToAddRows = False
        If DGV.RowCount > 0 AndAlso DGV.Rows(DGV.RowCount - 1).DataBoundItem Is Nothing Then DGV.Rows.RemoveAt(DGV.RowCount - 1)
        DGV.AllowUserToAddRows = True
    End Sub

    ''' <summary>At the head of the CellValidating of a grid whose refusal shows a message box (fSFSet, FRComboList,
    ''' FRReferenceList, FRMailNo). Mono validates the cell again when the box gives the focus back (the MDI window,
    ''' activated anew, leaves the grid), at times twice, and a refusal shown each time would come back for ever: the cell
    ''' refused last stays refused, without the message, while it is validated with the same value (True: the handler
    ''' exits).</summary>
    Private GRID_REFUSED As DataGridViewCellValidatingEventArgs, GRID_REFUSEDBY As Object
    Public Function PF_GRID_REFUSEDAGAIN(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) As Boolean
        e.Cancel = sender Is GRID_REFUSEDBY AndAlso GRID_REFUSED.Cancel AndAlso GRID_REFUSED.RowIndex = e.RowIndex AndAlso GRID_REFUSED.ColumnIndex = e.ColumnIndex AndAlso Equals(GRID_REFUSED.FormattedValue, e.FormattedValue)
        If Not e.Cancel Then GRID_REFUSED = e : GRID_REFUSEDBY = sender
        Return e.Cancel
    End Function

    ''' <summary>Mono draws no list line taller than ItemHeight, which it takes from the Latin font the screens' Japanese
    ''' fonts fall back to here, so the Japanese items, drawn in a taller font, stayed blank. The ComboBoxes of a control
    ''' and of what it holds (a form, through PF_FORMCONTROLSET; a card, once its fields are laid out; a grid's combo
    ''' editor, through CS_DATAGRIDVIEW) take the height of Japanese text; an owner-drawn list keeps its own. Mono also
    ''' makes the closed box Font.Height + 8 high whatever its size, and shows its text in Font.Height (an editable box's
    ''' text box) or Font.Height + 4 (a DropDownList), which cut the Japanese text at the bottom: such a box takes the
    ''' Japanese font that draws that text here (fonts-noto-cjk) at its size, whose Font.Height holds it (the box grows
    ''' by 3 to 4 px).</summary>
    Public Sub PS_COMBOITEMHEIGHT(ByVal CTL As Control)
        Dim CB As ComboBox = TryCast(CTL, ComboBox)
        If CB IsNot Nothing AndAlso CB.DrawMode = DrawMode.Normal Then
            If CB.Font.Height + If(CB.DropDownStyle = ComboBoxStyle.DropDownList, 4, 0) < PF_TEXTHEIGHT(CB.Font) Then CB.Font = New Font("Noto Sans CJK JP", CB.Font.SizeInPoints, CB.Font.Style)
            CB.ItemHeight = PF_TEXTHEIGHT(CB.Font)
        End If
        For Each C As Control In CTL.Controls : PS_COMBOITEMHEIGHT(C) : Next
    End Sub

    ''' <summary>The height of Japanese text in a font. Mono's Font.Height is that of the Latin font the screens' Japanese
    ''' fonts fall back to here, lower than the Japanese text. Its grid draws no text that a cell, 4 px lower than its
    ''' row, does not hold whole, and does not grow a row to its text (AutoSizeRowsMode) as .NET does: the grids' rows
    ''' and headers that took Font.Height were blank.</summary>
    Public Function PF_TEXTHEIGHT(ByVal F As Font) As Integer
        Return TextRenderer.MeasureText("あ", F).Height
    End Function

    ''' <summary>The list screen made Normal again when its entry editor closes (FRComboData, FRReferenceData, FSFormat). Mono only:
    ''' Mono keeps a minimised MDI child's normal bounds as its Bounds, takes them as unchanged when it is made Normal and
    ''' leaves it where it lay minimised: they are set again (.NET's Form, which has no window_manager, gives the minimised
    ''' ones). And the editor takes the focus with it while the screen is still disabled, so keys went nowhere till a
    ''' click: once the screen is enabled, its control takes the focus again.</summary>
    Private ReadOnly FORM_MDIWINDOW As Reflection.FieldInfo = GetType(Form).GetField("window_manager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    Public Sub PS_MDINORMAL(ByVal FRM As Form)
        Dim B As Rectangle = FRM.Bounds
        FRM.WindowState = FormWindowState.Normal
        If FORM_MDIWINDOW Is Nothing Then Exit Sub
        FRM.Bounds = B
        FMMain.BeginInvoke(New MethodInvoker(Sub() FRM.ActiveControl?.Focus()))
    End Sub

End Module
