' Shows the SHFMemo table in an editable grid inside the main MDI window and writes edits back
' through an OleDb adapter. Load builds the grid's columns from XML field definitions, fills the
' shared table PD_DATATABLE_MEMO through the shared adapter PDADAPTER_HOJYO, and binds the table
' to the grid. It also wires the main window's function menu items to FncMenu_Click, which reads
' each item's Tag to pick an image path, save or close. Saving asks for confirmation, commits
' pending edits, rebinds to the grid's current source and calls Update. On closing, the stored
' rows are re-read and compared with the grid so that a difference triggers the save, and only
' afterwards does FormClosed dispose the shared table and adapter and show FMMenu again.
Option Strict Off
Option Explicit On

Imports System.IO

Public Class FRMemory

    ''' <summary>
    ''' Name given to the grid created in Load; every method finds the grid again by looking this
    ''' name up in Me.Controls rather than holding it in a field.
    ''' </summary>
    Const SDGV As String = "gridMemory"

    '******************************************************************************
    '・Sprd初期設定
    '******************************************************************************
    Private Sub GridView_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        '行番号を入れる
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            '描画する
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            '行番号を描画する範囲を決定する
            '上と左にマージンを空ける
            Dim indexRect As Rectangle = e.CellBounds
            ' Only row headers reach this point, since ColumnIndex is below zero only there and
            ' RowIndex at zero or above excludes the corner cell; shrinking by 2 on each side
            ' keeps the number off the borders, and RowIndex 0 is drawn as 1.
            indexRect.Inflate(-2, -2)
            '行番号を描画する
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(),
            e.CellStyle.Font, indexRect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            ' Marking the event handled stops the grid painting the header again over the number
            ' just drawn.
            e.Handled = True
        End If
    End Sub

    '******************************************************************************
    '・ファンクション基本処理
    '******************************************************************************
    Private Sub FncMenu_Click(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' The Tag arrives as Object and is converted to String late-bound, since Option Strict is
        ' off; its text chooses the action in FUNCTION_RET.
        FUNCTION_RET(DirectCast(Sender, ToolStripMenuItem).Tag)
    End Sub

    ''' <summary>
    ''' Runs the action named by a menu Tag: Image, Save or Close; any other value, or Nothing, does
    ''' nothing.
    ''' </summary>
    Private Sub FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)

        ' An error raised by the chosen action lands at ErrorProc and is shown as a message box
        ' instead of leaving the menu click.
        On Error GoTo ErrorProc

        '処理名称判定
        Select Case strRetSyori
            Case "Image"
                RET_IMAGE()
            Case "Save"
                RET_SAVE()
            Case "Close"
                ' Close raises FormClosing, which may save, and then FormClosed, which disposes
                ' the shared table and adapter, before Dispose frees the form.
                Me.Close()
                Me.Dispose()
        End Select

        Exit Sub

