' Lists the saved printer settings for one form number in a read-only grid and lets the user add,
' edit, delete, renumber and choose a default entry. The load handler builds the function menu and
' the grid columns from the display-message XML for this form's name, then fills the grid from
' PPPrinter, or from PLPrinter when the current menu code is "MS8201". Menu clicks pass each
' item's Tag, which holds the XML Index attribute, to S_FUNCTION_RET, which calls one handler per
' function; a grid double-click goes straight to the edit handler. Every handler finds the grid
' through Controls(S_DGVITEM), so Load must run first, and each change is applied both to the
' database and to the grid's bound DataTable before S_GRIDDSP recolors the rows.
Imports System.Xml

Public Class dSPrinterSettingList
    ''' <summary>
    ''' Grid control name, read from the XML during Load; every other method looks the grid up by
    ''' this name, so it stays empty until Load has run.
    ''' </summary>
    Dim S_DGVITEM As String = ""
    ''' <summary>
    ''' Form number whose settings are shown; the caller sets it before showing the form, and it
    ''' filters every query and is part of each settings file name.
    ''' </summary>
    Public Property CS_FormNo As Integer = 0
    ''' <summary>
    ''' Passed on to the edit dialog and written to PFormName on rows added here.
    ''' </summary>
    Public Property CS_FormName As String = ""
    ''' <summary>
    ''' Reports OK to the caller however the form was closed, including through the Close function.
    ''' </summary>
    Private Sub dSPrinterSettingList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub S_GRIDDSP()
        Dim S_PTABLE As String
        Dim S_COLOR As Color

        S_PTABLE = "PPPrinter"
        ' Same table choice as in Load: PLPrinter for menu code "MS8201", PPPrinter otherwise.
        If PD_SYORI.sMenuRet = "MS8201" Then
            S_PTABLE = "PLPrinter"
        End If

        PD_SQLWORK = "SELECT * FROM " & S_PTABLE & " Where PFormNo=" & CS_FormNo & " ORDER BY SettingNo"

        Dim RsSet As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim Dt As New DataTable
        RsSet.Fill(Dt)
        '**DataGridViewへ
        Dim dgv As CS_DATAGRIDVIEW = Controls(S_DGVITEM)
        S_COLOR = New System.Drawing.Color
        For I = 0 To Dt.Rows.Count - 1
            ' Comparing text with Nothing is true for an empty string, so a DBNull DriverData,
            ' whose ToString is empty, also turns the row red.
            If Nothing = Dt.Rows(I)("DriverData").ToString Then
                S_COLOR = Color.Red
            Else
                S_COLOR = Color.Black
            End If
            ' If the query returns more rows than the grid holds, indexing the missing grid row
            ' throws; the exception is swallowed and that row is skipped.
            Try
                For J = 0 To dgv.ColumnCount - 1
                    '** カラーセット
                    dgv(J, I).Style.ForeColor = S_COLOR
                Next
            Catch ex As Exception
            End Try
        Next
        Dt.Dispose()
        RsSet.Dispose()
    End Sub
    Private Sub dSPrinterSettingList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim S_PTABLE As String
        Dim S_SUBNODE As XmlNode
        Dim strKey As String = ""
        Dim I As Integer
        Dim J As Integer

        Me.Font = PD_FONT_POPUP
        PS_DSPFONTSIZE(Me)

        ' The window title comes from the XML Text node with index "List" or "Form", and the same
        ' menu code decides which printer table is read.
        If PD_SYORI.sMenuRet = "MS8201" Then
            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("List"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            S_PTABLE = "PLPrinter"
        Else
            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("Form"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            S_PTABLE = "PPPrinter"
        End If

        '***パラメータ初期設定
        Dim ToolStripItem As ToolStripMenuItem, SubItem As ToolStripMenuItem
        Dim S_FUNCTIONINDEX As Integer = 0
        Dim S_SUBFUNCINDEX As Integer = 0
        Dim S_KEYCODE As Integer = 0
        Dim S_TEXT As String = ""
        Dim S_INDEX As String = Nothing
        Dim S_MAXWIDTH As Integer = 0
        Dim RsSet As OleDb.OleDbDataAdapter
        Dim Dt As DataTable

        ' Clearing first means the menu holds only the items built from the XML below.
        fncMenu.AllowMerge = False
        fncMenu.Items.Clear()
        fncMenu.CanOverflow = True

        Dim xmlnode As XmlNodeList
        Dim XmlElm As Xml.XmlElement
        Dim XmlNode1 As Xml.XmlNode
        Dim sNONAME As String
        Dim sNONAME1 As String
        Dim J1 As Integer
        ' Each Function/Item node becomes one top-level menu item. Its Index attribute becomes the
        ' Name and Tag, and fncMenu_Click passes the Tag as the function key, so the indexes must
        ' match the Case labels in S_FUNCTION_RET.
        xmlnode = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        For I = 0 To xmlnode.Count - 1
            '*****************************
            '***サブメニュー
            ToolStripItem = New ToolStripMenuItem
            XmlElm = xmlnode.Item(I)
            ToolStripItem.Tag = XmlElm.GetAttribute("Index")
            ToolStripItem.Name = ToolStripItem.Tag.ToString
            ToolStripItem.Overflow = ToolStripItemOverflow.AsNeeded

            XmlNode1 = xmlnode.Item(I)
            For J = 0 To XmlNode1.ChildNodes.Count - 1
                S_SUBNODE = XmlNode1.ChildNodes.Item(J)
                sNONAME1 = S_SUBNODE.Name
                Select Case sNONAME1
                    ' A Name child is accepted but not used.
                    Case "Name"
                    Case "Text"
                        ToolStripItem.Text = S_SUBNODE.InnerText
                    Case "KeyCode"
                        ' The node text is converted implicitly to a Keys value for the shortcut.
                        ToolStripItem.ShortcutKeys = S_SUBNODE.InnerText
                    Case "ToolTip"
                        ToolStripItem.ToolTipText = S_SUBNODE.InnerText

                    Case "DropDownItem"
                        SubItem = New ToolStripMenuItem
                        ' Each DropDownItem's own Index attribute becomes the sub-item's Name and
                        ' Tag, so clicking a sub-item sends its own function key.
                        S_INDEX = CType(xmlnode.Item(I).ChildNodes.Item(J), XmlElement).GetAttribute("Index")
                        SubItem.Name = S_INDEX
                        SubItem.Tag = S_INDEX
                        For J1 = 0 To S_SUBNODE.ChildNodes.Count - 1
                            sNONAME = S_SUBNODE.ChildNodes.Item(J1).Name
                            Select Case sNONAME
                                Case "Text"
                                    SubItem.Text = S_SUBNODE.ChildNodes.Item(J1).InnerText
                                Case "ToolTip"
                                    SubItem.ToolTipText = S_SUBNODE.ChildNodes.Item(J1).InnerText
                            End Select
                        Next
                        ToolStripItem.DropDownItems.Add(SubItem)

                End Select
                S_SUBNODE = Nothing
            Next
            XmlNode1 = Nothing
            fncMenu.Items.Add(ToolStripItem)
            '*****************************
        Next

        ' Handlers are attached only after every item exists. The cast to ToolStripMenuItem holds
        ' because only such items were added above.
        With fncMenu
            For I = 0 To .Items.Count - 1
                AddHandler .Items.Item(I).Click, AddressOf fncMenu_Click
                For J = 0 To CType(.Items.Item(I), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items.Item(I), ToolStripMenuItem).DropDownItems.Item(J).Click, AddressOf fncMenu_Click
                Next
            Next
        End With

        ' The grid is created at run time under the name given in the XML, which is what
        ' Controls(S_DGVITEM) resolves everywhere else.
        S_DGVITEM = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView", "Name", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim S_DGV = New CS_DATAGRIDVIEW
        S_DGV.ReadOnly = True
        S_DGV.Name = S_DGVITEM
        S_DGV.Dock = DockStyle.Fill
        Me.Controls.Add(S_DGV)

        '***DataGridViewプロパティ設定
        With S_DGV
            '***************************
            .ScrollBars = ScrollBars.Both
            .Font = Me.Font
            .AutoGenerateColumns = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            ' The header is one and a half text-field heights, e.g. a setting of 20 gives a
            ' 30-pixel header.
            .ColumnHeadersHeight = 1.5 * PD_SYSTEM_SETTING.sTxtFldH
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .Location = New Point(5, fncMenu.Height)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray

            '***************************
            Dim xmlnode5 As XmlNodeList
            Dim XmlElm5 As Xml.XmlElement
            Dim objTEXTBOX As DataGridViewTextBoxColumn
            Dim objCHECKBOX As DataGridViewCheckBoxColumn
            Dim objCOLUMN As DataGridViewColumn
            Dim S_STYLE As String
            ' Each DataGridView/Field node adds one column; Style "CheckBox" gives a check box
            ' column and any other value a text box column.
            xmlnode5 = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView", "Field", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            For I = 0 To xmlnode5.Count - 1
                XmlElm5 = CType(xmlnode5.Item(I), XmlElement)
                S_STYLE = XmlElm5.GetAttribute("Style")
                Select Case S_STYLE
                    Case "CheckBox"
                        objCHECKBOX = New DataGridViewCheckBoxColumn
                        .Columns.Add(objCHECKBOX)
                    Case Else
                        objTEXTBOX = New DataGridViewTextBoxColumn
                        .Columns.Add(objTEXTBOX)
                End Select
                objCOLUMN = .Columns.Item(I)
                For J = 0 To xmlnode5.Item(I).ChildNodes.Count - 1
                    Select Case xmlnode5.Item(I).ChildNodes.Item(J).Name
                        Case "Name"
                            objCOLUMN.Name = xmlnode5.Item(I).ChildNodes.Item(J).InnerText
                        Case "Text"
                            objCOLUMN.HeaderText = xmlnode5.Item(I).ChildNodes.Item(J).InnerText
                        Case "Mapping"
                            objCOLUMN.DataPropertyName = xmlnode5.Item(I).ChildNodes.Item(J).InnerText

                        ' A Digit of 0 hides the column. Otherwise the width is the measured size
                        ' of that many characters in the grid font, and the sum of visible widths
                        ' later sets the form width. A non-numeric Digit makes CInt throw.
                        Case "Digit"
                            If CInt(xmlnode5.Item(I).ChildNodes.Item(J).InnerText) = 0 Then
                                objCOLUMN.Visible = False
                            Else
                                objCOLUMN.Width = PF_FORM_STRINGSIZE(Me, CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW).Font, CInt(xmlnode5.Item(I).ChildNodes.Item(J).InnerText), Nothing).Width
                                S_MAXWIDTH += objCOLUMN.Width
                                objCOLUMN.Visible = True
                            End If
                        Case "Alignment"
                            Select Case xmlnode5.Item(I).ChildNodes.Item(J).InnerText
                                ' The alignment text is the Japanese word for left, center or
                                ' right; any other value keeps the default alignment.
                                Case "左"
                                    objCOLUMN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                Case "中"
                                    objCOLUMN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                Case "右"
                                    objCOLUMN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            End Select
                        Case "ToolTip"
                            objCOLUMN.ToolTipText = xmlnode5.Item(I).ChildNodes.Item(J).InnerText
                        Case "ReadOnly"
                            If xmlnode5.Item(I).ChildNodes.Item(J).InnerText = "1" Then
                                objCOLUMN.ReadOnly = True
                            Else
                                objCOLUMN.ReadOnly = False
                            End If
                    End Select
                    objCOLUMN.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            Next
            '****************************
        End With
        With CType(Me.Controls.Item(S_DGVITEM), CS_DATAGRIDVIEW)
            '***ダブルクリックイベント
            AddHandler .CellMouseDoubleClick, AddressOf S_DGVITEM_DoubleClick
            ' The row header width plus a 25-pixel margin completes the width needed to show every
            ' visible column.
            S_MAXWIDTH += .RowHeadersWidth + 25
        End With

        ' Docked controls at the back of the z-order are laid out first, so the menu takes the top
        ' edge and the Fill-docked grid takes the space left.
        fncMenu.SendToBack()

        '**表示データ取り出し
        PD_SQLWORK = "SELECT * FROM " & S_PTABLE & " Where PFormNo=" & CS_FormNo & " ORDER BY SettingNo"
        RsSet = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dt = New DataTable
        RsSet.Fill(Dt)

        ' AutoGenerateColumns is off, so only the XML columns appear, bound through their Mapping
        ' names; later handlers add and remove rows through this bound table.
        S_DGV.DataSource = Dt
        Dt.Dispose()
        RsSet.Dispose()

        S_GRIDDSP()


        ' DoEvents lets the pending layout finish so the grid's Bottom is current. Example:
        ' visible columns of 100 and 200 with a 41-pixel row header give 100 + 200 + 41 + 25 + 10
        ' = 376 pixels of client width.
        System.Windows.Forms.Application.DoEvents()
        Me.ClientSize = New System.Drawing.Size(S_MAXWIDTH + 10, CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW).Bottom + 10)

    End Sub

    Private Sub fncMenu_Click(Sender As Object, e As EventArgs)
        ' The Tag is the Index attribute set from the XML when the menu was built.
        S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub
    Private Sub S_DGVITEM_DoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        S_RET_CHANGE()
    End Sub
    ''' <summary>
    ''' Keys that match no Case do nothing. Errors raised by the delete, renumber and default
    ''' handlers, which catch nothing themselves, are shown here as a message box.
    ''' </summary>
    Private Sub S_FUNCTION_RET(Optional strRetSyori As String = Nothing)
        On Error GoTo Err_Renam
        Select Case strRetSyori                                 '***機能
            Case "AddNew"           '***追加
                S_RET_ADDNEW()
            Case "Change"           '***修正
                S_RET_CHANGE()
            Case "Delete"           '***削除
                S_RET_DELETE()
            Case "NoSort"
                S_RET_NOSORT()
            Case "Default"
                S_RET_DEFAULT()

            Case "Close" '***キャンセル
                System.Windows.Forms.Application.DoEvents()
                ' Closing raises FormClosed, which sets the OK result before Dispose runs.
                Me.Close() : Me.Dispose()
        End Select


        Exit Sub
