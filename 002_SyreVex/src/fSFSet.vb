' Edits the field rows stored in the SMMask table through a grid whose columns, side controls,
' menu wiring and popup are built at load from this form's XML message settings, and checks
' cross-field rules on each edit. Load fills S_DATATABLE_MASK, pads it to the XML row count and
' binds it to the grid. Every menu and popup click is routed by its Tag through S_FUNCTION_RET to
' one S_RET_ routine, which reorders, inserts, deletes, renumbers or clears rows in that bound
' table. S_RET_SAVE and S_RET_CLOSE open a dRProgres dialog in FieldSave mode and then write the
' outside-name table S_DATATABLE_OUT through its adapter. The form opens locked unless csEdit is
' set before loading, in which case S_RET_EDIT unlocks it.
Imports System.Math


Public Class fSFset
    ''' <summary>
    ''' Read once at load. True opens the form editable through S_RET_EDIT and is then set back to
    ''' False. False leaves every control disabled, with only the Edit and Close menu items active.
    ''' </summary>
    Public Property csEdit As Boolean = False
    ''' <summary>
    ''' Adapter and table for SMMask. The table is the grid's DataSource, so row edits, drags,
    ''' inserts and deletes all act on it directly.
    ''' </summary>
    Dim S_OLE_ADAPTER_MASK As System.Data.OleDb.OleDbDataAdapter
    Dim S_DATATABLE_MASK As System.Data.DataTable
    ''' <summary>
    ''' Outside-name table read from SMOutsideData. S_RET_OUTSIDE replaces it with the dialog's
    ''' edited copy, and S_RET_SAVE or S_RET_CLOSE write it back through this adapter.
    ''' </summary>
    Dim S_OLE_ADAPTER_OUT As System.Data.OleDb.OleDbDataAdapter
    Dim S_DATATABLE_OUT As System.Data.DataTable
    ''' <summary>
    ''' SSSetting supplies DBL_DSPY and DBL_DSPX from its first row. They are shown scaled by a
    ''' tenth in txt_Top and txt_Left, and S_RET_CLOSE reads them again to detect edits.
    ''' </summary>
    Dim S_OLE_ADAPTER_SETTING As System.Data.OleDb.OleDbDataAdapter
    Dim S_DATATABLE_SETTING As System.Data.DataTable
    ''' <summary>
    ''' Filled from the XML at load. Every handler finds the grid by this name in Me.Controls rather
    ''' than keeping a reference to it.
    ''' </summary>
    Dim S_DGVITEM As String = ""                                    'データグリッドの名前
    ''' <summary>
    ''' Name of the TextBox whose Digit entry is 999. CellEnter writes the entered column's tooltip
    ''' into that box.
    ''' </summary>
    Dim S_HINTTEXT As String = ""
    ''' <summary>
    ''' Drag threshold box centred on the mouse-down point, or Rectangle.Empty when the press missed
    ''' a row. MouseMove starts a drag only after the pointer leaves this box.
    ''' </summary>
    Dim S_RECTANGLE_DRAGBOX_MOUSEDOWN As Rectangle
    ''' <summary>
    ''' Grid row under the last mouse-down, or -1 when there was none. DragDrop ignores a drop onto
    ''' this same row.
    ''' </summary>
    Dim S_INTEGER_ROWINDEX_MOUSEDOWN As Integer
    ''' <summary>
    ''' Row under the drop point, found by hit test in DragDrop. The moved rows are inserted just
    ''' above the row that was under it.
    ''' </summary>
    Dim S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP As Integer
    ''' <summary>
    ''' Indices of the rows to move, in ascending order: the rows selected at mouse-down plus the
    ''' pressed row. DragDrop depends on this ascending order to remove them with a running offset.
    ''' </summary>
    Dim S_LIST_ROWINDEXSELECT As New List(Of Integer)
    ''' <summary>
    ''' Set just before Close so that CellValidating stops refusing cells while the form shuts.
    ''' </summary>
    Dim S_CLOSECHECK As Boolean = False
    ''' <summary>
    ''' Search method 0, 1 or 2. It shows as the checked Standard, DNoSet or Specified item under
    ''' FindMethod and is passed to dRProgres on save.
    ''' </summary>
    Dim S_FINDMETHOD As Integer = 0
    '-------------------------------------------------------------------------------
    '   Form Close Event
    '
    '   引渡し値    : 
    '
    '   機能説明    : 
    '
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub fSFSet_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Form_Close時に下のウィンドウを再表示するとエラーとなるため
        Me.WindowState = FormWindowState.Normal
        ' Resets the function menu and shows fmMenu again, reversing the Close and Dispose done at
        ' load.
        PS_FORM_FUNCTIONSET()
        fmMenu.Show()
    End Sub

    '-------------------------------------------------------------------------------
    '   コンテキストメニュー クリックイベント
    '
    '   引渡し値    : Sender
    '                 e
    '----------------------------------------------------------------------------
    Private Sub fncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        ' Every menu and popup item carries its action name in Tag, so one handler serves all of
        ' them and S_FUNCTION_RET chooses the routine.
        S_FUNCTION_RET(DirectCast(Sender, ToolStripMenuItem).Tag.ToString)

    End Sub

    '-------------------------------------------------------------------------------
    '   フォームLoadイベント
    '
    '   引渡し値    : Sender
    '                 e
    '-------------------------------------------------------------------------------
    Private Sub fSFSet_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim iLoopX As Integer = 0, iLoopY As Integer = 0    'カウンター
        Dim iCntY As Integer = 0                             'Column繰り返し回数
        Dim iRow As Integer = 0
        Dim strRow As String = ""
        Dim iLoopZ As Integer = 0
        Dim iCol As Integer = 0
        Dim col_T0300 As System.Windows.Forms.DataGridViewTextBoxColumn
        Dim col_B0100 As System.Windows.Forms.DataGridViewComboBoxColumn
        Dim col_B0200 As System.Windows.Forms.DataGridViewCheckBoxColumn
        Dim strAlignment As String = ""

        ' Mono raises Load again when the MdiParent set below recreates the window; the screen is built once.
        If Me.RecreatingHandle Then Exit Sub
        ' Makes the form a child of fmMain. It is then made borderless and sized to fmMain's
        ' client area, less the menu strip, the status bar and a 5-pixel margin.
        Me.MdiParent = fmMain
        ' Font name and size come from DspMessage/<form name>/Form/Font. The size text must
        ' convert to Single.
        Me.Font = New Font(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                          "DspMessage", Me.Name, "Form",
                                          "Font", "Name"),
                           CSng(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                          "DspMessage", Me.Name, "Form",
                                          "Font", "Size")))
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.SetBounds(0, 0, fmMain.ClientSize.Width - 5,
                     fmMain.ClientSize.Height - fmMain.FncMenu.Height - fmMain.SbStatusBar.Height - 5)
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                  "DspMessage", Me.Name, "Form",
                                  "Text")

        ' fmMenu is closed and released while this screen is up. FormClosed shows it again.
        fmMenu.Close()
        fmMenu.Dispose()

        'メニュー設定
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, "", fmMain.FncMenu, True)

        'Find時の検索方式からメニューの選択状態を設定
        S_FINDMETHOD = PD_SYSTEM_SETTING.sFindMethod
        ' Maps S_FINDMETHOD 1 to DNoSet and 2 to Specified; 0 or any other value keeps Standard.
        ' Only the dropdown item under FindMethod with that name is checked, and the others are
        ' cleared.
        Dim strFMRCursor As String = "Standard"                      'メニュー設定
        With fmMain.FncMenu
            Select Case S_FINDMETHOD
                Case 1
                    strFMRCursor = "DNoSet"
                Case 2
                    strFMRCursor = "Specified"
            End Select
            With DirectCast(.Items("FindMethod"), ToolStripMenuItem)
                For iLoopX = 0 To .DropDownItems.Count - 1
                    If strFMRCursor = DirectCast(.DropDownItems(iLoopX), ToolStripMenuItem).Name Then
                        DirectCast(.DropDownItems(iLoopX), ToolStripMenuItem).Checked = True
                    Else
                        DirectCast(.DropDownItems(iLoopX), ToolStripMenuItem).Checked = False
                    End If
                Next
            End With            'Find時の検索方式からメニューの選択状態を設定

            ' Wires fncMenu_Click to every top-level item and to each item one level below it;
            ' deeper submenus get no handler. The cast requires each top-level item to be a
            ' ToolStripMenuItem.
            For iLoopX = 0 To .Items.Count - 1
                AddHandler .Items(iLoopX).Click, AddressOf fncMenu_Click
                For iLoopZ = 0 To DirectCast(.Items(iLoopX), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler DirectCast(.Items(iLoopX), ToolStripMenuItem).DropDownItems(iLoopZ).Click, AddressOf fncMenu_Click

                Next
            Next
        End With

        S_DGVITEM = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                          "DspMessage", Me.Name, "DataGridView", "Name")

        'データグリッド設定
        Dim dgv As New CS_DATAGRIDVIEW()
        ' The grid is created in code and later found only through S_DGVITEM. Its height here is
        ' replaced further down, once the side controls exist.
        dgv.Dock = DockStyle.Top
        dgv.EditMode = DataGridViewEditMode.EditOnEnter
        dgv.Name = S_DGVITEM
        dgv.Height = PD_SIZE_MAINFORM.Height - 125
        Me.Controls.Add(dgv)

        With dgv
            .ScrollBars = ScrollBars.Both
            .Font = Me.Font
            ' Header height is 1.2 times the text height of the grid font. For example, a 15-pixel
            ' text height gives 18.
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)
            .AllowUserToAddRows = False                                                 'データの追加
            .AllowUserToDeleteRows = False                                              'データの削除
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray                'データ桁数エラー
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None                       'セルのフォントサイズの変更によりRowsの高さを変更しない
            .AllowDrop = True                                                           'セルのドラッグアンドドロップを可能にする
            .MultiSelect = True                                                         '複数選択を可能にする
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect                  '行選択を可能にする
            .EnableHeadersVisualStyles = False                                          'ヘッダはNTのテーマに従う
            ' Columns come only from the XML Field list and bind through DataPropertyName, so
            ' table columns without a Field entry never appear.
            .AutoGenerateColumns = False
            'フィールド設定
            Dim xmlFields As Xml.XmlNodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML,
                                                "DspMessage", Me.Name,
                                                "DataGridView",
                                                "Field")
            ' Columns are added in Field order to an empty grid. So dgv.Columns(iLoopX) below is
            ' the column just created for this Field, and a column's index equals the Field index
            ' that CellEnter looks up.
            For iLoopX = 0 To xmlFields.Count - 1
                Dim elmField As Xml.XmlElement = DirectCast(xmlFields(iLoopX), Xml.XmlElement)
                Select Case elmField.GetAttribute("Style")

                    ' ComboBox fields take their choices from the Item children. DisplayStyle
                    ' Nothing hides the drop-down button until the cell is edited.
                    Case "ComboBox"
                        col_B0100 = New System.Windows.Forms.DataGridViewComboBoxColumn()
                        Dim xmlItems As Xml.XmlNodeList = elmField.GetElementsByTagName("Item")
                        For iLoopY = 0 To xmlItems.Count - 1
                            col_B0100.Items.Add(xmlItems(iLoopY).InnerText)
                        Next
                        col_B0100.FlatStyle = FlatStyle.Flat
                        col_B0100.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                        dgv.Columns.Add(col_B0100)
                    Case "CheckBox"
                        col_B0200 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
                        col_B0200.FlatStyle = FlatStyle.Flat
                        dgv.Columns.Add(col_B0200)
                    Case Else
                        col_T0300 = New System.Windows.Forms.DataGridViewTextBoxColumn()
                        dgv.Columns.Add(col_T0300)

                End Select


                With dgv.Columns(iLoopX)
                    ' Each child element sets one column property, chosen by its tag name. Tags
                    ' not listed here are ignored.
                    For iLoopY = 0 To xmlFields(iLoopX).ChildNodes.Count - 1

                        Select Case xmlFields(iLoopX).ChildNodes(iLoopY).Name

                            Case "Name"
                                .Name = xmlFields(iLoopX).ChildNodes(iLoopY).InnerText
                            Case "Text"
                                .HeaderText = xmlFields(iLoopX).ChildNodes(iLoopY).InnerText
                            Case "Mapping"
                                .DataPropertyName = xmlFields(iLoopX).ChildNodes(iLoopY).InnerText
                            ' Digit 0 hides the column. Any other count sizes the column to that
                            ' many characters of the grid font through PF_FORM_STRINGSIZE and
                            ' makes it visible.
                            Case "Digit"
                                If CInt(xmlFields(iLoopX).ChildNodes(iLoopY).InnerText) = 0 Then
                                    .Visible = False
                                Else
                                    .Width = PF_FORM_STRINGSIZE(Me, CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW).Font,
                                                                CInt(xmlFields(iLoopX).ChildNodes(iLoopY).InnerText)).Width
                                    .Visible = True
                                End If
                            ' 左, 中 and 右 select left, centre and right alignment. Any other text
                            ' keeps the default alignment.
                            Case "Alignment"
                                strAlignment = xmlFields(iLoopX).ChildNodes(iLoopY).InnerText
                                Select Case strAlignment
                                    Case "左"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    Case "中"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case "右"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                End Select

                            Case "ToolTip"
                                .ToolTipText = xmlFields(iLoopX).ChildNodes(iLoopY).InnerText
                            ' Only the value 1 makes the column read-only. The text must convert
                            ' with CInt.
                            Case "ReadOnly"
                                If CInt(xmlFields(iLoopX).ChildNodes(iLoopY).InnerText) = 1 Then
                                    .ReadOnly = True
                                Else
                                    .ReadOnly = False
                                End If

                        End Select

                        ' Sorting is disabled because insert, delete, drag and renumbering all
                        ' work on row positions. Those positions must stay equal to the DataTable
                        ' order.
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                    Next

                End With
            Next
        End With
        'コントロール設定
        Dim txt As New TextBox
        Dim lbl As New Label
        ' Every control built from the XML shares this one font, taken from DspMessage/<form
        ' name>/Control/Font.
        Dim fcntxt As New Font(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                      "DspMessage", Me.Name, "Control",
                                      "Font", "Name"),
                            CSng(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                      "DspMessage", Me.Name, "Control",
                                      "Font", "Size")))

        Dim xmlControls As Xml.XmlNodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML,
                                            "DspMessage", Me.Name, "Control", "Item")
        ' Controls are created in XML order. A Top or Left whose Basis names another control reads
        ' that control's position, so the named control must come earlier in the list.
        For iLoopX = 0 To xmlControls.Count - 1
            Dim elmControl As Xml.XmlElement = DirectCast(xmlControls(iLoopX), Xml.XmlElement)
            Select Case elmControl.GetAttribute("Style")
                Case "Label"
                    lbl = New Label
                    With lbl
                        .AutoSize = True
                        .Font = fcntxt
                        'プロパティー設定
                        For iLoopY = 0 To xmlControls(iLoopX).ChildNodes.Count - 1
                            Select Case xmlControls(iLoopX).ChildNodes(iLoopY).Name
                                Case "Name"
                                    .Name = xmlControls(iLoopX).ChildNodes(iLoopY).InnerText
                                Case "Text"

                                    .Text = xmlControls(iLoopX).ChildNodes(iLoopY).InnerText
                                ' Basis "Form" takes the value as an absolute position. Any other
                                ' Basis places the label below the named control by the given gap;
                                ' for example, a control at Top 40 with Height 23 and a gap of 5
                                ' gives Top 68.
                                Case "Top"
                                    Dim elm As Xml.XmlElement = DirectCast(xmlControls(iLoopX).ChildNodes(iLoopY), Xml.XmlElement)
                                    Dim strBasis As String = ""

                                    strBasis = elm.GetAttribute("Basis")
                                    If strBasis = "Form" Then
                                        .Top = CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText)
                                    Else
                                        .Top = Me.Controls(strBasis).Top + Me.Controls(strBasis).Height + CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText)
                                    End If
                                ' Left works the same way sideways: the named control's Left, plus
                                ' its Width, plus the gap.
                                Case "Left"
                                    Dim elm As Xml.XmlElement = DirectCast(xmlControls(iLoopX).ChildNodes(iLoopY), Xml.XmlElement)
                                    Dim strBasis As String = ""

                                    strBasis = elm.GetAttribute("Basis")
                                    If strBasis = "Form" Then
                                        .Left = CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText)
                                    Else
                                        .Left = Me.Controls(strBasis).Left + Me.Controls(strBasis).Width + CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText)
                                    End If
                            End Select
                        Next
                    End With
                    Me.Controls.Add(lbl)
                Case "TextBox"
                    txt = New TextBox
                    With txt
                        .Font = fcntxt
                        .ImeMode = ImeMode.Off
                        .BorderStyle = BorderStyle.Fixed3D
                        'プロパティー設定
                        For iLoopY = 0 To xmlControls(iLoopX).ChildNodes.Count - 1
                            Select Case xmlControls(iLoopX).ChildNodes(iLoopY).Name
                                Case "Name"
                                    .Name = xmlControls(iLoopX).ChildNodes(iLoopY).InnerText
                                ' Digit 999 marks the multi-line, read-only hint box. Because this
                                ' reads .Name, the Name tag must come before Digit. The box fills
                                ' the client width less 20 pixels and the height below the grid
                                ' less 50 pixels.
                                Case "Digit"
                                    If CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText) = 999 Then
                                        S_HINTTEXT = .Name          'ヒントテキストに本体の名称を設定
                                        .Multiline = True
                                        .ReadOnly = True
                                        .ScrollBars = ScrollBars.Vertical
                                        .TextAlign = HorizontalAlignment.Left
                                        .Size = New Size(Me.ClientSize.Width - 20,
                                                         Me.ClientSize.Height - Controls(S_DGVITEM).Height - 50)
                                    Else
                                        ' Any other digit count gives a right-aligned box wide
                                        ' enough for that many characters.
                                        .TextAlign = HorizontalAlignment.Right
                                        .Size = PF_FORM_STRINGSIZE(Me, .Font, CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText))
                                    End If
                                Case "Top"
                                    Dim elm As Xml.XmlElement = DirectCast(xmlControls(iLoopX).ChildNodes(iLoopY), Xml.XmlElement)
                                    Dim strBasis As String = ""

                                    strBasis = elm.GetAttribute("Basis")
                                    If strBasis = "Form" Then
                                        .Top = CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText)
                                    Else
                                        .Top = Controls(strBasis).Top + Controls(strBasis).Height + CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText)
                                    End If
                                Case "Left"
                                    Dim elm As Xml.XmlElement = DirectCast(xmlControls(iLoopX).ChildNodes(iLoopY), Xml.XmlElement)
                                    Dim strBasis As String = ""

                                    strBasis = elm.GetAttribute("Basis")
                                    If strBasis = "Form" Then
                                        .Left = CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText)
                                    Else
                                        .Left = Controls(strBasis).Left + Controls(strBasis).Width + CInt(xmlControls(iLoopX).ChildNodes(iLoopY).InnerText)
                                    End If
                            End Select
                        Next
                    End With
                    Me.Controls.Add(txt)
            End Select
        Next

        'System Initialize 1
        If PD_SYSTEM_SETTING.sSyskbn = 2 Then
            ' Simple mode (sSyskbn 2) hides the line, top and left inputs, their labels and the
            ' hint label. Each of these names must exist in the XML Control list for this property
            ' access to succeed.
            DirectCast(Me.Controls("txt_Line"), System.Windows.Forms.TextBox).Visible = False
            DirectCast(Me.Controls("txt_Top"), System.Windows.Forms.TextBox).Visible = False
            DirectCast(Me.Controls("txt_Left"), System.Windows.Forms.TextBox).Visible = False
            DirectCast(Me.Controls("lbl_Line"), System.Windows.Forms.Label).Visible = False
            DirectCast(Me.Controls("lbl_Top"), System.Windows.Forms.Label).Visible = False
            DirectCast(Me.Controls("lbl_Left"), System.Windows.Forms.Label).Visible = False
            DirectCast(Me.Controls("lbl_Hint"), System.Windows.Forms.Label).Visible = False
        End If

        'DataGridView1 フィールドマスターDBからデータテーブルを作成
        PD_SQLWORK = "SELECT F_No, F_Name, F_Type, F_Leng, F_Ime, F_Def, F_InputMask, F_Setting, F_Section, F_Find, F_Dnp, F_Overlap, F_No As F_OldNo, F_Dnp As F_OldDnp, F_Type As F_OldType, F_Simplicity " &
            " FROM SMMask ORDER BY F_NO"
        ' F_No, F_Dnp and F_Type are also selected a second time as F_OldNo, F_OldDnp and
        ' F_OldType, so each row keeps its loaded values while it is edited, moved or renumbered.
        ' S_RET_SAVE checks F_OldNo for gaps, and S_RET_CLOSE skips these three copies when it
        ' compares.
        S_OLE_ADAPTER_MASK = New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        ' A command builder is attached to the mask adapter and kept in PDCOMMANDBUILDER_DATA, a
        ' value held outside this form.
        PDCOMMANDBUILDER_DATA = New System.Data.OleDb.OleDbCommandBuilder(S_OLE_ADAPTER_MASK)

        S_DATATABLE_MASK = New System.Data.DataTable
        S_OLE_ADAPTER_MASK.Fill(S_DATATABLE_MASK)
        dgv.DataSource = S_DATATABLE_MASK
        ' Pads the table with blank rows up to the XML Rows count. For example, 12 stored fields
        ' and Rows 200 add 188 rows, while a table already at or above the count gets none. These
        ' padding rows carry no F_No.
        iRow = CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView", "Rows"))
        For iLoopX = S_DATATABLE_MASK.Rows.Count + 1 To iRow
            S_DATATABLE_MASK.Rows.Add(F_NEWMASKROW(S_DATATABLE_MASK))
        Next
        'Simple Setting
        If PD_SYSTEM_SETTING.sSyskbn = 2 Then
            ' Simple mode hides the F_Dnp, F_Find and F_Simplicity columns and ends the grid 10
            ' pixels above the hint box. Otherwise the grid leaves 200 pixels of the client height
            ' for the controls below it.
            For iLoopX = 0 To dgv.ColumnCount - 1
                Select Case dgv.Columns(iLoopX).DataPropertyName
                    Case "F_Dnp", "F_Find", "F_Simplicity"
                        dgv.Columns(iLoopX).Visible = False
                End Select
            Next
            dgv.Height = DirectCast(Me.Controls("txt_Hint"), System.Windows.Forms.TextBox).Top - 10
        Else
            dgv.Height = Me.ClientSize.Height - 200
        End If

        With dgv
            ' Handlers are attached only after the table is bound and padded, so the binding and
            ' padding reach none of them.
            AddHandler .CellEnter, AddressOf grdMask_CellEnter         'データグリッドCellEnter処理
            AddHandler .EditingControlShowing, AddressOf grdMask_EditingControlShowing          'データグリッドCellEditControl処理
            AddHandler .CellValidating, AddressOf grdMask_CellValidating             'データグリッドCellValidating処理
            AddHandler .CellPainting, AddressOf grdMask_CellPainting               'データグリッドCellPainting処理
            AddHandler .CurrentCellDirtyStateChanged, AddressOf grdMask_CurrentCellDirtyStateChanged              'データグリッドCheckboxのみ
            AddHandler .CellValueChanged, AddressOf grdMask_CellValueChanged
            AddHandler .KeyPress, AddressOf grdMask_KeyPress                   'データグリッドキーイベント処理
            AddHandler .CellMouseDoubleClick, AddressOf grdMask_CellMouseDoubleClick
            AddHandler .CellMouseUp, AddressOf GridView_CellMouseUp
            AddHandler .MouseDown, AddressOf grdMask_MouseDown
            AddHandler .MouseMove, AddressOf grdMask_MouseMove
            AddHandler .DragOver, AddressOf grdMask_DragOver
            AddHandler .DragDrop, AddressOf grdMask_DragDrop
        End With

        ' 外部名称テーブルを作成
        PD_SQLWORK = "Select * From SMOutsideData ORDER BY OutsideNo"
        ' SMOutsideData is read in OutsideNo order and kept for S_RET_OUTSIDE and the later
        ' Update.
        S_OLE_ADAPTER_OUT = New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        S_DATATABLE_OUT = New System.Data.DataTable       ' データテーブルの作成
        S_OLE_ADAPTER_OUT.Fill(S_DATATABLE_OUT)

        ' Adds each visible column's width plus one pixel, then adds the row header width and a
        ' vertical scroll bar width, to get the width all columns need.
        Dim Wid As Integer = 0
        For iLoopY = 0 To dgv.ColumnCount - 1
            If dgv.Columns(iLoopY).Visible Then
                Wid = Wid + (dgv.Columns(iLoopY).Width + 1 + 0)
            End If
        Next
        'DataGridViewのWidthを計算
        Wid = Wid + dgv.RowHeadersWidth + SystemInformation.VerticalScrollBarWidth
        ' When the columns overflow the grid, F_Setting absorbs the excess down to its MinimumWidth (the grid
        ' scrolls beyond). For example, a total of 957 against a grid width of 920 narrows F_Setting by 37.
        If dgv.Width < Wid Then
            dgv.Columns("F_Setting").Width = Math.Max(dgv.Columns("F_Setting").MinimumWidth, dgv.Columns("F_Setting").Width - (Wid - dgv.Width))
        End If

        ' txt_Line starts from the stored line count. S_RET_CLOSE compares against this same value
        ' to detect an edit.
        CType(Me.Controls("txt_Line"), System.Windows.Forms.TextBox).Text = PD_SYSTEM_SETTING.sLinesCount.ToString

        PD_SQLWORK = "Select * From SSSetting"
        S_OLE_ADAPTER_SETTING = New System.Data.OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        S_DATATABLE_SETTING = New DataTable
        S_OLE_ADAPTER_SETTING.Fill(S_DATATABLE_SETTING)

        ' Shown values are the stored integers times 0.1; for example, 125 becomes "12.5".
        ' DirectCast needs the column to hold Integer values, and SSSetting must have a first row.
        CType(Me.Controls("txt_Top"), System.Windows.Forms.TextBox).Text = (DirectCast(S_DATATABLE_SETTING.Rows(0)("DBL_DSPY"), Integer) * 0.1).ToString
        CType(Me.Controls("txt_left"), System.Windows.Forms.TextBox).Text = (DirectCast(S_DATATABLE_SETTING.Rows(0)("DBL_DSPX"), Integer) * 0.1).ToString

        '権限判定-1
        If csEdit Then
            ' With edit access the form is unlocked at once, and the flag is cleared.
            S_RET_EDIT()
            csEdit = False
        Else
            'FORIN_/FORM TEXT項目無効
            Dim ctl As System.Windows.Forms.Control
            ' Without edit access every control is disabled. The grid's text is greyed only when
            ' its XML name is dgvSetting.
            For Each ctl In Me.Controls
                ctl.Enabled = False
                If ctl.Name.ToString = "dgvSetting" Then
                    With dgv
                        .ColumnHeadersDefaultCellStyle.ForeColor = Color.Gray
                        .RowHeadersDefaultCellStyle.ForeColor = Color.Gray
                        .ForeColor = Color.Gray

                    End With
                End If
            Next
            'メニュー編集項目無効
            For Each tsmi As ToolStripMenuItem In fmMain.FncMenu.Items
                ' Only Edit and Close stay usable. Each top-level menu item must be a
                ' ToolStripMenuItem for this loop to run.
                Select Case tsmi.Name
                    Case "Edit", "Close"
                        tsmi.Enabled = True
                    Case Else
                        tsmi.Enabled = False
                End Select

            Next
        End If
        'ポップアップ設定
        popMenu.Items.Clear()
        ' Popup items are rebuilt from DspMessage/<form name>/PopMenu/Item. The Index attribute
        ' becomes both Tag and Name, so it is the action name that S_FUNCTION_RET receives.
        Dim xmlPop As Xml.XmlNodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "PopMenu", "Item")
        For iLoopX = 0 To xmlPop.Count - 1
            Dim elm As Xml.XmlElement = DirectCast(xmlPop(iLoopX), Xml.XmlElement)
            strRow = elm.GetAttribute("Index")
            Dim tsmiNew As New System.Windows.Forms.ToolStripMenuItem
            Dim x As Xml.XmlNode = xmlPop(iLoopX)
            tsmiNew.Tag = strRow
            tsmiNew.Name = strRow
            For iLoopY = 0 To x.ChildNodes.Count - 1
                Select Case x.ChildNodes(iLoopY).Name
                    Case "Name"                                 'XMLのNameを設定
                    Case "Text"                                 'XMLのTextを設定
                        tsmiNew.Text = x.ChildNodes(iLoopY).InnerText
                    Case "KeyCode"                              'XMLのKeyCodeを設定
                        ' KeyCode holds the integer value of a Keys combination, used as the
                        ' item's shortcut.
                        tsmiNew.ShortcutKeys = CType(CInt(x.ChildNodes(iLoopY).InnerText), Keys)
                    Case "ToolTip"                              'XMLのToolTipを設定
                        tsmiNew.ToolTipText = x.ChildNodes(iLoopY).InnerText
                    Case "DropDownItem"
                End Select
            Next
            'ポップアップメニューに項目を追加
            popMenu.Items.Add(tsmiNew)
        Next
        'メニュー設定
        With popMenu
            ' Same wiring as the main menu, except that the type test skips entries that are not
            ' menu items.
            For iLoopX = 0 To .Items.Count - 1
                If TypeOf .Items(iLoopX) Is ToolStripMenuItem Then
                    AddHandler .Items(iLoopX).Click, AddressOf fncMenu_Click
                    For iLoopZ = 0 To DirectCast(.Items(iLoopX), ToolStripMenuItem).DropDownItems.Count - 1
                        AddHandler DirectCast(.Items(iLoopX), ToolStripMenuItem).DropDownItems(iLoopZ).Click, AddressOf fncMenu_Click
                    Next
                End If
            Next
        End With

        ' txt_Line is range-checked when it is left. All three boxes filter their keys as numeric
        ' input.
        AddHandler DirectCast(Me.Controls("txt_Line"), System.Windows.Forms.TextBox).Validating, AddressOf txt_Line_Validating

        AddHandler DirectCast(Me.Controls("txt_Line"), System.Windows.Forms.TextBox).KeyPress, AddressOf txtBox_KeyPress
        AddHandler DirectCast(Me.Controls("txt_Top"), System.Windows.Forms.TextBox).KeyPress, AddressOf txtBox_KeyPress
        AddHandler DirectCast(Me.Controls("txt_Left"), System.Windows.Forms.TextBox).KeyPress, AddressOf txtBox_KeyPress
    End Sub

    ''' <summary>
    ''' Double-clicking any cell of the F_Setting column opens the function-setting dialog. The
    ''' column is taken from CurrentCell, not from the event arguments.
    ''' </summary>
    Private Sub grdMask_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        With DirectCast(sender, CS_DATAGRIDVIEW)
            Select Case .Columns(.CurrentCell.ColumnIndex).Name
                Case "F_Setting"
                    S_RET_FUNCTIONSETTING()
                Case Else
            End Select
        End With
    End Sub

    '-------------------------------------------------------------------------------
    '   DataGridCellEnterイベント
    '
    '   引渡し値    : Sender
    '                 e
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub grdMask_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Shows the entered column's tooltip in the hint box. The column index is then used as the
        ' Field index in the XML to set the grid's IME mode from the field's Input entry.
        Dim dgv As CS_DATAGRIDVIEW = CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
        Dim iPos As Integer = DirectCast(sender, CS_DATAGRIDVIEW).CurrentCell.ColumnIndex
        Me.Controls(S_HINTTEXT).Text = dgv.Columns(iPos).ToolTipText
        PS_IMEMODE(CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW), PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML,
                                                 "DspMessage", Me.Name,
                                                 "DataGridView",
                                                 "Field" & PF_XMLSTRING_INDEX(iPos.ToString),
                                                 "Input").InnerText)
        ' PD_INPUT_TYPE is held outside this form and is rewritten on each cell entry, so it
        ' follows the column last entered.
        PD_INPUT_TYPE = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML,
                                                 "DspMessage", Me.Name,
                                                 "DataGridView",
                                                 "Field" & PF_XMLSTRING_INDEX(iPos.ToString),
                                                 "Type").InnerText
    End Sub

    '-------------------------------------------------------------------------------
    '   DataGridCellEditControlイベント
    '
    '   引渡し値    : 
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub grdMask_EditingControlShowing(ByVal sender As Object, _
        ByVal e As DataGridViewEditingControlShowingEventArgs)

        ' The grid reuses one editing TextBox from cell to cell. The handler is therefore removed
        ' before it is added, keeping exactly one subscription.
        If TypeOf e.Control Is System.Windows.Forms.DataGridViewTextBoxEditingControl Then
            Dim NewTextBox As CS_DATAGRIDVIEW = CType(sender, CS_DATAGRIDVIEW)
            Dim ctl As System.Windows.Forms.DataGridViewTextBoxEditingControl = DirectCast(e.Control,
                    System.Windows.Forms.DataGridViewTextBoxEditingControl)

            RemoveHandler ctl.KeyPress, AddressOf grdMask_KeyPress
            AddHandler ctl.KeyPress, AddressOf grdMask_KeyPress
        End If

    End Sub

    '-------------------------------------------------------------------------------
    '   DataGridCellKeyPressイベント
    '
    '   引渡し値    : 
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub grdMask_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        ' PF_KEYPRESS decides, from type 1 and the character, whether to swallow the key. A True
        ' result sets Handled and the key is dropped.
        e.Handled = PF_KEYPRESS(1, e.KeyChar)
    End Sub

    '-------------------------------------------------------------------------------
    '   CheckboxCellのクリック時イベント
    '
    '   引渡し値    : Sender 
    '                 e 
    '
    '   戻り値      :
    '
    '   機能説明    : CheckboxCellのクリック時イベント
    '
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub grdMask_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs)
        With DirectCast(sender, CS_DATAGRIDVIEW)
            If TypeOf .CurrentCell Is DataGridViewCheckBoxCell Then
                ' Commits a checkbox click at once, so CellValueChanged runs on the click rather
                ' than when the cell is left.
                .CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End With
    End Sub

    '-------------------------------------------------------------------------------
    '   CheckboxCellのCellValueChanged 時イベント
    '
    '   引渡し値    : Sender 
    '                 e 
    '
    '   機能説明    : 
    '
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub grdMask_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        With DirectCast(sender, CS_DATAGRIDVIEW)
            If TypeOf .CurrentCell Is DataGridViewCheckBoxCell Then
                ' Only switching a flag on is checked. Each refusal writes False back, which
                ' raises this event again and returns here at once.
                If Not CBool(.CurrentCell.Value) Then
                    Return
                End If
                Select Case .Columns(e.ColumnIndex).Name
                    ' F_Dnp cannot be turned on while the row has F_Overlap or F_Section set, a
                    ' non-empty F_Find, or F_Simplicity set to 表示 or 編集. The first conflict found
                    ' chooses the message.
                    Case "F_Dnp"
                        'オーバーラップでidp設定時のmsgbox
                        If CBool(.Rows(e.RowIndex).Cells("F_Overlap").Value) Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                         "DspMessage", Me.Name, "DataGridView",
                                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("LinesOverlap"))
                            .CurrentCell.Value = False
                            Return
                            'セクションでidp設定時のmsgbox
                        ElseIf CBool(.Rows(e.RowIndex).Cells("F_Section").Value) Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                     "DspMessage", Me.Name, "DataGridView",
                                     "Rule", "MsgBox" & PF_XMLSTRING_INDEX("LinesSection"))
                            .CurrentCell.Value = False
                            Return
                            'ファインドでidp設定時のmsgbox
                        ElseIf Nothing <> .Rows(e.RowIndex).Cells("F_Find").Value.ToString Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                         "DspMessage", Me.Name, "DataGridView",
                                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("LinesFind"))
                            .CurrentCell.Value = False
                            Return
                            '簡易項目表示時設定時のMsgbox
                        ElseIf .Rows(e.RowIndex).Cells("F_Simplicity").Value.ToString = "表示" OrElse
                            .Rows(e.RowIndex).Cells("F_Simplicity").Value.ToString = "編集" Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                         "DspMessage", Me.Name, "DataGridView",
                                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("SimpleSetting"))
                            .CurrentCell.Value = False
                            Return
                        End If
                    ' F_Overlap and F_Section each refuse to turn on while F_Dnp is set, the
                    ' converse of the F_Dnp rules above.
                    Case "F_Overlap"
                        'Dnp設定時のmsgbox
                        If CBool(.Rows(e.RowIndex).Cells("F_Dnp").Value) Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                 "DspMessage", Me.Name, "DataGridView",
                                 "Rule", "MsgBox" & PF_XMLSTRING_INDEX("OverlapLines"))
                            .CurrentCell.Value = False
                            Return
                        End If
                    Case "F_Section"
                        'Dnp設定時のmsgbox
                        If CBool(.Rows(e.RowIndex).Cells("F_Dnp").Value) Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                 "DspMessage", Me.Name, "DataGridView",
                                 "Rule", "MsgBox" & PF_XMLSTRING_INDEX("SectionLines"))
                            .CurrentCell.Value = False
                            Return
                        End If
                End Select
            End If
        End With
    End Sub
    '-------------------------------------------------------------------------------------------
    '   grdMask_CellValidating
    '   データグリッド入力時のチェック
    '   引渡し値    : 
    '-------------------------------------------------------------------------------------------
    Private Sub grdMask_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        ' S_RET_CLOSE and the close path set this flag first, so leaving a half-edited cell cannot
        ' cancel the close.
        If S_CLOSECHECK Then                'クローズの時は処理しない(不要となる)
            Exit Sub
        End If
        If PF_GRID_REFUSEDAGAIN(sender, e) Then Exit Sub   ' Mono validates a refused cell again after its message (BasForm.MonoWorkarounds)
        Dim dgv As CS_DATAGRIDVIEW = CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
        ' Rows without a name, including all padding rows, are not checked at all.
        If dgv.Rows(e.RowIndex).Cells("F_Name").FormattedValue.ToString = "" Then
            Exit Sub
        End If
        Dim strCheck As String = ""


        Select Case dgv.Columns(e.ColumnIndex).Name.ToString

            Case "F_No"
            ' An empty type is refused. An accepted type resets F_Leng to that type's 初期値 entry
            ' under Rule, so each type change loads its default length.
            Case "F_Type"
                strCheck = e.FormattedValue.ToString
                If strCheck = "" Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                 "DspMessage", Me.Name, "DataGridView",
                                 "Field" & PF_XMLSTRING_INDEX("2"), "MsgBox" & PF_XMLSTRING_INDEX("Input"))
                    e.Cancel = True
                    Exit Sub

                End If
                dgv.Rows(e.RowIndex).Cells("F_Leng").Value =
                    PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                              "DspMessage", Me.Name, "DataGridView", "Rule", strCheck, "初期値")

            Case "F_Leng"
                ' An empty length is refused. When the row has no type yet, nothing more is
                ' checked.
                If e.FormattedValue.ToString = "" Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                             "DspMessage", Me.Name, "DataGridView",
                             "Field" & PF_XMLSTRING_INDEX("3"), "MsgBox" & PF_XMLSTRING_INDEX("Input"))
                    e.Cancel = True
                    Exit Sub
                End If
                strCheck = dgv.Rows(e.RowIndex).Cells("F_Type").FormattedValue.ToString
                If strCheck = "" Then
                    Exit Sub
                End If
                ' A type whose 最大 entry is empty allows exactly its 最小 value. Otherwise the length
                ' must lie from 最小 to 最大 inclusive; with 1 and 255, for example, 300 is refused
                ' and 255 accepted. The text must convert with CInt.
                If "" = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                   "DspMessage", Me.Name, "DataGridView",
                                   "Rule", strCheck, "最大") Then
                    If CInt(e.FormattedValue.ToString) <> CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                   "DspMessage", Me.Name, "DataGridView",
                                   "Rule", strCheck, "最小")) Then
                        MsgBox(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                               "DspMessage", Me.Name, "DataGridView",
                                               "Rule", strCheck, "MsgBox"))
                        e.Cancel = True
                        Exit Sub
                    End If
                Else
                    If CInt(e.FormattedValue.ToString) <
                        CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                               "DspMessage", Me.Name, "DataGridView",
                                               "Rule", strCheck, "最小")) Or
                        CInt(e.FormattedValue.ToString) >
                        CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                               "DspMessage", Me.Name, "DataGridView",
                                               "Rule", strCheck, "最大")) Then
                        MsgBox(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                               "DspMessage", Me.Name, "DataGridView",
                                               "Rule", strCheck, "MsgBox"))
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            Case "F_Find"       'ファインドに入力された場合Dnpはチェックできない
                ' An empty F_Find is always accepted. A filled one is refused while F_Dnp is set.
                If Nothing = e.FormattedValue.ToString Then
                    Exit Sub
                End If
                If CBool(dgv.Rows(e.RowIndex).Cells("F_Dnp").Value) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                             "DspMessage", Me.Name, "DataGridView",
                             "Rule", "MsgBox" & PF_XMLSTRING_INDEX("FindLines"))
                    e.Cancel = True
                    Exit Sub
                End If
            Case "F_Dnp"
                ' Same exclusions as in CellValueChanged. Here they are read from the value being
                ' committed and cancel the edit instead of resetting the cell.
                If CBool(e.FormattedValue) = False Then Exit Sub
                If CBool(dgv.Rows(e.RowIndex).Cells("F_Overlap").Value) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                         "DspMessage", Me.Name, "DataGridView",
                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("LinesOverlap"))
                    e.Cancel = True
                    Exit Sub
                ElseIf CBool(dgv.Rows(e.RowIndex).Cells("F_Section").Value) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                         "DspMessage", Me.Name, "DataGridView",
                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("LinesSection"))
                    e.Cancel = True
                    Exit Sub
                ElseIf Nothing <> dgv.Rows(e.RowIndex).Cells("F_Find").Value.ToString Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                         "DspMessage", Me.Name, "DataGridView",
                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("LinesFind"))
                    e.Cancel = True
                    Exit Sub
                ElseIf dgv.Rows(e.RowIndex).Cells("F_Simplicity").Value.ToString = "表示" OrElse
                    dgv.Rows(e.RowIndex).Cells("F_Simplicity").Value.ToString = "編集" Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                         "DspMessage", Me.Name, "DataGridView",
                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("SimpleSetting"))
                    e.Cancel = True
                    Exit Sub
                End If
            Case "F_Overlap"
                If CBool(e.FormattedValue) = False Then Exit Sub
                If CBool(dgv.Rows(e.RowIndex).Cells("F_Dnp").Value) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                         "DspMessage", Me.Name, "DataGridView",
                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("OverlapLines"))
                    e.Cancel = True
                    Exit Sub
                End If
            Case "F_Section"
                If CBool(e.FormattedValue) = False Then Exit Sub
                If CBool(dgv.Rows(e.RowIndex).Cells("F_Dnp").Value) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                         "DspMessage", Me.Name, "DataGridView",
                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("SectionLines"))
                    e.Cancel = True
                    Exit Sub
                End If
            Case "F_Simplicity"
                ' Empty and オフ are neutral. Any other choice is refused while F_Dnp is set.
                If "" = e.FormattedValue.ToString Then Exit Sub
                If "オフ" = e.FormattedValue.ToString Then Exit Sub
                If CBool(dgv.Rows(e.RowIndex).Cells("F_Dnp").Value) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                         "DspMessage", Me.Name, "DataGridView",
                         "Rule", "MsgBox" & PF_XMLSTRING_INDEX("SectionSimple"))
                    e.Cancel = True
                    Exit Sub
                End If

            Case Else
        End Select
    End Sub
    '-------------------------------------------------------------------------------------------
    '   grdMask_CellPainting
    '   データグリッドの行番号を設定
    '   引渡し値    : sender  
    '                 e 
    '-------------------------------------------------------------------------------------------
    Private Sub grdMask_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
        ' Only the row header cells of data rows are custom drawn. The default paint runs first,
        ' then the 1-based row number is drawn right-aligned inside a 2-pixel inset, so row index
        ' 0 shows 1. Handled stops the grid from painting over it.
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            ' 既定のペイント処理
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            ' クリップ長方形を“padding”値をつぶして計算する
            Dim newRect As Rectangle = e.CellBounds
            newRect.Inflate(-2, -2)
            'Row番号
            TextRenderer.DrawText(e.Graphics,
                                  (e.RowIndex + 1).ToString(),
                                  e.CellStyle.Font, newRect,
                                  e.CellStyle.ForeColor,
                              TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
    End Sub

    Private Sub GridView_CellMouseUp(sender As Object,
        e As DataGridViewCellMouseEventArgs)
        With DirectCast(sender, CS_DATAGRIDVIEW)
            ' A disabled grid, as in the locked state, gets no popup.
            If Not .Enabled Then Exit Sub
            ' MouseUp イベントが引き起こされたボタンは何ですか。
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Right-mouse-click をしたセルを検索する
                Dim column As Integer = e.ColumnIndex
                ' セル以外をクリックした時は、最も左のカラムを返す
                If column < 0 Then column = 0

                ' コンテキストメニューをするセルを設定
                Select Case .Columns(column).Name
                    ' The popup opens only over the F_Setting column, at the cursor's screen
                    ' position.
                    Case "F_Setting"
                        popMenu.Show(System.Windows.Forms.Cursor.Position)
                End Select
            End If

        End With

    End Sub
    '-------------------------------------------------------------------------------------------
    '   grdMask_MouseMove
    '   データグリッドのマウス移動
    '
    '   引渡し値    : sender  
    '                 e 
    '-------------------------------------------------------------------------------------------
    Private Sub grdMask_MouseMove(sender As Object, e As MouseEventArgs)
        Dim temp As DragDropEffects
        'do drag-and-drop if the left mouse button is held down and
        'the mouse has moved outside the rectangle around the mouse
        'location where the rectangle is calculated in grdMask_MouseDown

        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' A drag starts only while the left button is down and the pointer has left the box
            ' set in MouseDown. An empty box means the press missed a row. The pressed row is the
            ' drag data, but DragDrop moves every row in S_LIST_ROWINDEXSELECT.
            If S_RECTANGLE_DRAGBOX_MOUSEDOWN <> Rectangle.Empty And Not S_RECTANGLE_DRAGBOX_MOUSEDOWN.Contains(e.X, e.Y) Then
                With DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
                    temp = .DoDragDrop(.Rows(S_INTEGER_ROWINDEX_MOUSEDOWN), DragDropEffects.Move)
                End With
            End If
        End If
    End Sub

    '-------------------------------------------------------------------------------------------
    '   grdMask_MouseDownマウスdown
    '   データグリッドのマウスdown
    '
    '   引渡し値    : sender  
    '                 e 
    '-------------------------------------------------------------------------------------------
    Private Sub grdMask_MouseDown(sender As Object, e As MouseEventArgs)
        With DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
            ' Records the selection before the click can change it, adds the pressed row if it is
            ' not selected, and sorts the list into ascending order.
            S_INTEGER_ROWINDEX_MOUSEDOWN = .HitTest(e.X, e.Y).RowIndex
            If S_INTEGER_ROWINDEX_MOUSEDOWN <> -1 Then
                'remember selected rows
                S_LIST_ROWINDEXSELECT.Clear()
                For Each Row As DataGridViewRow In .Rows
                    If Row.Selected Then
                        S_LIST_ROWINDEXSELECT.Add(Row.Index)
                    End If
                Next

                If .Rows(S_INTEGER_ROWINDEX_MOUSEDOWN).Selected = False Then
                    S_LIST_ROWINDEXSELECT.Add(S_INTEGER_ROWINDEX_MOUSEDOWN)
                End If
                S_LIST_ROWINDEXSELECT.Sort()
                'remember the point where the mouse down occurred.
                'The DragSize indicates the size that the mouse can move
                'before a drag event should be started.
                Dim dragSize As Size = SystemInformation.DragSize
                'Create a rectangle using the DragSize, with the mouse position being
                'at the center of the rectangle.
                S_RECTANGLE_DRAGBOX_MOUSEDOWN = New Rectangle(New Point(CInt(e.X - (dragSize.Width * 0.5)), CInt(e.Y - (dragSize.Height * 0.5))), dragSize)
            Else
                'Reset the rectangle if the mouse is not over a row.
                S_RECTANGLE_DRAGBOX_MOUSEDOWN = Rectangle.Empty
            End If
        End With
    End Sub

    Private Sub grdMask_DragOver(sender As Object, e As DragEventArgs)
        ' Every drag over the grid is offered as a move, so Effect is Move when DragDrop checks
        ' it.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub grdMask_DragDrop(sender As Object, e As DragEventArgs)
        With DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
            ' The drop row comes from the screen point converted to grid coordinates. A drop
            ' outside the rows, onto a selected row, or onto the pressed row changes nothing.
            Dim dtbl As DataTable = CType(.DataSource, DataTable)

            Dim DataPoint As Point = .PointToClient(New Point(e.X, e.Y))
            S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP = .HitTest(DataPoint.X, DataPoint.Y).RowIndex

            'ignore if the mouse is dropped outside the rows
            If S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP < 0 Then
                Return
            End If
            If .Rows(S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP).Selected = True Then
                Return
            End If
            'ignore if the mouse is being dragged and dropped within same row 
            If S_INTEGER_ROWINDEX_MOUSEDOWN = S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP Then
                Return
            End If

            If e.Effect = DragDropEffects.Move Then
                'add rows with moving a row with dragging and dropping
                Dim ListRows As New List(Of DataRow)
                Dim i As Integer
                Try
                    Dim values As Object()
                    Dim DRows As DataRow

                    For Each i In S_LIST_ROWINDEXSELECT
                        values = dtbl.Rows(i).ItemArray()
                        DRows = dtbl.NewRow()
                        DRows.ItemArray() = values
                        ListRows.Add(DRows)
                    Next
                Catch ex As Exception
                    Debug.Print(Err.Description)
                    MsgBox(ex.Message)
                    Return
                End Try
                'remove original rows which have been moved

                Dim iSelCount As Integer = 0
                Dim iSelFix As Integer = 0

                ' The indices are ascending, so each removal shifts later rows up by one, and i
                ' minus the removals so far is the row's current index. iSelFix counts the moved
                ' rows that lay above the drop row, which is how far the drop row has shifted up.
                For Each i In S_LIST_ROWINDEXSELECT
                    dtbl.Rows.RemoveAt(i - iSelCount)
                    iSelCount = iSelCount + 1
                    If i <= S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP Then
                        iSelFix = iSelFix + 1
                    End If
                Next

                ' Keeps the insert position from going below the first row.
                If S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP - iSelFix <= -1 Then
                    iSelFix = S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP
                End If
                ' Inserting in reverse order at one position keeps the moved rows in their old
                ' order, just above the drop row. For example, rows 2 and 5 dropped on row 7 are
                ' removed at 2 and 4, iSelFix becomes 2, and the inserts at 5 place old row 2 and
                ' then old row 5 before old row 7.
                For i = ListRows.Count - 1 To 0 Step -1
                    dtbl.Rows.InsertAt(ListRows(i), S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP - iSelFix)
                Next
            End If

        End With
    End Sub
    '-------------------------------------------------------------------------------
    '   Function処理
    '
    '   引渡し値    : strRetSyori =  処理名
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub S_FUNCTION_RET(Optional strRetSyori As String = Nothing)

        On Error GoTo Syori_Error

        ' Chooses a routine by the menu or popup Tag; an unknown tag does nothing. A runtime error
        ' raised in any of these routines and not handled there is shown with its description.
        Select Case strRetSyori
            Case "FunctionSetting"      'ファンクション設定
                S_RET_FUNCTIONSETTING()
            ' Display, Card and List only show a fixed message.
            Case "Display"
                MsgBox("表示設定")
            Case "Card"
                MsgBox("カード表示設定")
            Case "List"
                MsgBox("一覧表示設定")

            Case "No_Change"
                S_RET_NO_CHANGE()
            Case "Insert"
                S_RET_INSERT()              'レコード挿入
            Case "Save"
                S_RET_SAVE()                'フィールド設定の保存
            Case "Delete"
                S_RET_DELETE()              'レコード削除
            Case "Outside"
                S_RET_OUTSIDE()             '外部名称設定
            Case "Edit"
                S_RET_EDIT()                '項目編集
            Case "Close"
                S_RET_CLOSE()               'フィールド設定の終了
            Case "Clear"
                S_RET_CLEAR()
            ' The three search methods only set S_FINDMETHOD and the menu check marks. The value
            ' takes effect when a save passes it to dRProgres.
            Case "Standard"
                S_FINDMETHOD = 0
                S_RET_FINDMETHOD()
            Case "DNoSet"
                S_FINDMETHOD = 1
                S_RET_FINDMETHOD()
            Case "Specified"
                S_FINDMETHOD = 2
                S_RET_FINDMETHOD()
            Case Else
        End Select

        Exit Sub

Syori_Error:

        MsgBox(Err.Description)
    End Sub

    '------------------------------------------------------------------------------------------
    'メニュー   Find時の検索方式から選択状態を設定
    '
    '   引数    
    '   
    '   戻り値  
    '
    '   説明    Find時の検索方式から選択状態を設定
    '   備考    
    '-------------------------------------------------------------------------------------------  
    Private Sub S_RET_FINDMETHOD()

        ' Same mapping as at load: 1 is DNoSet, 2 is Specified, and anything else is Standard.
        ' Only the matching FindMethod item stays checked.
        Dim strFMCursor As String = "Standard"                      'メニュー設定
        With fmMain.FncMenu
            Select Case S_FINDMETHOD
                Case 1
                    strFMCursor = "DNoSet"
                Case 2
                    strFMCursor = "Specified"
            End Select
            With DirectCast(.Items("FindMethod"), ToolStripMenuItem)
                For iLoopX As Integer = 0 To .DropDownItems.Count - 1
                    If strFMCursor = DirectCast(.DropDownItems(iLoopX), ToolStripMenuItem).Name Then
                        DirectCast(.DropDownItems(iLoopX), ToolStripMenuItem).Checked = True
                    Else
                        DirectCast(.DropDownItems(iLoopX), ToolStripMenuItem).Checked = False
                    End If
                Next
            End With
        End With
    End Sub
    '---------------------------------------------------------------------------------------
    '   FN[CLEAR]押下処理
    '   引渡し値    :
    '   戻り値      :
    '   機能説明    : FN[CLEAR]押下処理
    '   備考        : カレントセルのある行の設定を消去する処理
    '------------------------------------------------------------------------------------------
    Private Sub S_RET_CLEAR()
        Dim dgv As CS_DATAGRIDVIEW = CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
        ' Clears only F_Setting of the row holding the current cell. A current row must exist.
        Dim iRow As Integer = dgv.CurrentRow.Index

        dgv.Rows(iRow).Cells("F_Setting").Value = DBNull.Value
    End Sub
    '-------------------------------------------------------------------------------
    '   戻る処理
    '
    '   引渡し値    : 
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        : 
    '-------------------------------------------------------------------------------
    Private Sub S_RET_CLOSE()


        Dim dgv As CS_DATAGRIDVIEW = CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
        ' Ends pending edits in the grid and in the table's first row, so the comparison below
        ' sees the values typed so far.
        dgv.EndEdit()                               'DataGridView 編集終了
        S_DATATABLE_MASK.Rows(0).EndEdit()          'データテーブル 編集終了

        ' Rereads SMMask and compares it with the grid to decide whether anything changed. bCheck
        ' becomes True at the first difference, and bIdpExist records any row with F_Dnp on.
        Dim dtblMask As New DataTable               'DB読込用データテーブル作成
        PD_SQLWORK = "Select * From SMMask Order By F_No"
        Dim oAdpMask As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        oAdpMask.Fill(dtblMask)                     'データテーブル作成

        Dim bCheck As Boolean = False
        Dim bIdpExist As Boolean = False
        With DirectCast(Me.Controls(S_DGVITEM), DataGridView)
            For iLoopX As Integer = 0 To .Rows.Count - 1
                ' Blank rows past the stored row count are padding and are skipped. A blank row
                ' within the stored count is still compared, so clearing a stored field counts as
                ' a change.
                If "" = .Rows(iLoopX).Cells("F_Name").FormattedValue.ToString AndAlso iLoopX > dtblMask.Rows.Count - 1 Then
                    Continue For
                End If
                '権限判定-4
                'フィールドDno自動設定項目の存在チェック
                If CType(dgv.Rows(iLoopX).Cells("F_Dnp").Value.ToString, Boolean) = True Then
                    bIdpExist = True
                End If
                ' A named row beyond the stored rows is new, which counts as a change. The scan
                ' stops there, so bIdpExist covers only the rows up to that point.
                If iLoopX > dtblMask.Rows.Count - 1 Then        'データテーブル rowsより多い
                    bCheck = True
                    Exit For
                End If
                With DirectCast(Me.Controls(S_DGVITEM), DataGridView)
                    ' Compares each stored column except the three F_Old copies with the grid cell
                    ' of the same name, as text. The grid must have a column for each of those
                    ' stored columns.
                    For iLoopY As Integer = 0 To dtblMask.Columns.Count - 1
                        Select Case dtblMask.Columns(iLoopY).ColumnName
                            Case "F_OldNo", "F_OldDnp", "F_OldType"
                                Continue For
                            Case Else
                        End Select
                        If .Rows(iLoopX).Cells(dtblMask.Columns(iLoopY).ColumnName).FormattedValue.ToString <> dtblMask.Rows(iLoopX).Item(iLoopY).ToString Then
                            bCheck = True
                            Exit For
                        End If

                    Next
                    If bCheck Then Exit For

                End With
            Next
        End With
        dtblMask.Dispose()                           '不要なData Tableを開放する
        oAdpMask.Dispose()
        ' With the grid unchanged, txt_Line, txt_Top and txt_Left are compared with the stored
        ' values. Those values are formatted the same way as at load, so unchanged values match.
        If bCheck = False Then
            If CType(Me.Controls("txt_Line"), System.Windows.Forms.TextBox).Text <>
                CStr(PD_SYSTEM_SETTING.sLinesCount) Then
                bCheck = True
            End If
            PD_SQLWORK = "Select * From SSSetting"
            S_OLE_ADAPTER_SETTING = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            S_DATATABLE_SETTING = New DataTable               'DB読込用データテーブル作成
            S_OLE_ADAPTER_SETTING.Fill(S_DATATABLE_SETTING)   'データテーブル作成
            If CType(Me.Controls("txt_Top"), System.Windows.Forms.TextBox).Text <>
                (DirectCast(S_DATATABLE_SETTING.Rows(0)("DBL_DSPY"), Integer) * 0.1).ToString Then
                bCheck = True
            ElseIf CType(Me.Controls("txt_Left"), System.Windows.Forms.TextBox).Text <>
                (DirectCast(S_DATATABLE_SETTING.Rows(0)("DBL_DSPX"), Integer) * 0.1).ToString Then
                bCheck = True
            End If
        End If
        If bCheck Then                               'データテーブルとデータグリッドに相違あり
            ' A change with any F_Dnp row needs a line count. A count of 0 or empty aborts the
            ' close, and the form stays open.
            If bIdpExist Then
                With DirectCast(Me.Controls("txt_Line"), System.Windows.Forms.TextBox)
                    If "0" = .Text OrElse "" = .Text Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                     "DspMessage", "fSFset", "Function", "Item" & PF_XMLSTRING_INDEX("Save"),
                                     "MsgBox" & PF_XMLSTRING_INDEX("LineNothing"))
                        Exit Sub
                    End If
                End With
            End If
            'メニュー設定を変更(終了)
            If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                             "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Close"),
                             "MsgBox" & PF_XMLSTRING_INDEX("Change")) Then
                Dim FormDiag As New dRProgres

                FormDiag.CustomSyori = "FieldSave"
                FormDiag.CustomOwnerForm = Me
                If bIdpExist = False Then
                    FormDiag.CsFieldSaveStep = 8
                Else
                    FormDiag.CsFieldSaveStep = 15
                End If
                FormDiag.CsFieldFindMethod = S_FINDMETHOD
                ' Passing Me as owner keeps the dialog above this form.
                If Windows.Forms.DialogResult.No = FormDiag.ShowDialog(Me) Then
                    Exit Sub
                End If
                ' A command builder on the outside adapter supplies the commands that Update needs
                ' to write S_DATATABLE_OUT.
                Dim Oledbm As New OleDb.OleDbCommandBuilder(S_OLE_ADAPTER_OUT)
                S_OLE_ADAPTER_OUT.Update(S_DATATABLE_OUT)
                Oledbm.Dispose()
            End If
            ' Set before Close so CellValidating lets the close pass. FormClosed then restores
            ' fmMenu.
            S_CLOSECHECK = True         'クローズの時は処理しない(不要となる)

            Me.Close()
            Me.Dispose()
        Else
            ' No difference was found, so the form closes without asking.
            S_CLOSECHECK = True         'クローズの時は処理しない(不要となる)

            Me.Close()
            Me.Dispose()

        End If
    End Sub

    '-------------------------------------------------------------------------------
    '   FN[ファンクション設定]押下処理
    '
    '   引渡し値    : 
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        : 
    '-------------------------------------------------------------------------------

    Private Sub S_RET_FUNCTIONSETTING()
        Dim i As Integer
        Dim dgv As CS_DATAGRIDVIEW = DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
        With dgv
            Dim StrNameIn As Boolean = False
            ' Scans upward. Once a named row has been seen, any unnamed row above it is a gap, and
            ' the dialog is refused; for example, names in rows 0, 1 and 4 with rows 2 and 3 blank
            ' stop at row 3. Column index 1 is read as the name here.
            For i = .Rows.Count - 1 To 0 Step -1
                If "" <> .Rows(i).Cells(1).FormattedValue.ToString Then
                    StrNameIn = True
                Else
                    '名称の入力される行が有る場合はエラー
                    If StrNameIn Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                     "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("FunctionSetting"),
                                     "MsgBox" & PF_XMLSTRING_INDEX("NameOut"))
                        Exit Sub
                    End If
                End If
            Next

            ' The dialog gets the current row's name as its caption, the row's F_Setting text in
            ' Tag, and the grid itself through csMskGrid. Its result is not used here.
            Dim dFunction As New dSFFunction()
            dFunction.Text = .Rows(.CurrentRow.Index).Cells("F_Name").Value.ToString
            dFunction.Tag = .Rows(.CurrentRow.Index).Cells("F_Setting").Value.ToString
            dFunction.csMskGrid = dgv
            ' Moves the current cell to column 1 of the same row before the dialog opens.
            .CurrentCell = .Item(1, .CurrentRow.Index)
            If Windows.Forms.DialogResult.OK = dFunction.ShowDialog() Then

            End If

        End With
    End Sub
    '-------------------------------------------------------------------------------
    '   FN[項目編集]押下処理
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        : 
    '-------------------------------------------------------------------------------
    Private Sub S_RET_EDIT()

        Dim fi As New System.IO.FileInfo(PD_FILENAME_DATAMDB)

        ' When the data file is larger than 1,000,000,000 bytes, editing stays locked and the
        ' message asks for the file to be optimised first.
        If fi.Length > 1000000000 Then
            Dim message As String = "ファイルサイズが大きくなっています。項目編集を行うには最適化を実行してください。" & vbCrLf &
                "手順" & vbCrLf &
                "設定メニュー → ファイル管理 → 対象ファイルを選択 → 最適化"
            MessageBox.Show(message, PD_APPTITLE)

        Else

            Dim ctl As System.Windows.Forms.Control
            'フォーム項目有効
            For Each ctl In Me.Controls
                ' Enables every control, and restores black text on the grid when it is named
                ' dgvSetting.
                ctl.Enabled = True
                If ctl.Name.ToString = "dgvSetting" Then
                    With CType(Me.Controls("dgvSetting"), DataGridView)
                        .ColumnHeadersDefaultCellStyle.ForeColor = Color.Black
                        .RowHeadersDefaultCellStyle.ForeColor = Color.Black
                        .ForeColor = Color.Black
                        Dim iColumn As Integer = .CurrentCell.ColumnIndex
                        Dim iRow As Integer = .CurrentCell.RowIndex
                        ' Sets the current cell 199 rows further down and then back, which needs a
                        ' row at iRow + 199 to exist.
                        .CurrentCell = .Rows(iRow + 199).Cells(iColumn)
                        .CurrentCell = .Rows(iRow).Cells(iColumn)
                    End With
                End If
            Next
            'メニュー編集無効
            For Each tsmi As ToolStripMenuItem In fmMain.FncMenu.Items
                ' Edit itself is disabled, and every other top-level item is enabled.
                If tsmi.Name = "Edit" Then
                    tsmi.Enabled = False
                Else
                    tsmi.Enabled = True
                End If
            Next

        End If

    End Sub
    '-------------------------------------------------------------------------------
    '   FN[外部名称] 押下処理
    '
    '   引渡し値    : 
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        : 
    '-------------------------------------------------------------------------------
    Private Sub S_RET_OUTSIDE()

        Dim dSFOutsideTable As New dSFOutsideTable
        ' The dialog edits a copy, so after OK S_DATATABLE_OUT still holds the previous entries to
        ' compare against.
        dSFOutsideTable.csOutTbl = S_DATATABLE_OUT.Copy

        If Windows.Forms.DialogResult.OK = dSFOutsideTable.ShowDialog() Then
            With DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
                Dim strNo As String = Nothing
                Dim strOutNo As String = Nothing
                Dim strText As String = Nothing
                Dim blInsert As Boolean = False
                ' Each previous OutsideNo is zero-padded to three digits; for example, 7 becomes
                ' 007. Any F_Setting that refers to it is purged when the number was removed in
                ' the dialog or its OutsideName or OutsideFields changed. Numbers that are new in
                ' the dialog are not examined.
                For iLoopA As Integer = 0 To S_DATATABLE_OUT.Rows.Count - 1
                    strOutNo = S_DATATABLE_OUT.Rows(iLoopA).Item("OutsideNo").ToString
                    ' Empty OutsideNo values are skipped.
                    If Nothing = strOutNo Then Continue For
                    strNo = CInt(strOutNo).ToString("000")
                    blInsert = True
                    ' blInsert starts True for each previous number and stays True only when that
                    ' number is missing from the edited table.
                    For iLoopB As Integer = 0 To dSFOutsideTable.csOutTbl.Rows.Count - 1
                        If strOutNo = dSFOutsideTable.csOutTbl.Rows(iLoopB).Item("OutsideNo").ToString Then
                            '存在チェック
                            blInsert = False
                            If Not dSFOutsideTable.csOutTbl.Rows(iLoopB).Item("OutsideName").ToString =
                                S_DATATABLE_OUT.Rows(iLoopA).Item("OutsideName").ToString Then
                                '更新の場合外参を削除
                                For Row As Integer = 0 To .Rows.Count - 1
                                    strText = .Rows(Row).Cells("F_Setting").Value.ToString
                                    If Nothing = strText Then Continue For
                                    ' A setting containing 外参 plus the number is cleared whole. A
                                    ' setting containing 外部 plus the number loses that text, and
                                    ' then one leading and one trailing comma; for example,
                                    ' 外部003,外部007 purged of 007 leaves 外部003, and then 外部003.
                                    If -1 < strText.IndexOf("外参" & strNo) Then
                                        .Rows(Row).Cells("F_Setting").Value = DBNull.Value
                                    ElseIf -1 < strText.IndexOf("外部" & strNo) Then
                                        strText = strText.Replace("外部" & strNo, Nothing)
                                        If Nothing = strText Then
                                            .Rows(Row).Cells("F_Setting").Value = DBNull.Value
                                        Else
                                            If "," = strText.Substring(0, 1) Then
                                                strText = strText.Substring(1)
                                            End If
                                            If "," = strText.Substring(strText.Length - 1, 1) Then
                                                strText = strText.Substring(0, strText.Length - 1)
                                            End If

                                            .Rows(Row).Cells("F_Setting").Value = strText
                                            Continue For
                                        End If

                                    End If
                                Next
                            Else
                                If Not dSFOutsideTable.csOutTbl.Rows(iLoopB).Item("OutsideFields").ToString =
                                   S_DATATABLE_OUT.Rows(iLoopA).Item("OutsideFields").ToString Then
                                    '更新の場合外参を削除
                                    For Row As Integer = 0 To .Rows.Count - 1
                                        strText = .Rows(Row).Cells("F_Setting").Value.ToString
                                        If Nothing = strText Then Continue For
                                        If -1 < strText.IndexOf("外参" & strNo) Then
                                            .Rows(Row).Cells("F_Setting").Value = DBNull.Value
                                        ElseIf -1 < strText.IndexOf("外部" & strNo) Then
                                            strText = strText.Replace("外部" & strNo, Nothing)
                                            If Nothing = strText Then
                                                .Rows(Row).Cells("F_Setting").Value = DBNull.Value
                                            Else
                                                If "," = strText.Substring(0, 1) Then
                                                    strText = strText.Substring(1)
                                                End If
                                                If "," = strText.Substring(strText.Length - 1, 1) Then
                                                    strText = strText.Substring(0, strText.Length - 1)
                                                End If

                                                .Rows(Row).Cells("F_Setting").Value = strText
                                                Continue For
                                            End If

                                        End If
                                    Next

                                End If
                            End If
                        End If

                    Next
                    If blInsert Then
                        For Row As Integer = 0 To .Rows.Count - 1
                            strText = .Rows(Row).Cells("F_Setting").Value.ToString
                            If Nothing = strText Then Continue For
                            If -1 < strText.IndexOf("外参" & strNo) Then
                                .Rows(Row).Cells("F_Setting").Value = DBNull.Value
                            ElseIf -1 < strText.IndexOf("外部" & strNo) Then
                                strText = strText.Replace("外部" & strNo, Nothing)
                                If Nothing = strText Then
                                    .Rows(Row).Cells("F_Setting").Value = DBNull.Value
                                Else
                                    If "," = strText.Substring(0, 1) Then
                                        strText = strText.Substring(1)
                                    End If
                                    If "," = strText.Substring(strText.Length - 1, 1) Then
                                        strText = strText.Substring(0, strText.Length - 1)
                                    End If

                                    .Rows(Row).Cells("F_Setting").Value = strText
                                    Continue For
                                End If

                            End If
                        Next
                    End If
                Next

            End With
            ' The edited copy replaces the table. This is the table that S_RET_SAVE or S_RET_CLOSE
            ' later write with Update.
            S_DATATABLE_OUT = dSFOutsideTable.csOutTbl
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '   FN[レコード削除]押下処理
    '
    '   引渡し値    : 
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        : 
    '-------------------------------------------------------------------------------
    Private Sub S_RET_DELETE()

        ' Errors anywhere below jump to eipErr, which shows the XML error text with the error
        ' number and description.
        On Error GoTo eipErr
        Dim mbrXMLMSGBOX As PD_XML_MSGBOX_TYPE

        With DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
            ' At least one whole row must be selected through the row headers.
            If .SelectedRows.Count = 0 Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                             "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"),
                             "MsgBox" & PF_XMLSTRING_INDEX("Exp"))
                Exit Sub
            End If
            If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                         "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"),
                                         "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
                Dim dtblmask As DataTable = CType(.DataSource(), DataTable)
                ' Each selected row is deleted through its DataRowView, so the deletion reaches
                ' the bound table.
                For Each row As DataGridViewRow In .SelectedRows
                    'デフォルトの行は削除しない
                    If Not row.IsNewRow Then
                        DirectCast(row.DataBoundItem, DataRowView).Delete()
                    End If
                Next
                'データグリッドのDataTableの減らされた行をデータテーブルに反映
                With DirectCast(Me.Controls(S_DGVITEM), DataGridView)
                    Dim iRows As Integer = CInt(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView", "Rows"))
                    ' Tops the table back up to the XML Rows count, e.g. 200 rows less 3 deleted
                    ' adds rows numbered 198 to 200. Each new row gets its F_No, and its flags
                    ' start False like the padding made at load.
                    For i As Integer = .Rows.Count + 1 To iRows
                        Dim newRow As DataRow = F_NEWMASKROW(dtblmask)
                        newRow("F_No") = i
                        dtblmask.Rows.Add(newRow)
                    Next
                End With
            End If
        End With

        Exit Sub
eipErr:
        mbrXMLMSGBOX = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                      "DspMessage", Me.Name, "Function",
                      "Item" & PF_XMLSTRING_INDEX("Delete"),
                      "MsgBox" & PF_XMLSTRING_INDEX("Err"))
        MsgBox(mbrXMLMSGBOX.sMSGTEXT & vbCrLf &
               Err.Number & "/" & Err.Description & vbCrLf)
        Err.Clear()

    End Sub

    '------------------------------------------------------------------------------------------
    '   FN[レコード挿入]押下処理
    '
    '   引渡し値    : 
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        : 
    '------------------------------------------------------------------------------------------
    Private Sub S_RET_INSERT()
        Dim mbrXMLMSGBOX As PD_XML_MSGBOX_TYPE

        ' Runs only after a confirmation. Errors show the XML error text with the error number and
        ' description.
        On Error GoTo eipErr
        If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                     "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Insert"),
                                     "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            With DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
                Dim dtblmask As DataTable = CType(.DataSource(), DataTable)
                ' A blank row is inserted in the table at the current row, then the grid's last
                ' row is removed, so the row count stays the same; for example, 200 rows stay 200,
                ' with the blank at the current position.
                dtblmask.Rows.InsertAt(F_NEWMASKROW(dtblmask), .CurrentRow.Index)
                .Rows.RemoveAt(.Rows.Count - 1)              'データグリッドの最後の行を削除
            End With
        End If
        Exit Sub
eipErr:
        mbrXMLMSGBOX = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                      "DspMessage", Me.Name, "Function",
                      "Item" & PF_XMLSTRING_INDEX("Insert"),
                      "MsgBox" & PF_XMLSTRING_INDEX("Err"))
        MsgBox(mbrXMLMSGBOX.sMSGTEXT & vbCrLf &
               Err.Number & "/" & Err.Description & vbCrLf)
        Err.Clear()
    End Sub

    '------------------------------------------------------------------------------------------
    '   FN[No_Change]押下処理
    '
    '   引渡し値    : 
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        : 
    '------------------------------------------------------------------------------------------
    Private Sub S_RET_NO_CHANGE()
        Dim mbrXMLMSGBOX As PD_XML_MSGBOX_TYPE
        Dim bChangeCheck As Boolean = False

        On Error GoTo eipErr
        ' Renumbers in three passes: remove gaps, rewrite the numbers referenced inside F_Setting,
        ' then set F_No to each row's position. The second pass looks up the old F_No values,
        ' which the third overwrites, so the passes must run in this order.
        If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                     "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("No_Change"),
                                     "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then

            Dim strSetting As String = ""
            Dim iLoopX As Integer = 0
            Dim iLoopY As Integer = 0
            Dim iLoopZ As Integer = 0
            Dim strSettingTarget As String = ""
            Dim strSettingConversion As String = ""
            Dim strSettingNo As String = ""
            Dim iNo As Integer = 0
            Dim iSectionNo As Integer = 0
            With DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
                Dim dtblmask As DataTable = CType(.DataSource(), DataTable)
                ' Scans upward. iSectionNo stays 0 until the last named row is found; after that,
                ' each unnamed row above it is removed and a blank row is appended, keeping the
                ' count. For example, names in rows 0 and 2 with row 1 blank remove row 1 and
                ' append one row.
                For iLoopA As Integer = .Rows.Count - 1 To 0 Step -1
                    If 0 = iSectionNo Then
                        If Not "" = .Rows(iLoopA).Cells("F_Name").FormattedValue.ToString Then
                            iSectionNo = iLoopA
                        End If
                    Else
                        If "" = .Rows(iLoopA).Cells("F_Name").FormattedValue.ToString Then
                            .Rows.RemoveAt(iLoopA)
                            dtblmask.Rows.Add(F_NEWMASKROW(dtblmask))
                        End If
                    End If
                Next
                Dim nodeA As System.Xml.XmlNodeList
                ' Target nodes of the No_Change item. Child 0 is the text to look for in
                ' F_Setting, and child 1 says where the number list starts.
                nodeA = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML,
                                                "DspMessage", Me.Name, "Function",
                                                "Item[@Index='No_Change']", "Target")
                For iLoopX = 0 To .Rows.Count - 1
                    If .Rows(iLoopX).Cells("F_No").FormattedValue.ToString = "" Then Continue For
                    If .Rows(iLoopX).Cells("F_Name").FormattedValue.ToString = "" Then Continue For
                    strSetting = ""
                    If .Rows(iLoopX).Cells("F_Setting").FormattedValue.ToString = "" Then Continue For
                    strSetting = .Rows(iLoopX).Cells("F_Setting").FormattedValue.ToString
                    bChangeCheck = False

                    For iLoopY = 0 To nodeA.Count - 1
                        ' Only the first Target whose text occurs in the setting is applied. A
                        ' numeric position is the 1-based start of the list, and an empty or 0
                        ' position skips to the next Target. Any other text means the list starts
                        ' right after that text's first character.
                        If 0 < InStr(strSetting, nodeA(iLoopY).ChildNodes(0).InnerText) Then
                            bChangeCheck = True
                            strSettingTarget = nodeA(iLoopY).ChildNodes(1).InnerText
                            If strSettingTarget = "" Then Continue For
                            If IsNumeric(strSettingTarget) Then
                                If CInt(strSettingTarget) = 0 Then Continue For
                                strSettingNo = Mid(strSetting, CInt(strSettingTarget))
                            Else
                                strSettingNo = Mid(strSetting, InStr(strSetting, strSettingTarget) + 1)
                            End If
                            strSettingConversion = ""
                            'Number作成
                            Do Until "" = strSettingNo
                                ' Reads three-digit groups until a non-digit or fewer than three
                                ' characters remain. Each old number becomes the 1-based position
                                ' of the row whose F_No equals it, or 000 if no row does.
                                If Not IsNumeric(Microsoft.VisualBasic.Left(strSettingNo, 1)) Then Exit Do
                                If 3 > (Len(strSettingNo)) Then Exit Do

                                iNo = CInt(Microsoft.VisualBasic.Left(strSettingNo, 3))
                                iSectionNo = 0
                                For iLoopZ = 0 To .RowCount - 1
                                    If "" = .Rows(iLoopZ).Cells("F_No").FormattedValue.ToString Then Continue For
                                    If Not iNo = CInt(.Rows(iLoopZ).Cells("F_No").Value) Then Continue For
                                    iSectionNo = iLoopZ + 1
                                    Exit For

                                Next
                                strSettingConversion = strSettingConversion & Format(iSectionNo, "000")

                                strSettingNo = Mid(strSettingNo, 4)

                            Loop
                            'Settingの更新
                            If IsNumeric(strSettingTarget) Then
                                ' The converted list replaces the same number of characters in the
                                ' same place. For example, with position 4 and setting XYZ012005,
                                ' where F_No 12 is at row index 2 and F_No 5 at index 0, the list
                                ' becomes 003001 and the result XYZ003001.
                                strSetting = Microsoft.VisualBasic.Left(strSetting, CInt(strSettingTarget) - 1) &
                                    strSettingConversion &
                                    Microsoft.VisualBasic.Mid(strSetting, CInt(strSettingTarget) + Len(strSettingConversion))

                            Else
                                ' For a text Target, the setting is kept up to and including the
                                ' first character of that text's first occurrence, and the
                                ' converted list follows.
                                strSetting = Microsoft.VisualBasic.Left(strSetting, InStr(strSetting, strSettingTarget)) &
                                    strSettingConversion &
                                    Microsoft.VisualBasic.Mid(strSetting, InStr(strSetting, strSettingTarget) + Len(strSettingConversion) + 1)
                            End If
                            .Rows(iLoopX).Cells("F_Setting").Value = strSetting
                            Exit For

                        End If
                    Next

                Next
                ' Finally, each row's F_No becomes its 1-based position, and every + is removed
                ' from non-empty settings.
                For iLoopX = 0 To .Rows.Count - 1
                    .Rows(iLoopX).Cells("F_No").Value = iLoopX + 1
                    Select Case .Rows(iLoopX).Cells("F_Setting").FormattedValue.ToString
                        Case ""
                        Case Else
                            .Rows(iLoopX).Cells("F_Setting").Value = .Rows(iLoopX).Cells("F_Setting").Value.ToString.Replace("+", "")
                    End Select
                Next
            End With
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                         "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("No_Change"),
                         "MsgBox" & PF_XMLSTRING_INDEX("Complete"))
        End If
        Exit Sub
eipErr:
        mbrXMLMSGBOX = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                      "DspMessage", Me.Name, "Function",
                      "Item" & PF_XMLSTRING_INDEX("No_Change"),
                      "MsgBox" & PF_XMLSTRING_INDEX("Err"))
        MsgBox(mbrXMLMSGBOX.sMSGTEXT & vbCrLf &
               Err.Number & "/" & Err.Description & vbCrLf)
        Err.Clear()
    End Sub

    '-------------------------------------------------------------------------------
    '   FN[設定]押下処理
    '
    '   引渡し値    : 
    '
    '   戻り値      :
    '
    '   機能説明    : 
    '
    '   備考        : 
    '-------------------------------------------------------------------------------
    Private Sub S_RET_SAVE()

        With DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)

            ' Ends pending edits in the grid and in the table's first row before the checks.
            .EndEdit()                          'データグリッド終了

            S_DATATABLE_MASK.Rows(0).EndEdit()           'データテーブル終端

            fmMain.FncMenu.Focus()
            '権限判定-2
            '順序制御
            Dim IdpExist As Boolean = False
            ' Looks for any named row with F_Dnp on. An error while reading a name is shown, and
            ' that row is still checked. The F_Dnp text must convert to Boolean.
            For iLoopX As Integer = 0 To .Rows.Count - 1
                Try
                    If Nothing = .Rows(iLoopX).Cells("F_Name").Value.ToString Then Continue For
                Catch ex As Exception
                    MsgBox(Err.Description)
                End Try
                If CBool(.Rows(iLoopX).Cells("F_Dnp").Value.ToString) Then
                    IdpExist = True
                    Exit For
                End If
            Next

            ' When such a row exists, a line count of 0 or empty stops the save.
            If IdpExist Then
                With DirectCast(Me.Controls("txt_Line"), System.Windows.Forms.TextBox)
                    If "0" = .Text OrElse "" = .Text Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                     "DspMessage", "fSFset", "Function", "Item" & PF_XMLSTRING_INDEX("Save"),
                                     "MsgBox" & PF_XMLSTRING_INDEX("LineNothing"))
                        Exit Sub
                    End If
                End With
            End If
            Dim dtblmask As DataTable = CType(.DataSource(), DataTable)
            ' On a copy, rows with F_OldNo above 0 are sorted by it and must run 1, 2, 3 and
            ' onward. For example, 1, 2, 4 fails at the third row and shows the ItemDelete message
            ' once, but the save still goes on to the confirmation.
            Dim dtblMask2 As DataTable = dtblmask.Copy()
            Dim dvMask As DataView = dtblMask2.DefaultView
            dvMask.RowFilter = "F_OldNo>0"
            dvMask.Sort = "F_OldNo"
            For iLoopX As Integer = 0 To dvMask.Count - 1
                If iLoopX + 1 <> CInt(dvMask(iLoopX)("F_OldNo").ToString()) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                            "DspMessage", "fSFset", "Function", "Item" & PF_XMLSTRING_INDEX("Save"),
                            "MsgBox" & PF_XMLSTRING_INDEX("ItemDelete"))
                    Exit For
                End If
            Next
            dvMask.Dispose()
            dtblMask2.Dispose()
            dtblmask.Dispose()          'Data Table 開放
            ' No cancels the save. Otherwise dRProgres runs in FieldSave mode with a step count of
            ' 8, or 15 with an F_Dnp row, plus the search method. A No result stops before the
            ' outside table is written and the form closes.
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                         "DspMessage", "fSFset", "Function", "Item" & PF_XMLSTRING_INDEX("Save"),
                                         "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
                Exit Sub
            Else
                Dim FormDiag As New dRProgres
                FormDiag.CustomSyori = "FieldSave"
                FormDiag.CustomOwnerForm = Me
                If IdpExist = False Then
                    FormDiag.CsFieldSaveStep = 8
                Else
                    FormDiag.CsFieldSaveStep = 15

                End If
                FormDiag.CsFieldFindMethod = S_FINDMETHOD

                If Windows.Forms.DialogResult.No = FormDiag.ShowDialog() Then Exit Sub
                Dim Oledbm As New OleDb.OleDbCommandBuilder(S_OLE_ADAPTER_OUT)
                S_OLE_ADAPTER_OUT.Update(S_DATATABLE_OUT)
                Oledbm.Dispose()

                ' After a completed save the form closes, and FormClosed restores fmMenu.
                Me.Close()
            End If
        End With


    End Sub
    '-------------------------------------------------------------------------------
    '   フォームShownイベント
    '
    '   引渡し値    :  sender
    '                  e
    '
    '   機能説明    : 
    '
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub FSFSET_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Starts editing the current cell as soon as the form is shown, with its text selected.
        DirectCast(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW).BeginEdit(True)

    End Sub

    Private Sub txt_Line_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs)
        With DirectCast(sender, TextBox)
            Dim iLine As Integer = 0
            ' Empty text becomes 0. Text that is not an integer, or is above 250, is refused and
            ' focus stays; for example, 300 or 1a.
            If "" = .Text Then
                .Text = "0"
            ElseIf Not Integer.TryParse(.Text, iLine) OrElse iLine > 250 Then
                MsgBox(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML,
                                       "DspMessage", Me.Name, "Control",
                                       "Rule", "txt_Line", "MsgBox"))
                e.Cancel = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' A new blank row of the field table, not yet added. Its flags start False, so that CBool
    ''' reads in validation and saving never meet an empty value.
    ''' </summary>
    Private Shared Function F_NEWMASKROW(ByVal dtblmask As DataTable) As DataRow
        ' NewRow gives the row the table's columns and defaults but does not add it. Each caller
        ' chooses between Rows.Add and Rows.InsertAt.
        Dim newRow As DataRow = dtblmask.NewRow()
        newRow("F_Dnp") = False
        newRow("F_Section") = False
        newRow("F_Overlap") = False
        Return newRow
    End Function

    Private Sub txtBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' The line, top and left boxes accept only the keys that PF_KEYPRESS allows for the NUM
        ' type.
        e.Handled = PF_KEYPRESS(PD_TYPECHECK.NUM, e.KeyChar)
    End Sub
End Class
