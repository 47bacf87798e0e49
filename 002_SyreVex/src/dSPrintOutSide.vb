' Lets the user pick one entry from the SMOutsideData table and hands its number and name back to
' the caller. On load, the form builds a grid whose columns, sizes, captions and tooltips come
' from the DspMessage XML for this form. It then adds a hint label and OK and Cancel buttons,
' fills the grid from an OleDb query, and binds it. The OK handler finds the grid again through
' the name stored in S_DGVOUTSIDE, so it relies on Load having run first. The caller reads
' customOutSideNo and customOutSideName once the dialog closes with DialogResult.OK.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class dSPrintOutSide
    ''' <summary>
    ''' Holds the selection result and is written only by the OK handler; after Cancel it keeps the
    ''' caller's value, which defaults to 0 and an empty string.
    ''' </summary>
    Public Property customOutSideNo() As Integer = 0
    Public Property customOutSideName() As String = ""
    '-------------------------------------------------------------------------------
    '   定数定義
    '-------------------------------------------------------------------------------
    Private Const S_HINTTEXT As String = "lblHINT"
    Private Const S_SETTINGBUTTON As String = "btnSETTING"
    Private Const S_OKBUTTON As String = "btnOK"
    Private Const S_CANCELBUTTON As String = "btnCANCEL"
    Private Const S_ADDNEWBUTTON As String = "btnADDNEW"
    Private Const S_DELETEBUTTON As String = "btnDELETE"
    '-------------------------------------------------------------------------------
    '   モジュール変数定義
    '-------------------------------------------------------------------------------
    Dim S_DGVOUTSIDE As String = ""
    '-------------------------------------------------------------------------------
    '   SQL文用アダプター定義
    '-------------------------------------------------------------------------------
    Private S_OLE_ADAPTER_OUTSIDE As OleDb.OleDbDataAdapter
    '-------------------------------------------------------------------------------
    '   データテーブル定義
    '-------------------------------------------------------------------------------
    Private S_DATATABLE_OUTSIDE As DataTable

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' The grid's selection mode is RowHeaderSelect, so clicking a cell selects only that cell,
        ' and SelectedRows stays empty until a row header is clicked; in that case the XML message
        ' is shown and the dialog stays open.
        Dim m_DataGridView As CS_DATAGRIDVIEW = Controls.Item(S_DGVOUTSIDE)
        If m_DataGridView.SelectedRows.Count = 0 Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", ME.Name, "Button", "Item[@Index='OK']", "MsgBox[@Index='Count0']")
            Exit Sub
        End If
        m_DataGridView = Nothing

        Dim dgv As CS_DATAGRIDVIEW = Controls.Item(S_DGVOUTSIDE)
        ' Values come from grid columns 0 and 1 in the order the XML defines them; with Option
        ' Strict Off they are converted implicitly, so column 0 must hold a value that converts to
        ' Integer.
        Dim wOutSideNo As Integer = dgv.SelectedRows(0).Cells(0).Value
        Dim wOutSideName As String = dgv.SelectedRows(0).Cells(1).Value
        customOutSideNo = wOutSideNo
        customOutSideName = wOutSideName
        ' Setting DialogResult before Close lets a ShowDialog caller tell a real selection from a
        ' cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        dgv = Nothing
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the whole dialog at run time in a fixed order: grid, columns, grid size and form
    ''' width, hint label, buttons, form height, then data binding. Each step positions itself from
    ''' the sizes fixed by the steps before it.
    ''' </summary>
    Private Sub dSPrintOutSide_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim W_COL_IDX As Integer = 0             '列インデックス
        Dim W_FORMWIDTH As Integer = 0                '画面幅

        Me.Font = BasConst.PD_FONT_POPUP

        Me.Text = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", ME.Name, "Form", "Text")

        Dim dgv As New CS_DATAGRIDVIEW()
        dgv.Dock = System.Windows.Forms.DockStyle.Top
        dgv.EditMode = DataGridViewEditMode.EditOnEnter
        ' The grid name is stored before the control is added, because the column loop below and
        ' the OK handler find the grid by this name.
        S_DGVOUTSIDE = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView", "Name")
        dgv.Name = S_DGVOUTSIDE
        Me.Controls.Add(dgv)

        Dim OBJDGV As CS_DATAGRIDVIEW = dgv
        With OBJDGV

            .ReadOnly = True
            .ScrollBars = ScrollBars.Both
            .Font = New System.Drawing.Font(basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", ME.Name, "DataGridView", "Font", "Name"),
                                                   basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", ME.Name, "DataGridView", "Font", "Size"))
            ' The header is 1.5 times the height of the measured text, e.g. a text height of 16
            ' gives a 24-pixel header.
            .ColumnHeadersHeight = CInt(BasForm.PF_FORM_STRINGSIZE(ME, .Font).Height * 1.5)
            .AllowUserToAddRows = False              '行追加不可
            .AllowUserToDeleteRows = False           '行削除不可
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray '奇数行の背景色
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None '行のサイズ自動調整OFF
            .AllowDrop = False
            .MultiSelect = False
            ' With MultiSelect off, at most one row can be selected, so SelectedRows(0) in the OK
            ' handler is the user's only choice.
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

            Dim wNODELIST As XmlNodeList
            Dim wNODE As XmlElement
            Dim wCNT As Integer
            Dim wITEMCNT As Integer

            wNODELIST = basXML.PF_GETXMLNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView", "Field")
            Dim wSTYPE As String

            ' Each Field node is meant to add one column; only Style "TextBox" adds one, so every
            ' Field must use that style for Columns.Item(wCNT) below to be the column just added.
            For wCNT = 0 To wNODELIST.Count - 1

                wNODE = wNODELIST.Item(wCNT)

                wSTYPE = wNODE.GetAttribute("Style")
                Select Case wSTYPE

                    Case "TextBox" ' ノーマルのテキストボックス
                        .Columns.Add(New DataGridViewTextBoxColumn())

                End Select

                Dim objCOLUMN As DataGridViewColumn = .Columns.Item(wCNT)
                ' Programmatic sort mode stops header clicks from re-sorting; only explicit Sort
                ' calls change the order.
                objCOLUMN.SortMode = DataGridViewColumnSortMode.Programmatic '並び替えロック
                For wITEMCNT = 0 To wNODELIST.Item(wCNT).ChildNodes.Count - 1

                    Select Case wNODELIST.Item(wCNT).ChildNodes.Item(wITEMCNT).Name

                        ' Digit is a character count measured in the grid font to give the column
                        ' width; a count of 0 gives a hidden column, which lets a key field be
                        ' bound without being shown.
                        Case "Digit"  '非表示の為、桁数0とする
                            objCOLUMN.Width = BasForm.PF_FORM_STRINGSIZE(Me, DirectCast(Me.Controls.Item(S_DGVOUTSIDE), CS_DATAGRIDVIEW).Font, CInt(wNODELIST.Item(wCNT).ChildNodes.Item(wITEMCNT).InnerText)).Width
                            If CInt(wNODELIST.Item(wCNT).ChildNodes.Item(wITEMCNT).InnerText) = 0 Then
                                objCOLUMN.Visible = False
                            Else
                                objCOLUMN.Visible = True
                            End If
                        Case "Name"
                            '項目名
                            objCOLUMN.Name = wNODELIST.Item(wCNT).ChildNodes.Item(wITEMCNT).InnerText

                        Case "Text"
                            'ヘッダーテキスト
                            objCOLUMN.HeaderText = wNODELIST.Item(wCNT).ChildNodes.Item(wITEMCNT).InnerText

                        ' DataPropertyName binds the column to a field of the query below
                        ' (OutsideNo, OutsideName, OutsideFields, OutsideSQL or ID), so the XML
                        ' must use those exact field names.
                        Case "Mapping"
                            'マッピング変数名 フィールド名として採用
                            objCOLUMN.DataPropertyName = wNODELIST.Item(wCNT).ChildNodes.Item(wITEMCNT).InnerText

                        Case "ToolTip"
                            'ツールチップ
                            objCOLUMN.ToolTipText = wNODELIST.Item(wCNT).ChildNodes.Item(wITEMCNT).InnerText

                        Case "Alignment"
                            'テキスト配列指定
                            Select Case wNODELIST.Item(wCNT).ChildNodes.Item(wITEMCNT).InnerText

                                ' "右" aligns right, "中" centers, and any other text, including an
                                ' empty one, aligns left.
                                Case "右"
                                    objCOLUMN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                Case "中"
                                    objCOLUMN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                Case Else
                                    objCOLUMN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                            End Select


                    End Select

                Next
                objCOLUMN = Nothing

            Next

            .ShowCellToolTips = True

            ' The grid height allows for ten rows with 5 pixels of slack each, e.g. a row template
            ' height of 22 gives (22 + 5) * 10 = 270.
            .Height = (.RowTemplate.Height + 5) * 10

            ' The form width is the row header width plus each column width plus 5, e.g. 41 + (60
            ' + 5) + (200 + 5) = 311 for two columns of 60 and 200; hidden columns still count.
            W_FORMWIDTH = .RowHeadersWidth
            For W_COL_IDX = 0 To .Columns.Count - 1
                W_FORMWIDTH = W_FORMWIDTH + .Columns(W_COL_IDX).Width + 5
            Next

            Me.Width = W_FORMWIDTH

        End With
        OBJDGV = Nothing
        Dim objGrid As CS_DATAGRIDVIEW = Controls.Item(S_DGVOUTSIDE)
        objGrid.Sort(objGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        objGrid = Nothing


        Dim WkLabel As New Label
        WkLabel.Name = S_HINTTEXT
        WkLabel.Text = "    "
        WkLabel.Left = 5
        ' The hint label sits 5 pixels below the grid; its placeholder text of spaces gives it a
        ' height that the buttons are positioned from.
        WkLabel.Top = dgv.Height + 5
        WkLabel.AutoSize = True
        Me.Controls.Add(WkLabel)


        'OKボタンの設定
        Dim WK_OBJCT As New Button
        Dim wButtonNode As XmlNode
        ' The button's Text and ToolTip come from the child nodes of the OK item; other child
        ' names are ignored.
        wButtonNode = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", ME.Name, "Button", "Item[@Index='OK']")
        WK_OBJCT.AutoSize = True
        For wCNT = 0 To wButtonNode.ChildNodes.Count - 1

            Select Case wButtonNode.ChildNodes.Item(wCNT).Name

                Case "Text"
                    'ヘッダーテキスト
                    WK_OBJCT.Text = wButtonNode.ChildNodes.Item(wCNT).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(WK_OBJCT, wButtonNode.ChildNodes.Item(wCNT).InnerText)


            End Select


        Next

        ' The OK button is placed two button widths plus 30 from the right edge, e.g. client width
        ' 300 and width 75 gives Left 120 and right edge 195, leaving 10 pixels before Cancel at
        ' 205.
        WK_OBJCT.Left = Me.ClientSize.Width - WK_OBJCT.Width * 2 - 30
        ' Both buttons sit three label heights below the hint label's top.
        WK_OBJCT.Top = WkLabel.Top + (WkLabel.Height * 3)
        Me.Controls.Add(WK_OBJCT)
        AddHandler WK_OBJCT.Click, AddressOf OK_Button_Click

        'CANCELボタンの設定
        WK_OBJCT = New Button
        ' Cancel is configured the same way as OK, but from the Cancel item.
        wButtonNode = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", ME.Name, "Button", "Item[@Index='Cancel']")
        WK_OBJCT.AutoSize = True
        For wCNT = 0 To wButtonNode.ChildNodes.Count - 1

            Select Case wButtonNode.ChildNodes.Item(wCNT).Name

                Case "Text"
                    'ヘッダーテキスト
                    WK_OBJCT.Text = wButtonNode.ChildNodes.Item(wCNT).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(WK_OBJCT, wButtonNode.ChildNodes.Item(wCNT).InnerText)


            End Select


        Next

        ' Cancel is one button width plus 20 from the right edge; the gap to OK assumes both
        ' buttons have the same width.
        WK_OBJCT.Left = Me.ClientSize.Width - WK_OBJCT.Width * 1 - 20
        WK_OBJCT.Top = WkLabel.Top + (WkLabel.Height * 3)
        Me.Controls.Add(WK_OBJCT)
        AddHandler WK_OBJCT.Click, AddressOf Cancel_Button_Click

        ' The form height is the bottom of the Cancel button plus 50, which leaves room for the
        ' title bar and border.
        Me.Height = WK_OBJCT.Top + WK_OBJCT.Height + 50

        '---------------------------------------------------------------------------------------------------------------------------------------
        'データテーブル定義
        '---------------------------------------------------------------------------------------------------------------------------------------
        'SQL検索文
        PD_SQLWORK = "SELECT OutsideNo, OutsideName, OutsideFields, OutsideSQL,ID FROM SMOutsideData ORDER BY OutsideNo"
        
        'アダプター定義
        S_OLE_ADAPTER_OUTSIDE = New OleDb.OleDbDataAdapter(PD_SQLWORK, BasConst.PD_connection_DATA)

        'コマンド文作成
        PDCOMMANDBUILDER_DATA = New OleDb.OleDbCommandBuilder(S_OLE_ADAPTER_OUTSIDE)

        'データテーブル作成
        S_DATATABLE_OUTSIDE = New DataTable

        ' Fill loads every SMOutsideData row, in the OutsideNo order from the query.
        S_OLE_ADAPTER_OUTSIDE.Fill(S_DATATABLE_OUTSIDE)
        
        ' The XML-defined columns pick up their values here through their DataPropertyName
        ' mappings.
        dgv.DataSource = S_DATATABLE_OUTSIDE
        
        S_DATATABLE_OUTSIDE.Dispose()

    End Sub


End Class