Err_Renam:
        '**ファンクション共通エラーはここで処理
        MsgBox(Err.Description)

    End Sub
    ''' <summary>
    ''' Opens the settings dialog in mode 2 and, on OK, appends a row built from the dialog's
    ''' CS_SettingNo and CS_DataRows to the bound table instead of querying again.
    ''' </summary>
    Private Sub S_RET_ADDNEW()
        '******************************************************************************
        '*機能：追加処理
        '******************************************************************************
        Dim objFORM As DsPrintFormNew   'フォーム格納用
        Dim S_EditDATA As String = Nothing

        Try
            '********************************************************
            '***入力データチェック登録データ取り出し
            objFORM = New DsPrintFormNew
            With objFORM
                .CS_Syori = 2
                .CS_FormNo = CS_FormNo
                .CS_FormName = CS_FormName
            End With
            If DialogResult.OK = objFORM.ShowDialog(Me) Then
                '***
                ' ****データ再表示
                With CType(Me.Controls(S_DGVITEM), DataGridView)
                    Dim Dt As DataTable = CType(.DataSource, DataTable)
                    Dim DR As DataRow = Dt.NewRow
                    DR("PFormNo") = CS_FormNo
                    DR("PFormName") = CS_FormName
                    DR("SettingNo") = objFORM.CS_SettingNo
                    DR("PrinterName") = objFORM.CS_DataRows("PrinterName").ToString
                    DR("PaperName") = objFORM.CS_DataRows("PaperName").ToString
                    DR("SourceName") = objFORM.CS_DataRows("SourceName").ToString
                    ' Only the first setting of a form is made default, e.g. an empty table gives
                    ' True and any later row gives False.
                    If 0 < Dt.Rows.Count Then
                        DR("DefaultCheck") = False
                    Else
                        DR("DefaultCheck") = True
                    End If
                    Dt.Rows.Add(DR)
                    Dt.Dispose()

                    '***追加データ選択用に退避
                    S_EditDATA = objFORM.CS_SettingNo.ToString

                    With CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
                        ' Sorting on column 0, which is compared with the SettingNo below, puts
                        ' the new row in SettingNo order, the order S_GRIDDSP expects, and the
                        ' loop then selects it.
                        .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                        For I = 0 To .Rows.Count - 1
                            If .Rows(I).Cells(0).Value.ToString = S_EditDATA Then
                                .CurrentCell = .Rows(I).Cells(0)
                                Exit For
                            End If
                        Next
                    End With

                    S_GRIDDSP()


                End With
                '*********************                   
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' Opens the dialog in mode 1 for the SettingNo in column 0 of the current row. With no current
    ''' row, the NullReferenceException is caught and shown as a message.
    ''' </summary>
    Private Sub S_RET_CHANGE()
        Dim objFORM As DsPrintFormNew   'フォーム格納用

        Try
            '********************************************************
            '***データを取り出し更新指示
            objFORM = New DsPrintFormNew
            With objFORM
                .CS_Syori = 1
                .CS_FormNo = CS_FormNo
                .CS_FormName = CS_FormName
                Dim DtSet As DataTable
                DtSet = CType(CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW).DataSource, DataTable)
                With CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
                    objFORM.CS_SettingNo = CInt(.Rows(.CurrentRow.Index).Cells(0).Value)
                End With
                DtSet.Dispose()

                If System.Windows.Forms.DialogResult.OK = .ShowDialog(Me) Then
                    '****************************************************
                    '****データ再表示
                    With CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
                        ' Cells 1 to 3 take the printer, paper and source names, so the XML must
                        ' keep those columns in positions 1 to 3.
                        .Rows(.CurrentRow.Index).Cells(1).Value = objFORM.CS_DataRows("PrinterName").ToString
                        .Rows(.CurrentRow.Index).Cells(2).Value = objFORM.CS_DataRows("PaperName").ToString
                        .Rows(.CurrentRow.Index).Cells(3).Value = objFORM.CS_DataRows("SourceName").ToString
                    End With

                    S_GRIDDSP()
                End If
            End With
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
    Private Sub S_RET_DELETE()
        Dim S_MSGRET As PD_XML_MSGBOX_TYPE
        Dim S_PTABLE As String
        Dim intNO As Integer = 0
        Dim S_NAME As String = ""

        ' With fewer than two rows, deleting is refused, so a form always keeps at least one
        ' setting.
        If CType(Me.Controls(S_DGVITEM), DataGridView).Rows.Count < 2 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Zero"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        With CType(Me.Controls(S_DGVITEM), DataGridView)
            ' The default row cannot be deleted, so combined with the rule above a default
            ' remains.
            If "True" = .Rows(.CurrentRow.Index).Cells("DefaultCheck").Value.ToString Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Default"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Exit Sub
            End If
        End With
        S_MSGRET = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        With CType(Me.Controls(S_DGVITEM), DataGridView)
            intNO = CInt(.Rows(.CurrentCell.RowIndex).Cells(0).Value)
            S_NAME = .Rows(.CurrentCell.RowIndex).Cells(1).Value.ToString
        End With

        ' The message template's _NO_ and _NAME_ placeholders take the SettingNo and the column 1
        ' value of the current row.
        S_MSGRET.sMSGTEXT = S_MSGRET.sMSGTEXT.Replace("_NO_", intNO.ToString)
        S_MSGRET.sMSGTEXT = S_MSGRET.sMSGTEXT.Replace("_NAME_", S_NAME)
        If MsgBoxResult.Yes = MsgBox(S_MSGRET.sMSGTEXT, S_MSGRET.sMSGSTYLE, S_MSGRET.sMSGTITLE) Then
            S_PTABLE = "PPPrinter"
            If PD_SYORI.sMenuRet = "MS8201" Then
                S_PTABLE = "PLPrinter"
            End If
            ' The row is removed from the database first and then from the grid, so both stay in
            ' step when the delete succeeds.
            PD_SQLWORK = "Delete * From " & S_PTABLE & " Where PFormNo=" & CS_FormNo & " And SettingNo=" & intNO
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            With CType(Me.Controls(S_DGVITEM), DataGridView)
                .Rows.Remove(.CurrentRow)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Renumbers this form's settings 1, 2, 3 and so on, keeping their order, and renames each
    ''' setting's .dat file to match. For example, settings 2, 5 and 9 become 1, 2 and 3.
    ''' </summary>
    Private Sub S_RET_NOSORT()
        Dim S_PTABLE As String = "PPPrinter" '取り込み元テーブル
        Dim strPath As String = "Form" '取り込み元ディレクトリー
        Dim S_PRINTSETFOLDER As String = PD_SYSTEM_SETTING.sDataFolder & "_PrinterSetting\" & PD_SYSTEM_SETTING.sMdbName & "\"
        Dim S_OLDFILE As String = ""
        Dim S_NEWFILE As String = ""
        If PD_SYORI.sMenuRet = "MS8201" Then
            S_PTABLE = "PLPrinter" '取り込み元テーブル
            strPath = "List"  '取り込み元ディレクトリー
        End If

        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("NoSort"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
            Exit Sub
        End If

        ' Dropping any earlier SNOSORT table lets CREATE succeed and restarts the identity column
        ' at 1.
        If PF_TABLEEXISTS("SNOSORT", 0, Nothing, False) Then
            PD_SQLWORK = "Drop Table SNOSORT"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
        End If

        PD_SQLWORK = "CREATE TABLE SNOSORT ( AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, Original INTEGER )"
        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        ' Inserting in SettingNo order gives AutoNo 1..n in that order, so the UPDATE join maps
        ' each old number to its new position.
        PD_SQLWORK = "INSERT INTO SNOSORT (Original) SELECT SettingNo From " & S_PTABLE & " Where PFormNo=" & CS_FormNo & " Order by SettingNo"
        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        PD_SQLWORK = "UPDATE " & S_PTABLE & " INNER JOIN SNOSORT ON " & S_PTABLE & ".SettingNo = SNOSORT.Original "
        PD_SQLWORK &= "SET " & S_PTABLE & ".SettingNo = [SNOSORT].[AutoNo] WHERE " & S_PTABLE & ".PFormNo=" & CS_FormNo
        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        PD_SQLWORK = "SELECT * FROM SNOSORT"
        Dim RsSet As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim Dt As New DataTable
        Dim I As Integer
        RsSet.Fill(Dt)

        For I = 0 To Dt.Rows.Count - 1
            ' File names are the folder, then Form or List, then the form number in five digits
            ' and the setting in three, e.g. form 12 setting 5 gives Form00012005.dat, renamed to
            ' Form00012002.dat for new number 2.
            S_OLDFILE = S_PRINTSETFOLDER & strPath & Format(CS_FormNo, "00000") & Format(Dt.Rows(I)("Original"), "000") & ".dat"
            S_NEWFILE = S_PRINTSETFOLDER & strPath & Format(CS_FormNo, "00000") & Format(Dt.Rows(I)("AutoNo"), "000") & ".dat"
            ' A file already at the new name belongs to no remaining setting, since lower numbers
            ' were moved first, so it is removed before the rename.
            If S_OLDFILE <> S_NEWFILE AndAlso PF_FILEEXISTS(S_NEWFILE) Then
                IO.File.Delete(S_NEWFILE)
            End If
            If PF_FILEEXISTS(S_OLDFILE) Then
                IO.File.Move(S_OLDFILE, S_NEWFILE)
            End If
        Next

        Dt.Dispose()

        With CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
            ' The grid is already in SettingNo order, so numbering its rows by position matches
            ' the new database values.
            For II = 0 To .Rows.Count - 1
                .Rows(II).Cells(0).Value = II + 1
            Next
        End With

        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("NoSort"), "MsgBox" & PF_XMLSTRING_INDEX("Ok"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' Makes the current row the form's only default setting after the user confirms.
    ''' </summary>
    Private Sub S_RET_DEFAULT()
        Dim S_MSGRET As PD_XML_MSGBOX_TYPE
        Dim intNO As Integer = 0
        Dim S_PTABLE As String = "PPPrinter"
        Dim CurrImage As Integer

        With CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
            Dim posCol As Integer

            posCol = .CurrentRow.Index
            ' A DBNull flag is treated as False so the text comparison below works.
            If IsDBNull(.Rows(posCol).Cells("DefaultCheck").Value) = True Then
                .Rows(posCol).Cells("DefaultCheck").Value = False
            End If
            ' The row is already the default, so nothing changes and no message is shown.
            If "True" = .Rows(posCol).Cells("DefaultCheck").Value.ToString Then Exit Sub
            CurrImage = .CurrentRow.Index
            intNO = CInt(.Rows(posCol).Cells("SettingNo").Value.ToString)
        End With

        If PD_SYORI.sMenuRet = "MS8201" Then
            S_PTABLE = "PLPrinter"
        End If
        S_MSGRET = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Default"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        S_MSGRET.sMSGTEXT = S_MSGRET.sMSGTEXT.Replace("_NO_", intNO.ToString)
        ' The _NAME_ placeholder takes the PrinterName of the current row.
        S_MSGRET.sMSGTEXT = S_MSGRET.sMSGTEXT.Replace("_NAME_", CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW).Rows(CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW).CurrentRow.Index).Cells("PrinterName").Value.ToString)

        If MsgBoxResult.Yes = MsgBox(S_MSGRET.sMSGTEXT, S_MSGRET.sMSGSTYLE, S_MSGRET.sMSGTITLE) Then
            With CType(Me.Controls(S_DGVITEM), CS_DATAGRIDVIEW)
                '****
                For I = 0 To .Rows.Count - 1
                    If I = CurrImage Then
                        .Rows(I).Cells("DefaultCheck").Value = True
                    Else
                        .Rows(I).Cells("DefaultCheck").Value = False
                    End If
                Next

                ' Clearing the other rows before setting the chosen one leaves exactly one
                ' DefaultCheck True in the database for this form.
                PD_SQLWORK = "Update " & S_PTABLE & " Set DefaultCheck = False Where SettingNo <> " & intNO & " And PFormNo=" & CS_FormNo
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                PD_SQLWORK = "Update " & S_PTABLE & " Set DefaultCheck = True Where settingNo = " & intNO & " And PFormNo=" & CS_FormNo
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            End With
        End If

    End Sub

End Class
