''' <summary>
''' The program's DataGridView. The screens build its columns and layout themselves
''' (PS_FORM_GRIDSET, PS_GRIDLOAD); it adds only mends of what Mono's grid does otherwise.
''' </summary>
Public Class CS_DATAGRIDVIEW
	Inherits DataGridView

	' Mono leaves the ValueType of a bound column empty; .NET gives it the type of the field it is bound to.
	Protected Overrides Sub OnDataBindingComplete(e As DataGridViewBindingCompleteEventArgs)
		Dim tbl As DataTable = TryCast(DataSource, DataTable)
		If tbl IsNot Nothing Then
			For Each col As DataGridViewColumn In Columns
				If col.ValueType Is Nothing AndAlso tbl.Columns.Contains(col.DataPropertyName) Then col.ValueType = tbl.Columns(col.DataPropertyName).DataType
			Next
		End If
		MyBase.OnDataBindingComplete(e)
	End Sub

	' Mono's grid has this field; .NET's has none.
	Private Shared ReadOnly GRID_MONO As Boolean = GetType(DataGridView).GetField("is_binding", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) IsNot Nothing

	' Mono only: Mono's grid begins editing the current cell (EditOnEnter) also while its new row is missing: during each
	' binding of its rows (a DataSource set, its handle or binding context made), and while new_row_editing is set (as
	' PS_GRID_DROPBLANK sets it around a binding). Meanwhile the last bound row counts as the new row and gives the new
	' row's empty value, so the editor of a current row that is the last (a one-row table) starts blank, and Mono's EndEdit,
	' which writes back an editor left unchanged too, stores the blank (a number's blank is refused, and the cell cannot be
	' left). Once the new row is there again (after a binding, or AllowUserToAddRows set), the editor reads the cell again.
	Protected Overrides Sub OnDataSourceChanged(e As EventArgs)
		PS_REFRESHEDIT()
		MyBase.OnDataSourceChanged(e)
	End Sub

	Protected Overrides Sub OnBindingContextChanged(e As EventArgs)
		MyBase.OnBindingContextChanged(e)
		PS_REFRESHEDIT()
	End Sub

	Protected Overrides Sub OnHandleCreated(e As EventArgs)
		MyBase.OnHandleCreated(e)
		PS_REFRESHEDIT()
	End Sub

	Protected Overrides Sub OnAllowUserToAddRowsChanged(e As EventArgs)
		PS_REFRESHEDIT()
		MyBase.OnAllowUserToAddRowsChanged(e)
	End Sub

	' Mono only: Mono adds the new row as it is entered: it takes the grid's row away and adds a row to the bound list,
	' which enters the row again within the add; in an empty grid the row taken away leaves no current cell, and the row
	' is entered again in the first visible column. The column first entered is kept for PS_GRID_USERADDEDROW, which sets
	' the current cell after the add. Taking the row away also cancels the pending edit of the row left when that row is
	' the last bound one (Mono takes it for the new row meanwhile): a one-row table lost what was typed into its row, whose
	' edit Mono's binding begins (a name typed after a refused save, or into a one-row list, then Enter). The row left is
	' committed first, as the add commits it.
	Public CustomNewRowColumn As Integer = -1
	Protected Overrides Sub OnUserAddedRow(e As DataGridViewRowEventArgs)
		Dim bolOuter As Boolean = CustomNewRowColumn < 0
		If bolOuter Then CustomNewRowColumn = CurrentCellAddress.X
		If bolOuter AndAlso GRID_MONO AndAlso DataSource IsNot Nothing Then BindingContext(DataSource, DataMember).EndCurrentEdit()
		MyBase.OnUserAddedRow(e)
		If bolOuter Then CustomNewRowColumn = -1
	End Sub

	' Its combo editor shows Japanese items (PS_COMBOITEMHEIGHT). Mono only: Mono's text column keeps its MaxInputLength
	' to itself (.NET gives it to the column's cells, whose editor takes it), so 区分ルール設定's two-digit rule took
	' any number of digits: the editor takes the column's.
	Protected Overrides Sub OnEditingControlShowing(e As DataGridViewEditingControlShowingEventArgs)
		PS_COMBOITEMHEIGHT(e.Control)
		Dim col As DataGridViewTextBoxColumn = TryCast(CurrentCell?.OwningColumn, DataGridViewTextBoxColumn)
		If GRID_MONO AndAlso col IsNot Nothing AndAlso TypeOf e.Control Is TextBox Then CType(e.Control, TextBox).MaxLength = col.MaxInputLength
		MyBase.OnEditingControlShowing(e)
	End Sub

	' Mono only: an edit that ends writes its editor back also when it is unchanged; .NET writes back a changed editor
	' only. Mono refuses a blank for a number there, so a blank number cell (a list row's D_No) could not be left: such
	' an unchanged blank edit is dropped as the cell is left (not when the current cell is set again, as after a new row's
	' add: Mono's CancelEdit drops the editor that has the focus, and keys then reached no window until a click); and
	' the cell's own value written back raised CellValueChanged (a list row's D_No, only passed through, reloaded its
	' record): that event is not passed on.
	Protected Overrides Function SetCurrentCellAddressCore(columnIndex As Integer, rowIndex As Integer, setAnchorCellAddress As Boolean, validateCurrentCell As Boolean, throughMouseClick As Boolean) As Boolean
		If CurrentCellAddress <> New Point(columnIndex, rowIndex) Then PS_DROPBLANKEDIT()
		Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
	End Function

	Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
		PS_DROPBLANKEDIT()
		MyBase.OnMouseDown(e)
	End Sub

	Protected Overrides Sub OnCellValueChanged(e As DataGridViewCellEventArgs)
		If PF_EDITUNCHANGED() AndAlso CurrentCell.ColumnIndex = e.ColumnIndex AndAlso CurrentCell.RowIndex = e.RowIndex AndAlso
			Convert.ToString(CurrentCell.Value) = EditingControl.Text Then Exit Sub
		MyBase.OnCellValueChanged(e)
	End Sub

	Private Sub PS_DROPBLANKEDIT()
		If PF_EDITUNCHANGED() AndAlso EditingControl.Text = "" AndAlso CurrentCell.OwningColumn.ValueType IsNot GetType(String) AndAlso CurrentCell.RowIndex <> NewRowIndex Then CancelEdit()
	End Sub

	' Mono's text editor marks a change (its combo editor marks none).
	Private Function PF_EDITUNCHANGED() As Boolean
		Dim ed As DataGridViewTextBoxEditingControl = TryCast(EditingControl, DataGridViewTextBoxEditingControl)
		Return GRID_MONO AndAlso IsCurrentCellInEditMode AndAlso ed IsNot Nothing AndAlso Not ed.EditingControlValueChanged
	End Function

	' Mono only: Mono's check box cell, ticked by a click or Space, does not tell the grid that it is dirty, so the grid
	' raises no CurrentCellDirtyStateChanged, which .NET raises then, as the button or key is let go (Mono ticks on Space's
	' key-down, whose key-up would press the button of a message shown meanwhile): 項目設定's commit of a tick (and its
	' 明細 rules) waited for F7.
	Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
		MyBase.OnMouseClick(e)
		PS_CHECKDIRTY()
	End Sub

	Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
		MyBase.OnKeyUp(e)
		If e.KeyCode = Keys.Space Then PS_CHECKDIRTY()
	End Sub

	Private Sub PS_CHECKDIRTY()
		Dim cell As DataGridViewCheckBoxCell = TryCast(CurrentCell, DataGridViewCheckBoxCell)
		If GRID_MONO AndAlso cell IsNot Nothing AndAlso IsCurrentCellInEditMode AndAlso cell.EditingCellValueChanged Then OnCurrentCellDirtyStateChanged(EventArgs.Empty)
	End Sub

	Private Sub PS_REFRESHEDIT()
		If GRID_MONO AndAlso EditingControl IsNot Nothing Then RefreshEdit()
	End Sub

	' Mono only: the grid left for another control (a click, Tab) ends its edit, which drops the editor that has the focus;
	' Mono's ContainerControl then gives the control entered no focus, as the form no longer holds it, and the keys reached
	' no window until a click. That control takes the focus once it is entered.
	Protected Overrides Sub OnLeave(e As EventArgs)
		Dim bolFocus As Boolean = ContainsFocus, frm As Form = FindForm()
		MyBase.OnLeave(e)
		If bolFocus AndAlso Not ContainsFocus AndAlso frm IsNot Nothing Then BeginInvoke(New MethodInvoker(Sub() If Not frm.ContainsFocus Then frm.ActiveControl?.Focus()))
	End Sub

	' Mono only: while a cell is edited, Mono's grid keeps from the form's KeyPreview every key its editor takes (a text
	' editor all but the arrows); .NET passes those the grid does not take on to it: 区分ルール設定's F7:保存, F8:削除 and
	' F12:閉じる (its KeyDown) did nothing while a cell was typed into. A function key (not F2, the grid's, nor F4, a
	' combo editor's drop-down) goes to the form, not on to the editor, which has no use for it (Mono's grid, once the
	' form's job has ended the edit, would give it to the form again).
	Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
		Dim key As Keys = CType(m.WParam.ToInt32(), Keys) And Keys.KeyCode
		Dim ed As IDataGridViewEditingControl = TryCast(EditingControl, IDataGridViewEditingControl)
		If GRID_MONO AndAlso m.Msg = &H100 AndAlso IsCurrentCellInEditMode AndAlso ed IsNot Nothing AndAlso Parent IsNot Nothing AndAlso
			key >= Keys.F1 AndAlso key <= Keys.F24 AndAlso key <> Keys.F2 AndAlso key <> Keys.F4 AndAlso ed.EditingControlWantsInputKey(key Or ModifierKeys, False) Then
			GetType(Control).GetMethod("ProcessKeyPreview", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Parent, {m})
			Return True
		End If
		Return MyBase.ProcessKeyPreview(m)
	End Function

	' Esc cancelling an edit gives the grid the focus, as .NET and Mono's EndEdit do: Mono's CancelEdit drops the editing
	' control that has it, and the keys (F7, F10, ...) then reached no control until a click.
	Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
		Dim bolCancel As Boolean = e.KeyCode = Keys.Escape AndAlso IsCurrentCellInEditMode AndAlso ContainsFocus
		Dim bolRet As Boolean = MyBase.ProcessDataGridViewKey(e)
		If bolCancel AndAlso Not IsCurrentCellInEditMode Then Focus()
		Return bolRet
	End Function
End Class

''' <summary>
''' The preview of the print menus, of the simple card, of 区分表/割符 印刷 and of the layout designer's test print. Mono
''' draws its pages in OnPaint under its print status dialog, which takes the focus and, once hidden, keeps it: the
''' screen's keys (F5, F12, Alt+Z) then reached no control until a click. The focus goes back to the screen's active
''' control, or to the screen.
''' </summary>
Public Class CS_PRINTPREVIEW
	Inherits PrintPreviewControl

	Protected Overrides Sub OnPaint(e As PaintEventArgs)
		Dim ownerForm As Form = FindForm()
		Dim bolFocus As Boolean = ownerForm IsNot Nothing AndAlso ownerForm.ContainsFocus
		MyBase.OnPaint(e)
		If bolFocus AndAlso Not ownerForm.ContainsFocus Then Call If(ownerForm.ActiveControl, ownerForm).Focus()
	End Sub
End Class

''' <summary>
''' Label with an optional border drawn over it after every WM_PAINT, as CS_PICTUREBOX does, and
''' text split into CustomMultiLines lines of CustomMultiDigit bytes when more than one line is set.
''' </summary>
Public Class CS_LABEL
	Inherits Label

	Private Const WM_PAINT As Integer = &HF

	''' <summary>
	''' Transparent, the default, means no border is drawn.
	''' </summary>
	Public Property CustomBorderColor() As Color
		Get
			Return mCustomBorderColor
		End Get
		Set
			mCustomBorderColor = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomBorderColor As Color = Color.Transparent

	Public Property CustomBorderWidth() As Integer
		Get
			Return mCustomBorderWidth
		End Get
		Set
			mCustomBorderWidth = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomBorderWidth As Integer = 1

	Public Property CustomMultiDigit() As Integer
		Get
			Return mCustomMultiDigit
		End Get
		Set
			mCustomMultiDigit = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomMultiDigit As Integer = 0

	Public Property CustomMultiLines() As Integer
		Get
			Return mCustomMultiLines
		End Get
		Set
			mCustomMultiLines = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomMultiLines As Integer = 0

	Protected Overrides Sub OnPaint(e As PaintEventArgs)
		If mCustomMultiLines < 2 Then
			MyBase.OnPaint(e)
			Exit Sub
		End If
		' Same line split as CS_PICTUREBOX: each line takes PF_STRINGLEFT of the remaining text.
		Dim tmpstring As String = Me.Text
		Dim tmpLineY As Integer = 1
		Using sb As New SolidBrush(Me.ForeColor)
			For i As Integer = 1 To mCustomMultiLines
				e.Graphics.DrawString(PF_STRINGLEFT(tmpstring, mCustomMultiDigit), Me.Font, sb, -1, tmpLineY)
				tmpstring = Microsoft.VisualBasic.Mid(tmpstring, Microsoft.VisualBasic.Len(Trim(PF_STRINGLEFT(tmpstring, mCustomMultiDigit))) + 1)
				tmpLineY = tmpLineY + (Me.Height \ mCustomMultiLines)
			Next i
		End Using
	End Sub

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		MyBase.WndProc(m)
		If m.Msg = WM_PAINT Then PS_DRAWBORDER(Me, mCustomBorderColor, mCustomBorderWidth)
	End Sub

	''' <summary>
	''' Draws a control's border rectangle inside its client area, unless the colour is Transparent.
	''' </summary>
	Friend Shared Sub PS_DRAWBORDER(ByVal ctl As Control, ByVal borderColor As Color, ByVal borderWidth As Integer)
		If borderColor = Color.Transparent Then Exit Sub
		Using g As Graphics = ctl.CreateGraphics(), myPen As New Pen(borderColor, borderWidth)
			g.DrawRectangle(myPen, 0, 0, ctl.Width - 1, ctl.Height - 1)
		End Using
	End Sub

End Class

''' <summary>
''' ComboBox with an optional border drawn over it after every WM_PAINT, as CS_LABEL does.
''' </summary>
Public Class CS_COMBOBOX
	Inherits ComboBox

	Private Const WM_PAINT As Integer = &HF

	''' <summary>
	''' Transparent, the default, means no border is drawn.
	''' </summary>
	Public Property CustomBorderColor() As Color
		Get
			Return mCustomBorderColor
		End Get
		Set
			mCustomBorderColor = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomBorderColor As Color = Color.Transparent

	Public Property CustomBorderWidth() As Integer
		Get
			Return mCustomBorderWidth
		End Get
		Set
			mCustomBorderWidth = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomBorderWidth As Integer = 1

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		MyBase.WndProc(m)
		If m.Msg = WM_PAINT Then CS_LABEL.PS_DRAWBORDER(Me, mCustomBorderColor, mCustomBorderWidth)
	End Sub

End Class
