' Edits one data-linkage definition: a header record in SWDataLinkage and its ordered field rows
' in SWDataLinkageField, both selected by CS_LINKAGENO, where 0 means a new definition. Load fills
' the header controls, builds DgvField as a read-only list of selectable fields, and binds
' DgvSetting to a table padded to 200 rows whose display columns translate stored byte codes into
' list strings read from the message XML. Menu items reach Insert, Delete, Save and Close through
' fncMenu_Click and S_FUNCTION_RET. Change handlers set the S_SAVECHECK flag, which FormClosing
' reads to offer a save. Rows are reordered by drag and drop, using the selection that MouseDown
' records for DragDrop.
Imports System.IO
Imports System.Data.OleDb
Friend Class fSLinkageField
	
	''' <summary>
	''' Linkage number to load. 0 means a new definition. Load reads it, so the caller must set it
	''' before the form loads. A successful save sets it to the saved number, so later saves update
	''' that record instead of inserting one.
	''' </summary>
	Public Property CS_LINKAGENO As Integer = 0			
	Private Const C_DGVS As String = "DgvSetting"			
	Private Const C_DGVF As String = "DgvField"			
	''' <summary>
	''' Adapter for the field-row queries. Load uses it to fill S_TBL, and S_RET_SAVE replaces it
	''' with one built on the save-time select so that OleDbCommandBuilder can derive the insert
	''' command.
	''' </summary>
	Private S_ADAPTER As New OleDbDataAdapter			
	''' <summary>
	''' Backing table for DgvSetting: the stored field rows plus the three display columns Dgv*,
	''' padded with blank rows to 200.
	''' </summary>
	Private S_TBL As New DataTable			
	Private sMsg As New basXML.PD_XML_MSGBOX_TYPE			
	
	''' <summary>
	''' Drag threshold box centred on the mouse-down point. Rectangle.Empty means the press missed
	''' every row, and no drag may start.
	''' </summary>
	Private S_RECTANGLE_DRAGBOX_MOUSEDOWN As Rectangle				
	''' <summary>
	''' Grid row under the last mouse-down, or -1 when the press missed every row.
	''' </summary>
	Private S_INTEGER_ROWINDEX_MOUSEDOWN As Integer					
	Private S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP As Integer	
	''' <summary>
	''' Ascending grid indices of the rows a drag will move. MouseDown fills it and DragDrop reads
	''' it.
	''' </summary>
	Private S_LIST_ROWINDEXSELECT As New List(Of Integer)			
	''' <summary>
	''' The three arrays map stored codes to display text: the code is the array position, so code 0
	''' is the first item read from the XML. Save maps the text back with Array.IndexOf.
	''' </summary>
	Private S_LIST_CHARACTER() As String							
	Private S_LIST_FULLHALF() As String								
	Private S_LIST_TYPE() As String									
	
	''' <summary>
	''' Unsaved-change flag. Each change handler sets it, a successful save clears it, and
	''' FormClosing prompts only while it is True.
	''' </summary>
	Private S_SAVECHECK As Boolean			
	
	
	''' <summary>
	''' Makes Enter move focus like Tab, and Shift+Enter move it backward. When a Button has focus,
	''' the key goes to the default handling so Enter still presses the button. Combinations with
	''' Ctrl or Alt are also left to the default handling.
	''' </summary>
	<System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
	Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
		
		If TypeOf Me.ActiveControl Is Button Then
			Return MyBase.ProcessDialogKey(keyData)
		ElseIf (keyData And Keys.KeyCode) = Keys.Enter _
			AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
			Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
			Return True
		Else
			Return MyBase.ProcessDialogKey(keyData)
		End If
		
	End Function
    ''' <summary>
    ''' Handles a stored value that is not among a combo column's items. The value is added to that
    ''' column's item list and then assigned again, so the row shows its value. Errors in other
    ''' column types are not acted on here, and no error dialog is shown for them.
    ''' </summary>
    Private Sub GridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
		
		If BasConst.PD_SYORI.sAppEnd Then Return
		Dim strSetVal As String = ""
		Dim C_GridView As DataGridView = DirectCast(sender, DataGridView)
		
		If TypeOf C_GridView.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
			Dim combo As DataGridViewComboBoxColumn = DirectCast(C_GridView.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
			strSetVal = C_GridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
			combo.Items.Add(strSetVal)
			C_GridView(e.ColumnIndex, e.RowIndex).Value = strSetVal
		End If
		
	End Sub
	
    ''' <summary>
    ''' Draws a 1-based row number in each row header, so row index 0 shows "1". Column-header cells
    ''' (RowIndex -1) keep the default drawing.
    ''' </summary>
    Private Sub GridView_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
		
		If BasConst.PD_SYORI.sAppEnd Then Return
		
		If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
			' The default parts are painted first so that the background and selection highlight
			' sit under the number. The text is then drawn right-aligned, inset 2 pixels. Setting
			' Handled stops the grid from painting over it.
			e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
			Dim indexRect As Rectangle = e.CellBounds
			indexRect.Inflate(-2, -2)
			TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), e.CellStyle.Font, indexRect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
			e.Handled = True
		End If
	End Sub
    ''' <summary>
    ''' Every menu item's Tag must hold an action name. S_FUNCTION_RET matches it against "Insert",
    ''' "Delete", "Save" and "Close", and any other tag does nothing.
    ''' </summary>
    Public Sub fncMenu_Click(Sender As Object, e As EventArgs)
		
		S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
		
	End Sub
    Private Sub S_FUNCTION_RET(Optional strRetSyori As String = Nothing)
		
		Select Case strRetSyori
			Case "Insert" : S_RET_INSERT()
			Case "Delete" : S_RET_DELETE()
			Case "Save" : S_RET_SAVE(False)
			Case "Close" : Me.Close()
		End Select
		
	End Sub
	
    ''' <summary>
    ''' Inserts a blank data row at the current row after the user confirms. The grid's last row is
    ''' then removed, whatever it holds, so the row count stays fixed. For example, with 200 rows
    ''' and the cursor on row 3, a blank row goes in at 3, rows 3 to 198 move down by one, and old
    ''' row 199 is dropped.
    ''' </summary>
    Private Sub S_RET_INSERT()
		
		If MsgBoxResult.Yes = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Insert"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
			With DgvSetting
				Dim tblSetting As DataTable = CType(.DataSource, DataTable)
				Dim dr As DataRow = tblSetting.NewRow
				Dim InsertIndex As Integer = .CurrentRow.Index
				Try
					
					tblSetting.Rows.InsertAt(dr, InsertIndex)
					' The grid is bound to tblSetting, so removing the grid row also removes its
					' underlying data row.
					.Rows.RemoveAt(.Rows.Count - 1)
					.CurrentCell = DgvSetting(0, InsertIndex)
				Catch ex As Exception
					MsgBox(Me.Name & "/S_RET_INSERT" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, BasConst.PD_APPTITLE)
				End Try
			End With
		End If
		
	End Sub
    ''' <summary>
    ''' Prompts only when there are unsaved changes. Cancel keeps the form open. Yes saves with
    ''' bolClose True, which skips the second confirmation, and keeps the form open if the save
    ''' fails. No closes the form without saving.
    ''' </summary>
    Private Sub fSLinkageField_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
		
		If S_SAVECHECK Then
			Select Case basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Close"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Save"))
				Case MsgBoxResult.Cancel : e.Cancel = True
				Case MsgBoxResult.Yes : If Not S_RET_SAVE(True) Then e.Cancel = True
			End Select
		End If
		
	End Sub
    Private Sub fSLinkageField_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		
		' The font name and size come from this form's node in the display-message XML. The size
		' text is converted with CSng, so it must be numeric.
		Me.Font = New System.Drawing.Font(basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Font", "Name"), CSng(basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Font", "Size")))
		Me.Text = basXML.PF_GETXMLNODESTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text").ToString
		
		' A failed control setup only shows the error message. Loading goes on afterward.
		If Not BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, Me.ToolTip1) Then
			sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & basXML.PF_XMLSTRING_INDEX("FormControlSetErr"))
			MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
		End If
		
		
		TextLinkageNo.MaxLength = 3
		TextLinkageAlertTime.MaxLength = 3
		
		ButtonLinkagePath.TabStop = False
		DgvField.TabStop = False
		
		' The timestamp-field combo lists only the mask fields whose F_Type is one of the two
		' strings tested here. Each item carries the field's F_No as its index.
		For i As Integer = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
			If PD_DATATABLE_MASKBAS.Rows(i).Item("F_Type").ToString = "日付" OrElse PD_DATATABLE_MASKBAS.Rows(i).Item("F_Type").ToString = "日時" Then
                ComboLinkageTimeStampField.Items.Add(New BasConst.CL_COMBOCOLUMN(DirectCast(PD_DATATABLE_MASKBAS.Rows(i).Item("F_No"), Integer), DirectCast(PD_DATATABLE_MASKBAS.Rows(i).Item("F_Name"), String)))
            End If
		Next
		
		
		Dim tbl As New DataTable
		Dim adp As New OleDbDataAdapter
		Dim strwork As String = ""
		
		PD_SQLWORK = "Select * From SWDataLinkage Where LinkageNo = " & CS_LINKAGENO.ToString
		
		adp = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
		adp.Fill(tbl)
		
		strwork = ""
		
		' Header values are filled only when the record exists. For a new definition (number 0)
		' the controls keep their designer defaults.
		If 0 < tbl.Rows.Count Then
			
			TextLinkageNo.Text = CS_LINKAGENO.ToString
			
			TextLinkageName.Text = tbl.Rows(0).Item("LinkageName").ToString
			TextLinkagePath.Text = tbl.Rows(0).Item("LinkagePath").ToString
			TextLinkageComment.Text = tbl.Rows(0).Item("LinkageComment").ToString
			
			strwork = tbl.Rows(0).Item("LinkageTimeStamp").ToString
			' Each of these loops steps SelectedIndex through the items until an item's index, as
			' text, equals the stored value. If no item matches, the loop ends with the last item
			' selected. If the combo is empty, nothing is selected. These changes do not set
			' S_SAVECHECK, because the change handlers are attached at the end of Load.
			For i As Integer = 0 To ComboLinkageTimeStamp.Items.Count - 1
				ComboLinkageTimeStamp.SelectedIndex = i
				If DirectCast(ComboLinkageTimeStamp.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString = strwork Then
					Exit For
				End If
			Next
			
			strwork = tbl.Rows(0).Item("LinkageType").ToString
			For i As Integer = 0 To ComboLinkageType.Items.Count - 1
				ComboLinkageType.SelectedIndex = i
				If DirectCast(ComboLinkageType.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString = strwork Then
					Exit For
				End If
			Next
			
			strwork = tbl.Rows(0).Item("LinkageHeader").ToString
			For i As Integer = 0 To ComboLinkageHeader.Items.Count - 1
				ComboLinkageHeader.SelectedIndex = i
				If DirectCast(ComboLinkageHeader.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString = strwork Then
					Exit For
				End If
			Next
			
			strwork = tbl.Rows(0).Item("LinkageWriting").ToString
			For i As Integer = 0 To ComboLinkageWriting.Items.Count - 1
				ComboLinkageWriting.SelectedIndex = i
				If DirectCast(ComboLinkageWriting.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString = strwork Then
					Exit For
				End If
			Next
			
			strwork = tbl.Rows(0).Item("LinkageCode").ToString
			For i As Integer = 0 To ComboLinkageCode.Items.Count - 1
				ComboLinkageCode.SelectedIndex = i
				If DirectCast(ComboLinkageCode.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString = strwork Then
					Exit For
				End If
			Next
			
			strwork = tbl.Rows(0).Item("LinkageFieldDelimiter").ToString
			For i As Integer = 0 To ComboLinkageFieldDelimiter.Items.Count - 1
				ComboLinkageFieldDelimiter.SelectedIndex = i
				If DirectCast(ComboLinkageFieldDelimiter.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString = strwork Then
					Exit For
				End If
			Next
			
			strwork = tbl.Rows(0).Item("LinkageTextDelimiter").ToString
			For i As Integer = 0 To ComboLinkageTextDelimiter.Items.Count - 1
				ComboLinkageTextDelimiter.SelectedIndex = i
				If DirectCast(ComboLinkageTextDelimiter.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString = strwork Then
					Exit For
				End If
			Next
			
			' A stored -1 means no timestamp field. The combo is then left without a selection,
			' its Text stays empty, and save writes -1 again.
			If -1 < DirectCast(tbl.Rows(0).Item("LinkageTimeStampField"), Integer) Then
				For i As Integer = 0 To ComboLinkageTimeStampField.Items.Count - 1
					ComboLinkageTimeStampField.SelectedIndex = i
					If DirectCast(ComboLinkageTimeStampField.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX = DirectCast(tbl.Rows(0).Item("LinkageTimeStampField"), Integer) Then
						Exit For
					End If
				Next
			End If
			
			' DirectCast requires the column to come back as Single. The value is shown with one
			' decimal, so 2 shows as "2.0".
			TextLinkageAlertTime.Text = DirectCast(tbl.Rows(0).Item("LinkageAlertTime"), Single).ToString("0.0")
			
		End If
		
		' DgvField is a read-only pick list. Its cells 0, 1 and 2 are the F_No, display-name and
		' F_LineNo columns, and the double-click handler reads the first and last of these by
		' name.
		With DgvField
			.ScrollBars = System.Windows.Forms.ScrollBars.Both
			.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
			.ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)
			.AllowUserToAddRows = False
			.AllowUserToDeleteRows = False
			.AutoGenerateColumns = False
			.AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
			.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
			.RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 4).Width
			.EditMode = DataGridViewEditMode.EditOnEnter
			.ReadOnly = True
			.AllowDrop = False
			.MultiSelect = False
			.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
		End With
		PS_FORM_GRIDSET(DgvField, Me.Name, "Field")
		
		PD_SQLWORK = "Select F_No,F_Name,F_Dnp From SMMask Order By F_No"
		adp = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
		tbl = New DataTable
		adp.Fill(tbl)
		
		' Row 0 is a fixed entry with number 0. Each SMMask field follows in F_No order, and the
		' list ends with the fixed numbers 501 and 511 to 515. Only these fixed rows and the
		' SMMask numbers reach the grid.
		Dim intRowIndex As Integer = 0
		With DgvField
			.Rows.Add()
			.Rows(intRowIndex).Cells(0).Value = 0
			.Rows(intRowIndex).Cells(1).Value = "登録番号"
			.Rows(intRowIndex).Cells(2).Value = 0
			intRowIndex += 1
			
			For i As Integer = 0 To tbl.Rows.Count - 1
				
				' A field with F_Dnp set becomes one row per line, with F_LineNo running from 1 to
				' sLinesCount. Its values are read from PD_DATATABLE_MASKALL at the same index i,
				' and the name gets a full-width line-number suffix. With sLinesCount 3, the field
				' gives three rows with line numbers 1, 2 and 3. Any other field gets a single row
				' with line number 0.
				If DirectCast(tbl.Rows(i)("F_Dnp"), Boolean) = True Then
					
					For j As Integer = 1 To PD_SYSTEM_SETTING.sLinesCount
                        .Rows.Add()
                        .Rows(intRowIndex).Cells(0).Value = PD_DATATABLE_MASKALL.Rows(i).Item("F_No").ToString
                        .Rows(intRowIndex).Cells(1).Value = PD_DATATABLE_MASKALL.Rows(i).Item("F_Name").ToString & "（" & StrConv(CStr(j), VbStrConv.Wide) & "）"
                        .Rows(intRowIndex).Cells(2).Value = j
                        intRowIndex += 1
					Next
				Else
                    .Rows.Add()
                    .Rows(intRowIndex).Cells(0).Value = tbl.Rows(i).Item("F_No")
                    .Rows(intRowIndex).Cells(1).Value = tbl.Rows(i).Item("F_Name")
                    .Rows(intRowIndex).Cells(2).Value = 0
                    intRowIndex += 1
				End If
			Next
			
            .Rows.Add()
            .Rows(intRowIndex).Cells(0).Value = 501
            .Rows(intRowIndex).Cells(1).Value = "作業連番"
            .Rows(intRowIndex).Cells(2).Value = 0
            intRowIndex += 1
            .Rows.Add()
            .Rows(intRowIndex).Cells(0).Value = 511
            .Rows(intRowIndex).Cells(1).Value = "区分番号"
            .Rows(intRowIndex).Cells(2).Value = 0
            intRowIndex += 1
            .Rows.Add()
            .Rows(intRowIndex).Cells(0).Value = 512
            .Rows(intRowIndex).Cells(1).Value = "印刷順番"
            .Rows(intRowIndex).Cells(2).Value = 0
            intRowIndex += 1
            .Rows.Add()
            .Rows(intRowIndex).Cells(0).Value = 513
            .Rows(intRowIndex).Cells(1).Value = "区分区切"
            .Rows(intRowIndex).Cells(2).Value = 0
            intRowIndex += 1
            .Rows.Add()
            .Rows(intRowIndex).Cells(0).Value = 514
            .Rows(intRowIndex).Cells(1).Value = "着店/仕分CD"
            .Rows(intRowIndex).Cells(2).Value = 0
            intRowIndex += 1
            .Rows.Add()
            .Rows(intRowIndex).Cells(0).Value = 515
            .Rows(intRowIndex).Cells(1).Value = "区分分類"
            .Rows(intRowIndex).Cells(2).Value = 0
        End With
		
		tbl.Dispose()
		adp.Dispose()
		
		
		' DgvSetting is the editable grid. MultiSelect and AllowDrop support the drag-and-drop
		' reordering handled below.
		With DgvSetting
			.ScrollBars = System.Windows.Forms.ScrollBars.Both
			.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
			.ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)
			.AllowUserToAddRows = False
			.AllowUserToDeleteRows = True
			.AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
			.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
			.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
			.RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 4).Width
			.EditMode = DataGridViewEditMode.EditOnEnter
			.AutoGenerateColumns = False
			.AllowDrop = True
			.MultiSelect = True
		End With
		PS_FORM_GRIDSET(DgvSetting, Me.Name, "Setting")
		
		
		' The item lists for Setting grid fields 1, 2 and 4 fill the code arrays in XML order, and
		' each Resize grows the array by one. If a list has no items, its array stays Nothing.
		Dim nodes As Xml.XmlNodeList
		Dim element As Xml.XmlElement
		nodes = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView" & basXML.PF_XMLSTRING_INDEX("Setting"), "Field" & basXML.PF_XMLSTRING_INDEX("1"), "ComboBoxList", "Item")
		For i As Integer = 0 To nodes.Count - 1
			Array.Resize(S_LIST_CHARACTER, i + 1)
			element = DirectCast(nodes.Item(i), Xml.XmlElement)
			S_LIST_CHARACTER(S_LIST_CHARACTER.Length - 1) = element.InnerText
		Next
		
		nodes = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView" & basXML.PF_XMLSTRING_INDEX("Setting"), "Field" & basXML.PF_XMLSTRING_INDEX("2"), "ComboBoxList", "Item")
		For i As Integer = 0 To nodes.Count - 1
			Array.Resize(S_LIST_FULLHALF, i + 1)
			element = DirectCast(nodes.Item(i), Xml.XmlElement)
			S_LIST_FULLHALF(S_LIST_FULLHALF.Length - 1) = element.InnerText
		Next
		
		nodes = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView" & basXML.PF_XMLSTRING_INDEX("Setting"), "Field" & basXML.PF_XMLSTRING_INDEX("4"), "ComboBoxList", "Item")
		For i As Integer = 0 To nodes.Count - 1
			Array.Resize(S_LIST_TYPE, i + 1)
			element = DirectCast(nodes.Item(i), Xml.XmlElement)
			S_LIST_TYPE(S_LIST_TYPE.Length - 1) = element.InnerText
		Next
		
		Me.DgvSetting.Columns("LinkageValue").DefaultCellStyle.WrapMode = DataGridViewTriState.True
		
		PD_SQLWORK = "Select LinkageNo, LinkageOrder, LinkageField, LinkageCharacter, LinkageFullHalf, LinkageDigit, LinkageType, LinkageValue "
		PD_SQLWORK &= "FROM SWDataLinkageField Where LinkageNo = " & CS_LINKAGENO.ToString
		PD_SQLWORK &= " Order By LinkageOrder"
		
		S_ADAPTER = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
		' AddWithKey also brings in the table's key information with the rows.
		S_ADAPTER.MissingSchemaAction = MissingSchemaAction.AddWithKey
		
		S_ADAPTER.Fill(S_TBL)
		
		' These string columns hold the display text for the three coded columns. They exist only
		' in S_TBL, not in the database table.
		S_TBL.Columns.Add("DgvCharacter", GetType(String))
		S_TBL.Columns.Add("DgvFullHalf", GetType(String))
		S_TBL.Columns.Add("DgvType", GetType(String))
		
		If 0 < S_TBL.Rows.Count Then
			
			' Each stored code must come back as Byte and is used as an array position, so code 2
			' shows the third item. A null code, a code out of range or a missing list throws
			' here. The exception is swallowed, and the display cell stays empty.
			For i As Integer = 0 To S_TBL.Rows.Count - 1
				Try
					S_TBL.Rows(i).Item("DgvCharacter") = S_LIST_CHARACTER(DirectCast(S_TBL.Rows(i).Item("LinkageCharacter"), Byte))
				Catch ex As Exception
				End Try
				
				Try
					S_TBL.Rows(i).Item("DgvFullHalf") = S_LIST_FULLHALF(DirectCast(S_TBL.Rows(i).Item("LinkageFullHalf"), Byte))
				Catch ex As Exception
				End Try
				
				Try
					S_TBL.Rows(i).Item("DgvType") = S_LIST_TYPE(DirectCast(S_TBL.Rows(i).Item("LinkageType"), Byte))
				Catch ex As Exception
				End Try
			Next
			
		End If
		
		' Pads the table to exactly 200 rows, so 12 stored rows get 188 blank ones. Save skips any
		' row whose LinkageField is empty.
		If S_TBL.Rows.Count < 200 Then
			For i As Integer = S_TBL.Rows.Count To 199
				S_TBL.Rows.Add(S_TBL.NewRow)
			Next
		End If
		
		DgvSetting.DataSource = S_TBL
		
		S_TBL.Dispose()
		S_ADAPTER.Dispose()
		
		
		' The linkage number can be typed only for a new definition. For an existing one it is the
		' record key used by the update and the field-row delete, so it is locked.
		If CS_LINKAGENO <> 0 Then
			TextLinkageNo.Enabled = False
			TextLinkageName.Focus()
		Else
			TextLinkageNo.Enabled = True
			TextLinkageNo.Focus()
		End If
		
		fncMenu.Font = PD_FONT_MENUSTRIP
		If Not PF_MENUSTRIPSET(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, "", fncMenu, True) Then
			MsgBox("Function Set Err")
		End If
		' Routes top-level menu items and their direct drop-down items through fncMenu_Click.
		' Deeper sub-menu items get no handler.
		With fncMenu
			For i As Integer = 0 To .Items.Count - 1
				AddHandler .Items.Item(i).Click, AddressOf fncMenu_Click
				For j As Integer = 0 To CType(.Items.Item(i), ToolStripMenuItem).DropDownItems.Count - 1
					AddHandler CType(.Items.Item(i), ToolStripMenuItem).DropDownItems.Item(j).Click, AddressOf fncMenu_Click
				Next
			Next
		End With
		
		fncMenu.SendToBack()
		
		' The handlers are attached only after all controls and grids are filled, so loading does
		' not set S_SAVECHECK.
		AddHandler DgvSetting.DataError, AddressOf GridView_DataError
		AddHandler DgvSetting.CellPainting, AddressOf GridView_CellPainting
		AddHandler DgvSetting.MouseDown, AddressOf GridView_MouseDown
		AddHandler DgvSetting.MouseMove, AddressOf GridView_MouseMove
		AddHandler DgvSetting.DragOver, AddressOf GridView_DragOver
		AddHandler DgvSetting.DragDrop, AddressOf GridView_DragDrop
		AddHandler DgvSetting.CellValueChanged, AddressOf GridView_CellValueChanged
		
		AddHandler TextLinkageNo.TextChanged, AddressOf TextBox_TextChanged
		AddHandler TextLinkageName.TextChanged, AddressOf TextBox_TextChanged
		AddHandler TextLinkagePath.TextChanged, AddressOf TextBox_TextChanged
		AddHandler TextLinkageComment.TextChanged, AddressOf TextBox_TextChanged
		AddHandler TextLinkageAlertTime.TextChanged, AddressOf TextBox_TextChanged
		
		AddHandler ComboLinkageCode.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
		AddHandler ComboLinkageFieldDelimiter.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
		AddHandler ComboLinkageHeader.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
		AddHandler ComboLinkageTextDelimiter.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
		AddHandler ComboLinkageTimeStamp.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
		AddHandler ComboLinkageType.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
		AddHandler ComboLinkageWriting.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
		AddHandler ComboLinkageTimeStampField.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
		
		' The alert time accepts only decimal-type keys, and leaving the box clamps and formats
		' it. See txtBox_LostFocus.
		AddHandler TextLinkageAlertTime.KeyPress, AddressOf txtBox_KeyPress
		AddHandler TextLinkageAlertTime.LostFocus, AddressOf txtBox_LostFocus
		
		
	End Sub
    Private Sub DgvField_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DgvField.CellDoubleClick
		
		
		Dim strItem As String = ""
		
		With DgvField
			
			strItem = "[" & CInt(.Rows(.CurrentRow.Index).Cells("F_No").Value).ToString("000") & "]"
			
			If .Rows(.CurrentRow.Index).Cells("F_LineNo").Value.ToString <> "0" Then
				strItem = strItem & "{" & CInt(.Rows(.CurrentRow.Index).Cells("F_LineNo").Value).ToString("000") & "}"
			End If
		End With
		
		Dim intRow As Integer = DgvSetting.CurrentCell.RowIndex
		
		With DgvSetting
			' The target row must already have its field, character, full/half, type and digit
			' set. Otherwise a message is shown and nothing is written.
			If .Rows(intRow).Cells("LinkageField").Value.ToString = "" OrElse _
				.Rows(intRow).Cells("DgvCharacter").Value.ToString = "" OrElse _
				.Rows(intRow).Cells("DgvFullHalf").Value.ToString = "" OrElse _
				.Rows(intRow).Cells("DgvType").Value.ToString = "" OrElse _
				.Rows(intRow).Cells("LinkageDigit").Value.ToString = "" Then
				
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView" & basXML.PF_XMLSTRING_INDEX("Field"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("SettingNothing"))
                Return
            End If
			
			' For this type the token replaces the whole value. For the other types it is
			' appended, with a space before it when the cell already holds text, so "[001]"
			' followed by "[012]" becomes "[001] [012]".
			If .Rows(intRow).Cells("DgvType").Value.ToString = "項目" Then
				.Rows(intRow).Cells("LinkageValue").Value = strItem
			Else
				If .Rows(intRow).Cells("LinkageValue").Value.ToString.Length <> 0 Then
                    strItem = " " & strItem
                End If
				
                .Rows(intRow).Cells("LinkageValue").Value = .Rows(intRow).Cells("LinkageValue").Value.ToString & strItem
			End If
		End With
		
	End Sub
	''' <summary>
	''' Deletes the selected rows after confirmation. Rows count as selected only through row-header
	''' selection, so a selected cell alone gives the "Exp" message instead.
	''' </summary>
	Private Sub S_RET_DELETE()
		
		With DgvSetting
			If .SelectedRows.Count = 0 Then
				basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Delete"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Exp"))
			Else
				If MsgBoxResult.Yes = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Delete"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
					Dim tblSetting As DataTable = CType(.DataSource, DataTable)
					Try
						
						For Each dgvrWork As DataGridViewRow In .SelectedRows
							If Not dgvrWork.IsNewRow Then
								.Rows.Remove(dgvrWork)
							End If
						Next
						
						' Tops the grid back up to 200 rows. After deleting 3 of 200 rows, Count
						' is 197 and i runs from 198 to 200, adding 3 rows. Each i is passed as
						' the value of the table's first column. These rows have an empty
						' LinkageField, so save skips them.
						Dim intAddRowCt As Integer = 200
						For i As Integer = .Rows.Count + 1 To intAddRowCt
							tblSetting.Rows.Add(i)
						Next
						
					Catch ex As Exception
						MsgBox(Me.Name & "/S_RET_DELETE" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, BasConst.PD_APPTITLE)
					End Try
				End If
			End If
		End With
		
	End Sub
	
    ''' <summary>
    ''' Validates the header controls and then the grid rows, and writes both to the database. It
    ''' returns False on any validation message or database error. It returns True on success, and
    ''' also when the user answers No to the save confirmation.
    ''' </summary>
    Private Function S_RET_SAVE(Optional bolClose As Boolean = False) As Boolean
		
		S_RET_SAVE = True
		' Commits the cell being edited so that its text takes part in validation and saving.
		DgvSetting.CommitEdit(DataGridViewDataErrorContexts.Commit)
		
		Dim strwork As String = Nothing
		Dim strLinkageValue As String = Nothing
		Dim strSetData As String = Nothing
		Dim intBracketCount As Integer = 0
		Dim intBracketLengthCount As Integer = 0
		Dim intBracketValue As Integer = 0
		Dim strItemName As String = ""
		Dim strMsgName As String = ""
		
		' The header checks are nested Ifs. A failed check sets the control and message keys and
		' falls through to Cannot_MSGBOX, because only the success path ends with GoTo Rtn. A
		' check that sits outside the nesting jumps there directly.
		If "" = TextLinkageNo.Text OrElse "0" = TextLinkageNo.Text Then
			
			strItemName = "TextLinkageNo"
			strMsgName = "LinkageNoNothing"
			
		Else
			
			' Only a new definition checks that the number is unused. The scalar result is
			' compared as text, so any count other than "0" rejects the number.
			If CS_LINKAGENO = 0 Then	
				PD_SQLWORK = "Select Count(ID) As ct From SWDataLinkage Where LinkageNo = " & TextLinkageNo.Text
				If "0" <> PF_EXECUTESCALAR(PD_SQLWORK) Then
					
					strItemName = "TextLinkageNo"
					strMsgName = "LinkageNoOverlap"
					
					GoTo Cannot_MSGBOX
				End If
			End If
			
			If "" = TextLinkageName.Text Then
				
				strItemName = "TextLinkageName"
				strMsgName = "LinkageNameNothing"
				
			Else
				
				If "" = TextLinkagePath.Text Then
					
					strItemName = "TextLinkagePath"
					strMsgName = "LinkagePathNothing"
					
				Else
					
					If "" = ComboLinkageType.Text Then
						
						strItemName = "ComboLinkageType"
						strMsgName = "LinkageTypeNothing"
						
					Else
						
						' Only this type requires the field and text delimiters. For other types
						' they may stay unselected, and each is then saved as 0.
						If ComboLinkageType.Text = "可変長" Then
							
							If "" = ComboLinkageFieldDelimiter.Text Then
								
								strItemName = "ComboLinkageFieldDelimiter"
								strMsgName = "LinkageFieldDelimiter"
								
								GoTo Cannot_MSGBOX
							End If
							
							If "" = ComboLinkageTextDelimiter.Text Then
								
								strItemName = "ComboLinkageTextDelimiter"
								strMsgName = "LinkageTextDelimiterNothing"
								
								GoTo Cannot_MSGBOX
							End If
							
						End If
						
						If "" = ComboLinkageCode.Text Then
							
							strItemName = "ComboLinkageCode"
							strMsgName = "LinkageCodeNothing"
							
						Else
							
							If "" = ComboLinkageWriting.Text Then
								
								strItemName = "ComboLinkageWriting"
								strMsgName = "LinkageWritingNothing"
								
							Else
								
								If "" = ComboLinkageTimeStamp.Text Then
									
									strItemName = "ComboLinkageTimeStamp"
									strMsgName = "LinkageTimeStampNothing"
									
								Else
									
									If "" = ComboLinkageHeader.Text Then
										
										strItemName = "ComboLinkageHeader"
										strMsgName = "LinkageHeaderNothing"
										
									Else
										
										With DgvSetting
											
											' Only rows with a LinkageField count. Each counted
											' row must also have its character, full/half, digit
											' and type set. intBracketCount counts these rows
											' here, and at least one is required (see the check
											' after the loop).
											For intRow As Integer = 0 To .Rows.Count - 1
												
												If .Rows(intRow).Cells("LinkageField").Value.ToString = "" Then
													Continue For
												End If
												
												If .Rows(intRow).Cells("DgvCharacter").Value.ToString = "" OrElse _
													.Rows(intRow).Cells("DgvFullHalf").Value.ToString = "" OrElse _
													.Rows(intRow).Cells("LinkageDigit").Value.ToString = "" OrElse _
													.Rows(intRow).Cells("DgvType").Value.ToString = "" Then
													
													GoTo Cannot_Save
												End If	
												
												intBracketCount += 1
												
												' Only the two types tested here have their
												' LinkageValue checked as an expression. Rows of
												' other types are saved without checking.
												If .Rows(intRow).Cells("DgvType").Value.ToString = "計算" OrElse _
													.Rows(intRow).Cells("DgvType").Value.ToString = "項目" Then
													
													strLinkageValue = .Rows(intRow).Cells("LinkageValue").Value.ToString
													If strLinkageValue <> Nothing Then
														
														strSetData = strLinkageValue
														strwork = Nothing
														
														' Scans the expression one character at a time. A
														' "[n]" or "{n}" token must hold a number: 0, 501 or
														' 1 to 200 for "[", and 1 to 200 for "{". Both kinds
														' are rewritten into strwork as "[NNN]", and every
														' other character is copied unchanged. A number
														' outside those ranges rejects the row.
														For i As Integer = 0 To strSetData.Length - 1
															
															' Trace for "[012]+{2}": at i=0 the closing bracket
															' is found at 4, so the length is 3. The number 12
															' is in range, strwork becomes "[012]", and i moves
															' to 4. The loop then steps to "+", which is copied.
															' At i=6 the closing brace is at 8, and "2" becomes
															' "[002]". The result is "[012]+[002]".
															If strSetData.Substring(i, 1) = "[" Then
																
																intBracketLengthCount = strSetData.IndexOf("]"c, i + 1) - i - 1
																
																' A missing closing bracket makes IndexOf return -1,
																' which gives a negative length. An empty "[]" gives
																' length 0, and IsNumeric fails on the empty text.
																' Both reject the row.
																If 0 > intBracketLengthCount Then
																	GoTo Cannot_Save
																End If
																
																If IsNumeric(strSetData.Substring(i + 1, intBracketLengthCount)) = True Then
																	intBracketValue = CInt(strSetData.Substring(i + 1, intBracketLengthCount))
																	Select Case intBracketValue
																		Case 0, 501
																		Case 1 To 200
																		Case Else
																			GoTo Cannot_Save
																	End Select
																	strwork &= "[" & intBracketValue.ToString("000") & "]"
																Else
																	GoTo Cannot_Save
																End If
																' Moves i onto the closing bracket. The loop's own
																' increment then steps past it.
																i += intBracketLengthCount + 1
																
															ElseIf strSetData.Substring(i, 1) = "{" Then
																
																intBracketLengthCount = strSetData.IndexOf("}"c, i + 1) - i - 1
																
																If 0 > intBracketLengthCount Then
																	GoTo Cannot_Save
																End If
																
																If IsNumeric(strSetData.Substring(i + 1, intBracketLengthCount)) = True Then
																	intBracketValue = CInt(strSetData.Substring(i + 1, intBracketLengthCount))
																	Select Case intBracketValue
																		Case 1 To 200
																		Case Else
																			GoTo Cannot_Save
																	End Select
																	strwork &= "[" & intBracketValue.ToString("000") & "]"
																Else
																	GoTo Cannot_Save
																End If
																i += intBracketLengthCount + 1
																
															Else
																strwork &= strSetData.Substring(i, 1)
															End If
														Next
													End If
													
													' The rewritten expression must end in ")", "]", a
													' digit or a double quote. Each bracket pair is then
													' checked only for an even count, not for order, so
													' ")(" passes the round-bracket check. Only this
													' check uses strwork. The database receives the
													' cell's original text.
													If strwork <> Nothing Then
														Select Case strwork.Substring(strwork.Length - 1, 1).ToUpper
															Case ")", "]", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", Chr(&H22)
																
																intBracketLengthCount = 0
																For i As Integer = 0 To strwork.Length - 1
																	strSetData = strwork.Substring(i, 1)
																	If strSetData = "[" OrElse strSetData = "]" Then
																		intBracketLengthCount += 1
																	End If
																Next
																
																If intBracketLengthCount Mod 2 = 1 Then
																	GoTo Cannot_Save
																End If
																
																intBracketLengthCount = 0
																For i As Integer = 0 To strwork.Length - 1
																	strSetData = strwork.Substring(i, 1)
																	If strSetData = "(" OrElse strSetData = ")" Then
																		intBracketLengthCount += 1
																	End If
																Next
																
																If intBracketLengthCount Mod 2 = 1 Then
																	GoTo Cannot_Save
																End If
																
																intBracketLengthCount = 0
																For i As Integer = 0 To strwork.Length - 1
																	strSetData = strwork.Substring(i, 1)
																	If strSetData = "{" OrElse strSetData = "}" Then
																		intBracketLengthCount += 1
																	End If
																Next
																
																If intBracketLengthCount Mod 2 = 1 Then
																	GoTo Cannot_Save
																End If
																
															Case Else
																GoTo Cannot_Save
														End Select
													End If
												End If
											Next
											
										End With
										
										If 0 = intBracketCount Then
											GoTo Cannot_Save
										End If
										
										' When saving on close, the user has already agreed in
										' FormClosing, so no second confirmation is shown.
										If Not bolClose Then
											If MsgBoxResult.No = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
												Return True
											End If
										End If
										Try
											If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
											' A new definition inserts its header and an existing
											' one updates it. Text values have single quotes
											' doubled. The linkage number and alert time are put
											' into the SQL as typed; their key filters and the
											' focus-loss handlers are what keep them numeric.
											If CS_LINKAGENO = 0 Then
												
												PD_SQLWORK = "Insert Into SwDataLinkage ( LinkageNo, LinkageName, LinkagePath, LinkageTimeStamp, LinkageType, LinkageFieldDelimiter, "
												PD_SQLWORK &= "LinkageTextDelimiter, LinkageHeader, LinkageWriting, LinkageCode, LinkageComment, "
												PD_SQLWORK &= "LinkageTimeStampField, LinkageAlertTime) "
												PD_SQLWORK &= "Values( " & TextLinkageNo.Text & ", "
												PD_SQLWORK &= "'" & TextLinkageName.Text.Replace("'", "''") & "', "
												PD_SQLWORK &= "'" & TextLinkagePath.Text.Replace("'", "''") & "', "
												PD_SQLWORK &= DirectCast(ComboLinkageTimeStamp.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString & ", "
												PD_SQLWORK &= DirectCast(ComboLinkageType.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString & ", "
												PD_SQLWORK &= If(ComboLinkageFieldDelimiter.SelectedItem Is Nothing, "0", DirectCast(ComboLinkageFieldDelimiter.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString) & ", "
												PD_SQLWORK &= If(ComboLinkageTextDelimiter.SelectedItem Is Nothing, "0", DirectCast(ComboLinkageTextDelimiter.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString) & ", "
												PD_SQLWORK &= DirectCast(ComboLinkageHeader.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString & ", "
												PD_SQLWORK &= DirectCast(ComboLinkageWriting.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString & ", "
												PD_SQLWORK &= DirectCast(ComboLinkageCode.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString & ", "
												PD_SQLWORK &= "'" & TextLinkageComment.Text.Replace("'", "''") & "', "
												' An empty timestamp-field selection is stored as
												' -1, the value Load treats as no selection.
												If "" = ComboLinkageTimeStampField.Text Then
                                                PD_SQLWORK &= "-1, "
                                            Else
                                                PD_SQLWORK &= DirectCast(ComboLinkageTimeStampField.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString & ", "
                                            End If
												PD_SQLWORK &= TextLinkageAlertTime.Text & ") "
												
											Else
												
												PD_SQLWORK = "Update SwDataLinkage Set "
												PD_SQLWORK &= "LinkageName = '" & TextLinkageName.Text.Replace("'", "''") & "', "
												PD_SQLWORK &= "LinkagePath = '" & TextLinkagePath.Text.Replace("'", "''") & "', "
												PD_SQLWORK &= "LinkageTimeStamp = " & DirectCast(ComboLinkageTimeStamp.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX & ", "
												PD_SQLWORK &= "LinkageType = " & DirectCast(ComboLinkageType.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX & ", "
												PD_SQLWORK &= "LinkageFieldDelimiter = " & If(ComboLinkageFieldDelimiter.SelectedItem Is Nothing, "0", DirectCast(ComboLinkageFieldDelimiter.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString) & ", "
												PD_SQLWORK &= "LinkageTextDelimiter = " & If(ComboLinkageTextDelimiter.SelectedItem Is Nothing, "0", DirectCast(ComboLinkageTextDelimiter.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX.ToString) & ", "
												PD_SQLWORK &= "LinkageHeader = " & DirectCast(ComboLinkageHeader.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX & ", "
												PD_SQLWORK &= "LinkageWriting = " & DirectCast(ComboLinkageWriting.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX & ", "
												PD_SQLWORK &= "LinkageCode = " & DirectCast(ComboLinkageCode.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX & ", "
												PD_SQLWORK &= "LinkageComment = '" & TextLinkageComment.Text.Replace("'", "''") & "', "
												If "" = ComboLinkageTimeStampField.Text Then
                                                PD_SQLWORK &= "LinkageTimeStampField = -1, "
                                            Else
                                                PD_SQLWORK &= "LinkageTimeStampField = " & DirectCast(ComboLinkageTimeStampField.SelectedItem, BasConst.CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX & ", "
                                            End If
												PD_SQLWORK &= "LinkageAlertTime = " & TextLinkageAlertTime.Text & " "
												PD_SQLWORK &= "Where LinkageNo = " & TextLinkageNo.Text
											End If
											
											PF_EXECUTENONQUERY(PD_SQLWORK, , True)	
											
											' The field rows are replaced as a whole: all stored
											' rows for this number are deleted, and then every
											' non-empty grid row is added again.
											PD_SQLWORK = "Delete * From SwDataLinkageField Where LinkageNo = " & TextLinkageNo.Text
											PF_EXECUTENONQUERY(PD_SQLWORK, , True)	
											
											' This select now returns no rows. It supplies the
											' table schema, and OleDbCommandBuilder builds the
											' insert command from it for Update.
											PD_SQLWORK = "Select * FROM SWDataLinkageField Where LinkageNo = " & TextLinkageNo.Text
											S_ADAPTER = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
											Dim sTbl As New DataTable
											S_ADAPTER.Fill(sTbl)
											
											Dim sDr As DataRow = Nothing
											' intBracketCount is reused as LinkageOrder, numbered
											' from 1 over non-empty rows only, so blank rows close
											' up. Filled grid rows 0, 3 and 7 are saved with
											' orders 1, 2 and 3.
											intBracketCount = 1
											For intRow As Integer = 0 To DgvSetting.Rows.Count - 1
												
												If DgvSetting.Rows(intRow).Cells("LinkageField").Value.ToString = "" Then
													Continue For
												End If
												
												sDr = sTbl.NewRow
												sDr("LinkageNo") = TextLinkageNo.Text
												sDr("LinkageOrder") = intBracketCount
												sDr("LinkageField") = DgvSetting.Rows(intRow).Cells("LinkageField").Value.ToString
												' Display text is turned back into its code by its
												' position in the list. Text that is not in the list
												' becomes -1.
												sDr("LinkageCharacter") = Array.IndexOf(S_LIST_CHARACTER, DgvSetting.Rows(intRow).Cells("DgvCharacter").Value.ToString)
												sDr("LinkageFullHalf") = Array.IndexOf(S_LIST_FULLHALF, DgvSetting.Rows(intRow).Cells("DgvFullHalf").Value.ToString)
												sDr("LinkageDigit") = DgvSetting.Rows(intRow).Cells("LinkageDigit").Value.ToString
												sDr("LinkageType") = Array.IndexOf(S_LIST_TYPE, DgvSetting.Rows(intRow).Cells("Dgvtype").Value.ToString)
												sDr("LinkageValue") = DgvSetting.Rows(intRow).Cells("LinkageValue").Value.ToString
												
												sTbl.Rows.Add(sDr)
												intBracketCount += 1
												
											Next
											Dim cb As New OleDbCommandBuilder(S_ADAPTER)
											S_ADAPTER.Update(sTbl)
											cb.Dispose()
											S_TBL.Dispose()
											S_ADAPTER.Dispose()
											
											If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
										Catch ex As Exception
											If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
											MsgBox(Me.Name & "/S_RET_SAVE" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, BasConst.PD_APPTITLE)
											S_RET_SAVE = False
											GoTo Rtn
										End Try
										basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Complet"))
										' Once saved, the number becomes this form's key, so a
										' later save runs the update path.
										CS_LINKAGENO = Integer.Parse(TextLinkageNo.Text)
										S_SAVECHECK = False
										S_RET_SAVE = True
										GoTo Rtn
									End If
								End If
							End If
						End If
					End If
				End If
			End If
		End If
		
' Header failures name the control involved, while grid failures below share one generic message.
Cannot_MSGBOX:
		basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX(strItemName), "MsgBox" & basXML.PF_XMLSTRING_INDEX(strMsgName))
		S_RET_SAVE = False
		Exit Function
		
Cannot_Save:
		basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Defect"))
		S_RET_SAVE = False
		
Rtn:
		Exit Function
		
	End Function
	''' <summary>
	''' Starts a move drag once the left button is held and the pointer leaves the threshold box set
	''' by MouseDown. The dragged row object is passed as the drag data, but DragDrop moves the rows
	''' in S_LIST_ROWINDEXSELECT and does not read that data.
	''' </summary>
	Private Sub GridView_MouseMove(sender As Object, e As MouseEventArgs)
		
		If ((e.Button And Windows.Forms.MouseButtons.Left) = Windows.Forms.MouseButtons.Left) Then
			If S_RECTANGLE_DRAGBOX_MOUSEDOWN <> Rectangle.Empty And Not S_RECTANGLE_DRAGBOX_MOUSEDOWN.Contains(e.X, e.Y) Then
				Dim dropffect As DragDropEffects = DgvSetting.DoDragDrop(DgvSetting.Rows(S_INTEGER_ROWINDEX_MOUSEDOWN), DragDropEffects.Move)
			End If
		End If
		
	End Sub
	
    ''' <summary>
    ''' Records the pressed row and the rows to move: every selected row, plus the pressed row if it
    ''' is not selected. The list is sorted because DragDrop removes rows in ascending order.
    ''' </summary>
    Private Sub GridView_MouseDown(sender As Object, e As MouseEventArgs)
		
		With DgvSetting
			S_INTEGER_ROWINDEX_MOUSEDOWN = .HitTest(e.X, e.Y).RowIndex
			
			If S_INTEGER_ROWINDEX_MOUSEDOWN <> -1 Then
				S_LIST_ROWINDEXSELECT.Clear()
				
				For Each G_ROW As DataGridViewRow In .Rows
					If G_ROW.Selected Then
						S_LIST_ROWINDEXSELECT.Add(G_ROW.Index)
					End If
				Next
				
				If Not .Rows(S_INTEGER_ROWINDEX_MOUSEDOWN).Selected Then
					S_LIST_ROWINDEXSELECT.Add(S_INTEGER_ROWINDEX_MOUSEDOWN)
				End If
				S_LIST_ROWINDEXSELECT.Sort()
				
				' Centres a box of the system drag size on the press point. A 4 by 4 size at (100,
				' 50) gives a box from (98, 48) that is 4 wide and 4 high.
				Dim g_DragSize As Size = SystemInformation.DragSize
				S_RECTANGLE_DRAGBOX_MOUSEDOWN = New Rectangle(New Point(CInt(e.X - (g_DragSize.Width * 0.5)), CInt(e.Y - (g_DragSize.Height * 0.5))), g_DragSize)
				
			Else
				S_RECTANGLE_DRAGBOX_MOUSEDOWN = Rectangle.Empty
			End If
			
		End With
		
	End Sub
	
    Private Sub GridView_DragOver(sender As Object, e As DragEventArgs)
		e.Effect = Windows.Forms.DragDropEffects.Move
	End Sub
	
    ''' <summary>
    ''' Moves the recorded rows so that they land just before the row under the pointer. Grid row
    ''' indices are used as DataTable row indices, which holds only while the grid shows the table
    ''' unsorted.
    ''' </summary>
    Private Sub GridView_DragDrop(sender As Object, e As DragEventArgs)
		
		With DgvSetting
			Dim IppanTable As DataTable = DirectCast(.DataSource, DataTable)
			Dim MouseCoordinates As Point = .PointToClient(New Point(e.X, e.Y))
			
			S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP = .HitTest(MouseCoordinates.X, MouseCoordinates.Y).RowIndex
			' A drop below the last row, or outside any row, counts as a drop on row 0.
			If S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP < 0 Then
				S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP = 0
			End If
			
			' Dropping onto a row that is itself selected, or onto the pressed row, does nothing.
			If .Rows(S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP).Selected Then
				Exit Sub
			End If
			
			If S_INTEGER_ROWINDEX_MOUSEDOWN = S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP Then
				Exit Sub
			End If
			
			If e.Effect = DragDropEffects.Move Then
				Dim rowList As New List(Of DataRow)
				
				Try
					' The values are copied into new rows first, because the originals are about
					' to be removed from the table.
					For Each intRowIndex As Integer In S_LIST_ROWINDEXSELECT
						Dim itemArray = IppanTable.Rows(intRowIndex).ItemArray
						Dim newRow As DataRow = IppanTable.NewRow
						newRow.ItemArray = itemArray
						rowList.Add(newRow)
					Next
					
				Catch ex As Exception
					Debug.Print(Err.Description)
				End Try
				
				Dim intCount0 As Integer = 0
				Dim intCount1 As Integer = 0
				
				' Each removal shifts the later indices up by one, so the count of rows already
				' removed is subtracted. intCount1 counts the removed rows that were at or before
				' the target, and the target index is reduced by that count. Trace for rows A to G
				' with B and C moved onto F (index 5): removing them leaves A D E F G, 5 - 2 = 3
				' is F's new index, and the result is A D E B C F G.
				For Each index As Integer In S_LIST_ROWINDEXSELECT
					IppanTable.Rows.RemoveAt(index - intCount0)
					intCount0 += 1
					If index <= S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP Then
						intCount1 += 1
					End If
				Next
				
				' Keeps the insert position from going below 0.
				If S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP - intCount1 <= -1 Then
					intCount1 = S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP
				End If
				
				' Inserting in reverse order at one fixed index keeps the moved rows in their
				' original order.
				For i As Integer = rowList.Count - 1 To 0 Step -1
					IppanTable.Rows.InsertAt(rowList(i), S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP - intCount1)
				Next
			End If
			
		End With
		
	End Sub
	
    ''' <summary>
    ''' The result of PF_KEYPRESS decides whether the typed character is discarded.
    ''' </summary>
    Private Sub TextLinkageNo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextLinkageNo.KeyPress
		e.Handled = PF_KEYPRESS(PD_TYPECHECK.NUM, e.KeyChar)
	End Sub
	
    ''' <summary>
    ''' Normalises the number text: "007" becomes "7", and empty or unparsable text becomes "0",
    ''' which save rejects as a missing number.
    ''' </summary>
    Private Sub TextLinkageNo_Validated(sender As Object, e As EventArgs) Handles TextLinkageNo.Validated
		
		Dim strSetno = TextLinkageNo.Text
		
		If "" <> strSetno Then
			Dim sNo As Integer = 0
			If Integer.TryParse(strSetno, sNo) Then
				strSetno = sNo.ToString
			Else
				strSetno = "0"
			End If
		Else
			strSetno = "0"
		End If
		
		TextLinkageNo.Text = strSetno
		
	End Sub
	
    Private Sub ButtonLinkagePath_Click(sender As Object, e As EventArgs) Handles ButtonLinkagePath.Click
		
		Dim strFilter As String = ""
		
		strFilter = "連携ファイル(*.csv/*.txt)|*.csv;*.txt|" & "すべてのファイル(*.*)|*.*"
		
		' A save dialog is used so that a file that does not exist yet can be chosen.
		' OverwritePrompt is off because this form only records the path. The dialog opens in the
		' folder of the current path.
		Dim sSFD As New SaveFileDialog
		
		If TextLinkagePath.Text <> "" Then
			sSFD.InitialDirectory = System.IO.Path.GetDirectoryName(TextLinkagePath.Text)
			sSFD.FileName = TextLinkagePath.Text
		End If
		
		sSFD.Filter = strFilter
		
        sSFD.OverwritePrompt = False
		
		If sSFD.ShowDialog(Me) = DialogResult.OK Then
			If TextLinkagePath.Text <> sSFD.FileName Then
				S_SAVECHECK = True
			End If
			TextLinkagePath.Text = sSFD.FileName
		End If
		
		TextLinkagePath.Focus()
		
	End Sub
	
    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs)
		S_SAVECHECK = True
	End Sub
	
    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
		S_SAVECHECK = True
	End Sub
	
    Private Sub GridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
		S_SAVECHECK = True
	End Sub
	
	
	Private Sub txtBox_KeyPress(sender As Object, e As KeyPressEventArgs)
		e.Handled = PF_KEYPRESS(PD_TYPECHECK.DEC_NO, e.KeyChar)
	End Sub
	
	''' <summary>
	''' Keeps the alert time between 0 and 9.9 with one decimal. "3" becomes "3.0". Values above 9.9
	''' or below 0 show a message and are set to "9.9". Empty or non-numeric text becomes "0.0".
	''' </summary>
	Private Sub txtBox_LostFocus(sender As Object, e As EventArgs)
		Dim Ctl As TextBox = CType(sender, TextBox)
		Dim dblValue As Double
		If Ctl.Text <> Nothing AndAlso Double.TryParse(Ctl.Text, dblValue) Then
			If 9.9 < CDbl(Ctl.Text) OrElse 0 > CDbl(Ctl.Text) Then
				basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("TextLinkageAlertTime"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("OutOfRange"))
				Ctl.Text = "9.9"
			Else
				Ctl.Text = String.Format("{0:0.0}", CDbl(Ctl.Text))
			End If
		Else
			Ctl.Text = "0.0"
		End If
	End Sub
End Class