ErrorProc:
        MsgBox(Err.Description)

    End Sub

    '******************************************************************************
    '・タイトル矢印
    '******************************************************************************
    ''<summary>
    ''セルがダブルクリックされたときに発生するイベント
    ''</summary>
    ''<param name="sender">イベントを発生させたオブジェクト</param>
    ''<param name="e">イベントデータを格納しているオブジェクト</param>
    Private Sub GridView_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        ' A double click on the image-path column opens the same picker as the Image action;
        ' ColumnIndex is -1 on the row header, so the index check keeps Columns() from being read
        ' out of range.
        With DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW)
            'クリックされた列（Name）
            If e.ColumnIndex >= 0 AndAlso .Columns(e.ColumnIndex).Name = "MEM_FILE" Then
                RET_IMAGE()
            End If
        End With
    End Sub

    '******************************************************************************
    'セル移動時、編集ステータスにする
    '******************************************************************************
    Private Sub GridView_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Entering the grid opens the current cell for editing with its text selected.
        DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).BeginEdit(True)
    End Sub

    '******************************************************************************
    '新規行の既定値設定
    '******************************************************************************
    '【グリッドビュー固有処理】
    Private Sub GridView_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs)
        ' Numbers the new row one past its index, so with five existing rows the new row has index
        ' 5 and gets Mem_No 6.
        e.Row.Cells("Mem_No").Value = e.Row.Index + 1
    End Sub

    '******************************************************************************
    'セル変更後、当セルに設定値を
    '******************************************************************************
    Private Sub GridView_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim pdgd As CS_DATAGRIDVIEW = DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW)

        ' Only a change to the current cell while it is being edited is mirrored back into its
        ' editing control, so the editor shows the value the cell now holds; other cells are left
        ' alone.
        If pdgd.IsCurrentCellInEditMode = True Then
            If e.RowIndex = pdgd.CurrentCell.RowIndex AndAlso e.ColumnIndex = pdgd.CurrentCell.ColumnIndex Then
                If Not pdgd.EditingControl Is Nothing Then
                    Dim WORK As IDataGridViewEditingControl = pdgd.EditingControl

                    ' A DBNull cell is written to the editor as DBNull's text, which is an empty
                    ' string, so the editor shows nothing.
                    ' The value is given as text: Mono's text editor casts it to String (a number threw "Specified cast is not valid").
                    If IsDBNull(DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).CurrentCell.Value) = False Then
                        WORK.EditingControlFormattedValue = CStr(DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).CurrentCell.Value)
                    Else
                        WORK.EditingControlFormattedValue = DBNull.Value.ToString
                    End If
                    WORK = Nothing
                End If
            End If
        End If
        pdgd = Nothing
    End Sub

    '******************************************************************************
    '・フォームクローズ処理
    '******************************************************************************
    Private Sub FRMemory_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.WindowState = FormWindowState.Normal
        ' FormClosing has already run, including any save, so the table and adapter that RET_SAVE
        ' uses can be released here.
        PD_DATATABLE_MEMO.Dispose()
        PDADAPTER_HOJYO.Dispose()

        '【メニューバーコントロール】
        For Each FncMenu As ToolStripMenuItem In FMMain.FncMenu.Items
            ' Re-enables every top-level item of the main window's function menu.
            FncMenu.Enabled = True
        Next

        PD_PRINTIMAGE_COPY = Nothing

        '前画面のファンクション設定
        PS_FORM_FUNCTIONSET()

        ' Brings back the menu form that Load closed.
        FMMenu.Show()

    End Sub

    ''' <summary>
    ''' Writes the grid's rows back to SHFMemo; called by the Save action and by FormClosing when
    ''' differences are found.
    ''' </summary>
    Private Sub RET_SAVE()

        ' Answering No to the XML-defined confirmation leaves everything unsaved and unchanged.
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) _
        Then Exit Sub

        'スプレッドの現在行を退避
        Dim GridCrtRow As Integer = DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).CurrentRow.Index
        ' The current row and column are kept as indexes so the cursor can be put back after the
        ' save moves it.
        Dim GridCrtCol As Integer = DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).CurrentCell.ColumnIndex
        'グリッド終了
        DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).EndEdit() : PS_GRID_DROPBLANK(DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW))
        ' Moving the current cell commits the pending edit of the row being left to the bound
        ' DataTable before Update runs. Mono's FirstDisplayedCell stays Nothing until it is set (the move then leaves no
        ' current row): the first displayed cell is taken by its indexes.
        With DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW) : .CurrentCell = .Item(.FirstDisplayedScrollingColumnIndex, .FirstDisplayedScrollingRowIndex) : End With
        ' PS_GRID_USERADDEDROW and PS_GRID_DROPBLANK bind the grid to a copy of the table: the copy is the one saved.
        PD_DATATABLE_MEMO = DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).DataSource

        ' The command builder attached to the adapter supplies the INSERT, UPDATE and DELETE
        ' commands Update needs, derived from the adapter's SELECT on SHFMemo.
        Dim OleDbCommandBuilder As OleDb.OleDbCommandBuilder

        With DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW)
            ' After the move above, the current row is the first displayed one; ending its DataRow
            ' edit makes its pending changes visible to Update.
            PD_DATATABLE_MEMO.Rows(.CurrentRow.Index).EndEdit()
        End With

        OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(PDADAPTER_HOJYO)
        ' Update sends only rows whose RowState marks them added, changed or deleted, then accepts
        ' those changes.
        PDADAPTER_HOJYO.Update(PD_DATATABLE_MEMO)
        OleDbCommandBuilder.Dispose()

        'スプレッドカレント位置変更
        DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).CurrentCell = DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW)(GridCrtCol, GridCrtRow)

    End Sub

    ''' <summary>
    ''' Lets the user pick an image file and stores its full path in the current row's MEM_FILE
    ''' cell.
    ''' </summary>
    Private Sub RET_IMAGE()

        Dim OpenFileDialog1 As New OpenFileDialog()

        With DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW)
            ' When the row already holds a path, the dialog opens in that path's folder with the
            ' file preselected; an empty cell leaves the dialog's defaults.
            If .Rows(.CurrentRow.Index).Cells("MEM_FILE").FormattedValue <> "" Then
                OpenFileDialog1.FileName = .Rows(.CurrentRow.Index).Cells("MEM_FILE").FormattedValue
                OpenFileDialog1.InitialDirectory = Path.GetDirectoryName(OpenFileDialog1.FileName)
            End If
        End With

        OpenFileDialog1.Filter = "画像ファイル(*.bmp;*.jpg;*.png;*.gif)|*.bmp;*.jpg;*.png;*.gif"

        If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            With DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW)
                ' Cancelling the dialog leaves the cell untouched.
                .Rows(.CurrentRow.Index).Cells("MEM_FILE").Value = OpenFileDialog1.FileName

                ' An empty MEM_Text only triggers the XML-defined notice; the path stays stored
                ' either way.
                If .Rows(.CurrentRow.Index).Cells("MEM_Text").FormattedValue = "" Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Image"), "MsgBox" & PF_XMLSTRING_INDEX("TextCheck"))
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Decides whether the grid differs from what SHFMemo holds and, if so, runs RET_SAVE, which
    ''' still asks before writing.
    ''' </summary>
    Private Sub FRMemory_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim UPDATE_FLAG As Boolean = False

        'テーブル構造取得
        Dim PDDATATABLE_SHA As New DataTable
        ' Same query and order as Load, so row i of this fresh table lines up with row i of the
        ' grid.
        PD_SQLWORK = "Select * From SHFMemo Order By mem_no"
        Dim PDADAPTER_SHA As New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        PDADAPTER_SHA.Fill(PDDATATABLE_SHA)
        ' Mono's grid adds a row when its new row is entered (.NET's adds none until typed into): a row left blank goes.
        DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).EndEdit() : PS_GRID_DROPBLANK(DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW))
        ' The memos 項目追加 and the print read are the ones shown, without the blank rows Mono's grid added.
        PD_DATATABLE_MEMO = DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).DataSource

        With (DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW))
            If PDDATATABLE_SHA.Rows.Count = PDDATATABLE_SHA.Rows.Count Then

                ' Rows are compared position by position up to the placeholder new row, cell by
                ' cell as text, matching each table column to the grid column of the same name;
                ' stored abc against grid abd sets the flag.
                For i As Integer = 0 To .RowCount - 1

                    '初期行は処理しない
                    If i = .NewRowIndex Then Exit For

                    For b As Integer = 0 To PDDATATABLE_SHA.Columns.Count - 1
                        Try
                            ' Comparing through ToString lets DBNull on both sides compare equal
                            ' as empty text.
                            If PDDATATABLE_SHA.Rows(i)(b).ToString() <> .Rows(i).Cells(PDDATATABLE_SHA.Columns(b).ColumnName).Value.ToString() Then
                                UPDATE_FLAG = True : Exit For
                            End If
                        Catch ex As Exception
                            ' Any exception counts as a difference: a grid row beyond the stored
                            ' rows, a table column with no grid column of that name, or a grid
                            ' cell whose Value is Nothing all throw here.
                            UPDATE_FLAG = True : Exit For
                        End Try
                    Next

                    ' The inner Exit For only leaves the column loop, so the flag is checked again
                    ' to leave the row loop.
                    If UPDATE_FLAG = True Then Exit For
                Next
            Else
                UPDATE_FLAG = True
            End If
        End With

        PDDATATABLE_SHA.Dispose()
        PDADAPTER_SHA.Dispose()

        If UPDATE_FLAG = True Then
            ' Saving here happens before FormClosed disposes the adapter RET_SAVE needs.
            RET_SAVE()
        End If
    End Sub

    '******************************************************************************
    '・フォームロード
    '******************************************************************************
    Private Sub FRMemory_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The name is set first because every XML lookup below keys on Me.Name.
        Me.Name = "FRMemory"

        Dim DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
        Dim XMLElement As Xml.XmlElement
        Dim GridWidth As Integer = 0

        '初期設定
        Me.MdiParent = FMMain

        Me.Font = PD_FONT_POPUP
        ' The caption comes from the XML message file.
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")

        'グリッドコントロール作成
        '基本設定
        Dim GridMemory As New CS_DATAGRIDVIEW With {
            .Dock = DockStyle.Fill,
            .EditMode = DataGridViewEditMode.EditOnEnter,
            .Name = SDGV
        }

        '格納するスプレッドコントロールと名称を決める
        Me.Controls.Add(GridMemory)

        '初期化設定
        With GridMemory

            '基本プロパティ設定
            .ScrollBars = ScrollBars.Both

            '行ヘッダー・フィルタ設定
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' Header height is 1.2 times PF_TEXTHEIGHT of the grid font, with resizing off so it
            ' stays fixed.
            .ColumnHeadersHeight = PF_TEXTHEIGHT(.Font) * 1.2
            ' Users can append rows but not delete them; appended rows get their number from
            ' DefaultValuesNeeded.
            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray   '奇数行色
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None

            .RowHeadersWidth = PF_FORM_STRINGSIZE(Me, .Font, 6).Width
            .EditMode = DataGridViewEditMode.EditOnEnter

            .AllowDrop = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect


            'XMLでのグリッド項目設定値を取得
            Dim XMLFIELD As Xml.XmlNodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", "Field")

            ' Columns(i) below is configured as field i's column, which holds only while each
            ' field adds exactly one column; only the TextBox style adds one.
            For i As Integer = 0 To XMLFIELD.Count - 1
                XMLElement = DirectCast(XMLFIELD(i), Xml.XmlElement)

                'グリッドヌル時のXML定義値取得
                Select Case XMLElement.GetAttribute("Style")

                    Case "TextBox"
                        DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
                        .Columns.Add(DataGridViewTextBoxColumn1)
                End Select

                With .Columns(i)
                    .SortMode = DataGridViewColumnSortMode.Programmatic

                    For c As Integer = 0 To XMLFIELD(i).ChildNodes.Count - 1
                        Select Case XMLFIELD(i).ChildNodes(c).Name
                            Case "Digit"
                                .Width = PF_FORM_STRINGSIZE(Me, DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW).Font, XMLFIELD(i).ChildNodes(c).InnerText).Width
                                ' A Digit of 0 hides the column; any other value makes it visible
                                ' and adds its width to GridWidth, which sizes the form.
                                If CType(XMLFIELD(i).ChildNodes(c).InnerText, Integer) = 0 Then .Visible = False Else .Visible = True : GridWidth = GridWidth + .Width
                            Case "Name" : .Name = XMLFIELD(i).ChildNodes(c).InnerText
                            Case "Text" : .HeaderText = XMLFIELD(i).ChildNodes(c).InnerText
                            ' Mapping binds the column to the table column of that name once
                            ' DataSource is set.
                            Case "Mapping" : .DataPropertyName = XMLFIELD(i).ChildNodes(c).InnerText
                            Case "ToolTip" : .ToolTipText = XMLFIELD(i).ChildNodes(c).InnerText
                            Case "Alignment"

                                ' 右 aligns right, 中 centres, and any other text aligns left.
                                Select Case XMLFIELD(i).ChildNodes(c).InnerText
                                    Case "右"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case "中"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                        End Select
                    Next
                End With
            Next

        End With

        'データグリッドテーブル定義
        PD_DATATABLE_MEMO = New DataTable
        PD_SQLWORK = "Select * From SHFMemo Order By mem_no"
        PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        ' The filled table and its adapter live in shared variables so RET_SAVE and FormClosed can
        ' reach them.
        PDADAPTER_HOJYO.Fill(PD_DATATABLE_MEMO)

        'SPREAD項目設定@
        With DirectCast(Me.Controls.Item(SDGV), CS_DATAGRIDVIEW)
            ' Binding comes after the XML columns exist, so their DataPropertyName settings pick
            ' up the table's columns.
            .DataSource = PD_DATATABLE_MEMO

            '事前処理
            AddHandler .CellPainting, AddressOf GridView_CellPainting                   'セル描画時
            AddHandler .DefaultValuesNeeded, AddressOf GridView_DefaultValuesNeeded     '新規行挿入時
            AddHandler .CellValueChanged, AddressOf GridView_CellValueChanged           'セル編集確定時
            AddHandler .CellMouseDoubleClick, AddressOf GridView_CellMouseDoubleClick   'セルでマウスダブルクリック時
            AddHandler .UserAddedRow, AddressOf PS_GRID_USERADDEDROW

            ' A 50-pixel row header and visible columns totalling 300 give a width of 100 plus 300
            ' plus the scroll bar width.
            Me.Width = (.RowHeadersWidth * 2) + GridWidth + SystemInformation.VerticalScrollBarWidth
        End With

        '倍率指定が必要な場合
        Me.Height = FMMain.ClientSize.Height * 0.70

        ' Placed at the parent's top-left corner, with height set just above to 70 percent of the
        ' main window's client height.
        Me.Location = New Point(0, 0)
        ' A failed menu setup is reported but loading goes on.
        If PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FMMain.FncMenu, True) = False Then
            MsgBox("Function Set Err")
        End If

        '【メニューバーコントロール】
        With FMMain.FncMenu
            ' Each top-level item and each of its direct drop-down items is routed to
            ' FncMenu_Click, whose Tag picks the action.
            For ii As Integer = 0 To .Items.Count - 1
                AddHandler .Items(ii).Click, AddressOf FncMenu_Click

                For j As Integer = 0 To DirectCast(.Items(ii), ToolStripMenuItem).DropDownItems.Count - 1
                    '【メニューバーコントロール】
                    AddHandler DirectCast(.Items(ii), ToolStripMenuItem).DropDownItems(j).Click, AddressOf FncMenu_Click
                Next
            Next
        End With

        'FMMenuを閉じる
        FMMenu.Close()
        ' FMMenu stays shut while this form is open; FormClosed shows it again.
        FMMenu.Dispose()

    End Sub

End Class
