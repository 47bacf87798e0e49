''' <summary>
''' Shows a dialog where the user reorders the form's input items by dragging rows in a grid, then
''' writes each item's new position back as its tab index. Load reads the entries of
''' BasConst.PD_CARD_CONTROL into a grid, sorted by existing tab order or by top position, and
''' builds that grid in code. The grid is found again by the name held in S_DGVITEM. MouseDown
''' stores the pressed row, the selected rows and a drag threshold box in the form's fields.
''' MouseMove starts the drag from these, and DragDrop moves the stored rows in the bound DataTable.
''' OK then numbers the rows in grid order.
''' </summary>
Public Class dSCTabOrder
    Dim S_DGVITEM As String = ""

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim iIndex As Integer
        Dim iID As Integer

        ' DialogResult is set first, so the caller sees OK even though the loop below may still
        ' throw.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        iIndex = 0
        ' The grid is created in Load and looked up by the name stored in S_DGVITEM, so Load must
        ' run before any of the grid handlers.
        With CType(Me.Controls.Item(S_DGVITEM), CS_DATAGRIDVIEW)
            For iCnt As Integer = 0 To .Rows.Count - 1
                ' The hidden ID column holds the index into PD_CARD_CONTROL, so the row's position
                ' becomes that control's tab index; for example, the third row gets 2.
                iID = .Rows(iCnt).Cells("ID").Value

                BasConst.PD_CARD_CONTROL(iID).sTABINDEX = iCnt
            Next iCnt
        End With

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dgvTab_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        ' Only row header cells are custom drawn (ColumnIndex -1 on a data row); every other cell
        ' keeps default painting.
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            '背景を描画する
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            '文字列を描画する範囲を決定する
            'TextRendererを使用し、高品位表示によるちらつきをなくす
            Dim r As Rectangle = e.CellBounds

            ' Shrinks the text box by 2 pixels on each side so the right-aligned 1-based row
            ' number does not touch the cell border.
            r.Inflate(-2, -2)
            'Windows 7では透過でのちらつきをなくす
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), e.CellStyle.Font, r, e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Right)
            '描画が完了したことを知らせる
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Drag state shared by MouseDown, MouseMove and DragDrop: the threshold box, the pressed row,
    ''' the drop target row and the ascending list of rows to move.
    ''' </summary>
    Private S_RECTANGLE_DRAGBOX_MOUSEDOWN As Rectangle
    Private S_INTEGER_ROWINDEX_MOUSEDOWN As Integer
    Private S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP As Integer
    Private S_LIST_ROWINDEXSELECT As New List(Of Integer)

    Private Sub grdMask_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'マウスの左ボタンが押されているか調べる
        If (e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left Then
            'マウスが動いた時に、ドラッグ開始位置から外れている時はドラッグを開始
            If S_RECTANGLE_DRAGBOX_MOUSEDOWN <> Rectangle.Empty And _
                Not S_RECTANGLE_DRAGBOX_MOUSEDOWN.Contains(e.X, e.Y) Then

                'ドラッグアンドドロップを開始する
                With CType(Me.Controls.Item(S_DGVITEM), CS_DATAGRIDVIEW)
                    ' The row passed as drag data is not read on drop; DragDrop works from
                    ' S_LIST_ROWINDEXSELECT instead. An empty box, set when the press missed every
                    ' row, keeps a drag from starting.
                    Dim dde As DragDropEffects = .DoDragDrop(.Rows(S_INTEGER_ROWINDEX_MOUSEDOWN), DragDropEffects.Move)
                End With
            End If
        End If
    End Sub

    Private Sub grdMask_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'ドラッグが開始されるかもしれない場所（マウスがドラッグを開始させる可能性のある場所）を記憶する
        'MouseDownイベントハンドラで、ドラッグを開始させる場所も記憶しておく
        With CType(Me.Controls.Item(S_DGVITEM), CS_DATAGRIDVIEW)
            ' HitTest gives -1 when the press is not on a data row, such as on a column header or
            ' empty space.
            S_INTEGER_ROWINDEX_MOUSEDOWN = .HitTest(e.X, e.Y).RowIndex

            If S_INTEGER_ROWINDEX_MOUSEDOWN <> -1 Then
                '選択されている行を覚えておく
                S_LIST_ROWINDEXSELECT.Clear()
                ' Rows are enumerated in index order, so the list is built ascending; DragDrop's
                ' removal offsets depend on that order.
                For Each r As DataGridViewRow In .Rows
                    If r.Selected Then
                        S_LIST_ROWINDEXSELECT.Add(r.Index)
                    End If
                Next
                'ドラッグ＆ドロップをした時に選択されていたオブジェクトを移動する。
                'もし、選択されていないオブジェクトに対してドラッグ&ドロップをされた場合は、そのオブジェクトを移動する。
                If Not .Rows(S_INTEGER_ROWINDEX_MOUSEDOWN).Selected Then
                    ' An unselected pressed row is added to whatever was selected and the list is
                    ' re-sorted to keep it ascending.
                    S_LIST_ROWINDEXSELECT.Add(S_INTEGER_ROWINDEX_MOUSEDOWN)
                    S_LIST_ROWINDEXSELECT.Sort()
                End If

                'ドラッグを開始するサイズを計算する
                Dim dragSize As Size = SystemInformation.DragSize
                'ドラッグを開始するサイズから、ドラッグを開始する長方形（矩形）を作成
                S_RECTANGLE_DRAGBOX_MOUSEDOWN = New Rectangle(New Point(CInt(e.X - (dragSize.Width / 2)), CInt(e.Y - (dragSize.Height / 2))), dragSize)
            Else
                'セルのないところでマウスが押されてもドラッグは発生しないでよい
                S_RECTANGLE_DRAGBOX_MOUSEDOWN = Rectangle.Empty
            End If
        End With
    End Sub

    Private Sub grdMask_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Every drag over the grid is accepted as a move, so the drop handler's Move check always
        ' passes for drops here.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub grdMask_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        '特定のオブジェクト（この時はDataGridViewRow）がドロップされた時の処理
        With CType(Me.Controls.Item(S_DGVITEM), CS_DATAGRIDVIEW)
            ' The DataSource is the unsorted copy built in Load, so grid row indexes equal
            ' DataTable row indexes.
            Dim dt As DataTable = .DataSource

            'ドロップされた場所のセルを調べる
            'DataGridView上のセル上の座標に変換する
            Dim p As Point = .PointToClient(New Point(e.X, e.Y))

            'ドロップされた場所のRow(Cell)を調べる
            S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP = .HitTest(p.X, p.Y).RowIndex

            If S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP <> -1 Then
                ' Dropping onto a row that is itself selected does nothing.
                If .Rows(S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP).Selected Then
                    Return
                End If
            End If

            If S_INTEGER_ROWINDEX_MOUSEDOWN = S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP Then
                Return
            End If

            'ドロップされたオブジェクト（DataGridViewRow）が
            '移動である時 (DragDropEffects.Move)
            If e.Effect = DragDropEffects.Move Then
                '選択されているオブジェクトを確認する
                'datagridview 複数選択している場合は別処理
                Dim lr As New List(Of DataRow)
                For Each r As Integer In S_LIST_ROWINDEXSELECT
                    ' Copies are taken before any removal, because removing rows shifts the
                    ' indexes that the list refers to.
                    Dim dvs As Object() = dt.Rows(r).ItemArray
                    Dim dr As DataRow = dt.NewRow
                    dr.ItemArray = dvs
                    lr.Add(dr)
                Next
                Dim lri As Integer = 0
                Dim lric As Integer = 0
                For Each r As Integer In S_LIST_ROWINDEXSELECT
                    ' lri counts rows already removed, so each later index is shifted down. For
                    ' example, selection {1,2} removes at 1 and then at 2-1=1.
                    dt.Rows.RemoveAt(r - lri)
                    lri = lri + 1
                    ' lric counts moved rows at or above the target, so the target index is
                    ' adjusted for them. For example, with six rows, moving {1,2} onto row 4
                    ' leaves 0,3,4,5 and inserts at 4-2=2. The result is 0,3,1,2,4,5.
                    If r <= S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP Then
                        lric = lric + 1
                    End If
                Next
                ' A drop below the last row gives -1, so lric is set so that the block goes in
                ' after the last remaining row, the end.
                If S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP - lric <= -1 Then
                    ' For example, with four rows left, -1-(-1-4) gives 4, the end of the table.
                    lric = S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP - dt.Rows.Count
                End If
                ' Inserting from the last copy back to the first at one fixed index keeps the
                ' moved block in its original order.
                For i As Integer = lr.Count - 1 To 0 Step -1
                    dt.Rows.InsertAt(lr(i), S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP - lric)
                Next
            End If
        End With
    End Sub

    Private Sub dSCTabOrder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bfTabOrder As Boolean

        Me.Text = PF_GETXMLSTRING(
            BasConst.PD_SYSTEM_SETTING.sDspMessageXML,
            "DspMessage", "dSCTabOrder", "Form", "Text"
            )

        Me.Font = PD_FONT_POPUP

        Dim l As New Label
        l.AutoSize = True
        l.Text = PF_GETXMLSTRING(
            BasConst.PD_SYSTEM_SETTING.sDspMessageXML,
            "DspMessage", "dSCTabOrder", "Item", "Text"
        )
        l.Location = New Point(5, 5)
        Me.Controls.Add(l)

        Dim dgv As New CS_DATAGRIDVIEW
        bfTabOrder = False

        'DataTableを作成する
        Dim dt As DataTable = New DataTable()
        Dim dtt As DataTable = New DataTable()
        Dim dv As DataView = dt.DefaultView
        '列を作成する
        dt.Columns.Add(New DataColumn("項目名", GetType(String)))
        dt.Columns.Add(New DataColumn("左位置", GetType(Integer)))
        dt.Columns.Add(New DataColumn("上位置", GetType(Integer)))
        dt.Columns.Add(New DataColumn("タブ順", GetType(Integer)))
        dt.Columns.Add(New DataColumn("ID", GetType(Integer)))

        Dim dr As DataRow
        ' Scans entries 0 to 999 of PD_CARD_CONTROL. Types 0, 100 and anything above 120 are
        ' skipped.
        For iidx As Integer = 0 To 999
            Debug.Print(BasConst.PD_CARD_CONTROL(iidx).sTABINDEX.ToString)
            Select Case BasConst.PD_CARD_CONTROL(iidx).sTYPE
                Case 0
                Case 100
                Case Is > 120
                Case Else
                    dr = dt.NewRow()
                    ' PYOS items get a fixed label instead of their own text.
                    If BasConst.PD_CARD_CONTROL(iidx).sTYPE = BasConst.USERTYPE.PYOS Then
                        dr.Item("項目名") = "複数行項目"
                    Else
                        dr.Item("項目名") = BasConst.PD_CARD_CONTROL(iidx).sTEXT
                    End If
                    dr.Item("左位置") = BasConst.PD_CARD_CONTROL(iidx).sCTLLEFT
                    dr.Item("上位置") = BasConst.PD_CARD_CONTROL(iidx).sCTLTOP
                    dr.Item("タブ順") = BasConst.PD_CARD_CONTROL(iidx).sTABINDEX
                    ' The array index is stored so OK can write back to the same entry after rows
                    ' are moved.
                    dr.Item("ID") = iidx
                    ' A nonzero tab index converts to True. One item with a saved order is enough
                    ' to sort the whole list by tab order; otherwise items are listed top to
                    ' bottom.
                    If BasConst.PD_CARD_CONTROL(iidx).sTABINDEX Then
                        bfTabOrder = True
                    End If
                    dt.Rows.Add(dr)
            End Select
        Next
        If bfTabOrder Then
            dv.Sort = "タブ順" & " ASC"
        Else
            dv.Sort = "上位置 Asc"
        End If

        ' dtt is filled from the sorted view so its physical row order matches the display. The
        ' drag code indexes table rows directly and needs no view sort.
        dtt.Columns.Add(New DataColumn("項目名", GetType(String)))
        dtt.Columns.Add(New DataColumn("左位置", GetType(Integer)))
        dtt.Columns.Add(New DataColumn("上位置", GetType(Integer)))
        dtt.Columns.Add(New DataColumn("タブ順", GetType(Integer)))
        dtt.Columns.Add(New DataColumn("ID", GetType(Integer)))

        For iidx2 As Integer = 0 To dv.Count - 1
            dr = dtt.NewRow()
            dr.Item("項目名") = dv(iidx2)("項目名").ToString
            dr.Item("左位置") = dv(iidx2)("左位置").ToString
            dr.Item("上位置") = dv(iidx2)("上位置").ToString
            dr.Item("タブ順") = dv(iidx2)("タブ順").ToString
            dr.Item("ID") = dv(iidx2)("ID").ToString
            dtt.Rows.Add(dr)
        Next iidx2

        dt.Dispose()

        S_DGVITEM = "dgvTabOrder"
        dgv.Name = S_DGVITEM
        dgv.Location = New Point(l.Left, l.Bottom + 5)
        dgv.Width = l.Width
        Me.Controls.Add(dgv)

        With dgv
            .ScrollBars = ScrollBars.Both
            .Font = Me.Font
            .ColumnHeadersHeight = PF_FORM_STRINGSIZE(Me, .Font).Height * 1.5

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .AllowDrop = True
            .MultiSelect = True
            .DataSource = dtt
            ' Only the name column is shown. It fills the grid width minus the row header, a
            ' vertical scrollbar and a small margin.
            .Columns(0).Width = .ClientSize.Width - .RowHeadersWidth - SystemInformation.VerticalScrollBarWidth - 5
            .Columns(1).Visible = False
            .Columns(2).Visible = False
            .Columns(3).Visible = False
            .Columns(4).Visible = False
            ' Sizes the grid to show about fourteen and a half rows, using the template row height
            ' when there are no rows.
            .Height = If(.Rows.Count > 0, .Rows(0).Height, .RowTemplate.Height) * 14.5
            AddHandler .CellPainting, AddressOf Me.dgvTab_CellPainting
            AddHandler .MouseDown, AddressOf grdMask_MouseDown
            AddHandler .MouseMove, AddressOf grdMask_MouseMove
            '' 移動中のマウスポインタ
            AddHandler .DragOver, AddressOf grdMask_DragOver
            '' ドロップしたとき
            AddHandler .DragDrop, AddressOf grdMask_DragDrop
        End With

        ' The dialog width and the button positions follow the grid size, which Load has just
        ' calculated.
        Me.Width = dgv.Left + dgv.Width + 20
        OK_Button.Location = New Point(5, dgv.Bottom + 10)
        Cancel_Button.Location = New Point(OK_Button.Right + 10, dgv.Bottom + 10)
    End Sub
End Class
