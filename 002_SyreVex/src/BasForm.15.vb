Partial Module BasForm

    ''' <summary>UserAddedRow of a grid bound to a DataTable whose first column is the key (FRComboList, FRReferenceList,
    ''' FRMailNo, FRMemory; the screen saves the table the grid shows).
    ''' Mono enters the new row twice: the position change of its AddNew enters it again, which leaves the first AddNew
    ''' in the table as a blank row, and goes on taking the row as being added. Afterwards the pending row is committed,
    ''' the blank one goes and the grid is bound to a copy of the table (bound again to the same table, Mono's grid takes
    ''' its last row for the new row still).</summary>
    Public Sub PS_GRID_USERADDEDROW(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs)
        Dim DGV As DataGridView = CType(sender, DataGridView)
        DGV.BeginInvoke(New MethodInvoker(Sub()
                                              Dim TBL As DataTable = CType(DGV.DataSource, DataTable)
                                              Dim CM As CurrencyManager = CType(DGV.BindingContext(TBL), CurrencyManager)
                                              Dim BLANK As DataRow() = TBL.Select(TBL.Columns(0).ColumnName & " Is Null", Nothing, DataViewRowState.Added)
                                              If BLANK.Length = 0 OrElse Not CType(CM.Current, DataRowView).IsNew Then Exit Sub
                                              Dim COL As Integer = DGV.CurrentCell.ColumnIndex
                                              CM.EndCurrentEdit() : BLANK(0).Delete()
                                              DGV.DataSource = TBL.Copy()
                                              DGV.CurrentCell = DGV.Item(COL, TBL.Rows.Count - 1)
                                          End Sub))
    End Sub

    ''' <summary>Before a save from such a grid: leaving the new row, Mono enters it twice more, which leaves blank rows in
    ''' the table and grid rows bound to none (the save refuses them as rows without a number). The pending row is
    ''' committed, the blank ones go and the grid is bound to a copy of the table.</summary>
    Public Sub PS_GRID_DROPBLANK(ByVal DGV As DataGridView)
        Dim TBL As DataTable = CType(DGV.DataSource, DataTable)
        DGV.BindingContext(TBL).EndCurrentEdit()
        For Each ROW As DataRow In TBL.Select(TBL.Columns(0).ColumnName & " Is Null", Nothing, DataViewRowState.Added)
            ROW.Delete()
        Next
        DGV.DataSource = TBL.Copy()
    End Sub

End Module
