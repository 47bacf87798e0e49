' Runs a dialog that lets the user build an ordered list of fields from the SMMask table of an
' Access database. The result is written back into the current row of an owning grid. On Load it
' queries the database named by csMDBNAME and builds two ListViews, their labels, a hint label and
' four buttons at run time, taking their texts from the display message XML. It then pre-fills the
' right-hand Setting list from the grid row's OutsideSQL and OutsideFields cells. Double-clicks
' and the all-select and all-delete buttons change the Setting list. OK turns that list into two
' delimited strings in the grid row. Both public properties, and a current row in the grid, are
' needed before the form loads.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Xml

Public Class dSFOutsideTableField
    ''' <summary>
    ''' Access database file path, appended to the connection string as Data Source; Load calls
    ''' Close when it is Nothing.
    ''' </summary>
    Public Property csMDBNAME As String = Nothing
    ''' <summary>
    ''' Grid whose current row is read by Load for pre-filling and written by OK; it is expected to
    ''' have OutsideFields and OutsideSQL cells.
    ''' </summary>
    Public Property csOwnGrid As CS_DATAGRIDVIEW = Nothing
    Private S_DGVOWNER As String = ""
    ''' <summary>
    ''' Names under which the runtime-built controls are registered, so the handlers can find them
    ''' with Controls.Item; renaming one breaks every lookup that uses it.
    ''' </summary>
    Private Const C_LISTORIGIN As String = "Origin"
    Private Const C_LISTSETTING As String = "Setting"
    Private Const C_HINTTEXT As String = "lblHint"
    ''' <summary>
    ''' Pixel margin used for the first label's position, the hint label's left edge and the form's
    ''' right and bottom edges.
    ''' </summary>
    Private Const C_INTCONTROLOUTSIDE As Integer = 10   'コントロールとコントロールの間隔
    ''' <summary>
    ''' Replaces the Setting list with a copy of every Origin row in Origin order, including the
    ''' fixed "0" row; each copy keeps column 0 (number) and column 1 (name).
    ''' </summary>
    Private Sub ListView_Setting_AllSelect(sender As Object, e As System.EventArgs)
        On Error GoTo L0
        Dim i As Integer
        Dim AddItem As ListViewItem
        Dim SourceList As ListView
        CType(Controls.Item(C_LISTSETTING), ListView).Items.Clear()
        SourceList = CType(Controls.Item(C_LISTORIGIN), ListView)
        For i = 0 To SourceList.Items.Count - 1
            ' A fresh item is built per row rather than moving the Origin item, so the Origin list
            ' stays complete.
            AddItem = New ListViewItem
            AddItem.Text = SourceList.Items(i).SubItems(0).Text
            AddItem.SubItems.Add(SourceList.Items(i).SubItems(1).Text)
            CType(Controls.Item(C_LISTSETTING), ListView).Items.Add(AddItem)
        Next
        SourceList = Nothing
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Shows the Origin list's tooltip text in the hint label when that list gets focus.
    ''' </summary>
    Private Sub ListView_Origin_GotFocus(sender As Object, e As System.EventArgs)
        On Error GoTo L0
        CType(Controls.Item(C_HINTTEXT), Label).Text = ToolTip1.GetToolTip(CType(Controls.Item(C_LISTORIGIN), ListView))
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Appends the double-clicked Origin row to the end of the Setting list, so the order of
    ''' double-clicks becomes the order written by OK.
    ''' </summary>
    Private Sub ListView_Origin_MouseDoublClick(sender As System.Object, e As System.EventArgs)
        On Error GoTo L0
        Dim i As Integer = 0
        Dim ObjItem As New ListViewItem
        With CType(sender, ListView)
            ' Reads the row through SelectedItems(0); with no selection this raises an error that
            ' the L0 handler shows in a message box.
            ObjItem.Text = .Items(.SelectedItems(0).Index).Text
            ObjItem.SubItems.Add(.Items(.SelectedItems(0).Index).SubItems(1).Text)
        End With
        With CType(Controls.Item(C_LISTSETTING), ListView)
            For i = 0 To .Items.Count - 1
                ' Duplicates are detected by the number text in column 0 only; on a match the XML
                ' message is shown and nothing is added.
                If ObjItem.Text = .Items(i).Text Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & PF_XMLSTRING_INDEX(C_LISTORIGIN), "MsgBox" & PF_XMLSTRING_INDEX("Exp"))
                    Exit Sub
                End If
            Next
        End With
        CType(Controls.Item(C_LISTSETTING), ListView).Items.Add(ObjItem)
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    Private Sub ListView_Setting_GotFocus(sender As Object, e As System.EventArgs)
        On Error GoTo L0
        CType(Controls.Item(C_HINTTEXT), Label).Text = ToolTip1.GetToolTip(CType(Controls.Item(C_LISTSETTING), ListView))
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Removes the double-clicked row from the Setting list.
    ''' </summary>
    Private Sub ListView_Setting_MouseDoublClick(sender As System.Object, e As System.EventArgs)
        On Error GoTo L0
        Dim i As Integer = 0
        Dim ObjItem As New ListViewItem
        With CType(sender, ListView)
            .Items.RemoveAt(.SelectedItems(0).Index)
        End With
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    Private Sub ListView_Setting_AllDelete(sender As Object, e As System.EventArgs)
        On Error GoTo L0
        CType(Controls.Item(C_LISTSETTING), ListView).Items.Clear()
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Walks the Setting list in display order and builds two parallel strings. For example, rows
    ''' numbered 0, 3 and 12 with names A, B and C give OutsideFields "A;B;C" and OutsideSQL
    ''' "D_No,F003,F012".
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As System.EventArgs)
        '設定した場所へ区切り文字でデータを送る
        Dim strOutsideField As String = ""
        Dim strOutsideSQL As String = ""
        Dim i As Integer = 0
        With CType(Controls.Item(C_LISTSETTING), ListView)
            For i = 0 To .Items.Count - 1
                ' VB compares a String with Nothing as if it were empty, so the separator is added
                ' only after text has already been appended.
                If strOutsideField <> Nothing Then
                    strOutsideField = strOutsideField & ";" '既に入力している場合 区切り文字をいれる
                End If
                If strOutsideSQL <> Nothing Then
                    strOutsideSQL = strOutsideSQL & ","  '既に入力している場合 区切り文字をいれる
                End If
                strOutsideField = strOutsideField & .Items(i).SubItems(1).Text
                ' The fixed row "0" maps to the name D_No. Every other number is zero-padded to
                ' three digits after an F, e.g. "7" becomes "F007". There is no error handler
                ' here, so a non-numeric number makes CInt throw.
                If .Items(i).SubItems(0).Text = "0" Then
                    strOutsideSQL = strOutsideSQL & "D_No"
                Else
                    strOutsideSQL = (strOutsideSQL & "F" & (CInt(.Items(i).SubItems(0).Text)).ToString("000"))
                End If
            Next
        End With
        ' Writes to the grid's current row. An empty Setting list writes two empty strings.
        Dim IntGridRcdIndex As Integer = csOwnGrid.CurrentRow.Index
        csOwnGrid.Rows(IntGridRcdIndex).Cells("OutsideFields").Value = strOutsideField
        csOwnGrid.Rows(IntGridRcdIndex).Cells("OutsideSQL").Value = strOutsideSQL
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(sender As Object, e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds the whole dialog in code. The order matters: the Origin list must be filled and sized
    ''' first, because the Setting label's left edge and both lists' sizes come from it. The hint
    ''' label and buttons are then placed below the Setting list.
    ''' </summary>
    Private Sub dSFOutsideTableField_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        '変数
        Dim i As Integer = 0
        Dim P0 As Integer = 0
        Dim ObjListview As ListView
        Me.Font = PD_FONT_POPUP   'フォントの設定
        ' Close does not end this handler, so the statements below still run.
        If Nothing = csMDBNAME Then
            Me.Close()
        End If
        '表題
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")
        'コントロールの位置を保持している要素
        With csOwnGrid
            Dim DBCon As New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & csMDBNAME)
            ' Only rows whose F_Dnp is False are listed, sorted by F_No. The SQL text goes through
            ' the shared PD_SQLWORK variable.
            PD_SQLWORK = "SELECT F_No,F_Name FROM SMMask Where F_Dnp = False ORDER BY F_NO"
            Dim dAdapter As New OleDbDataAdapter(PD_SQLWORK, DBCon)
            Dim dt As New DataTable
            dAdapter.Fill(dt)
            Dim SizeStringSize As Rectangle
            'XMLからコントロール作成・他のコントロールサイズ関連は↓↓↓
            'コントロールを作成
            Dim ListColumnsName As String = "" 'Listのカラム名称抽出
            Dim Listcolumnswidth As Integer = 0
            Dim ObjListItem As ListViewItem
            Dim ObjControl As Label
            Dim XMLDspList As XmlNodeList
            Dim PrmListCount As Integer
            ' Number of visible rows used to size both lists' heights.
            PrmListCount = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & PF_XMLSTRING_INDEX(C_LISTORIGIN), "Count").InnerText
            XMLDspList = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Label[@Index='Origin']")
            ObjControl = New Label
            With ObjControl
                .Text = XMLDspList(0).InnerText
                .Top = C_INTCONTROLOUTSIDE
                .Left = C_INTCONTROLOUTSIDE
                .AutoSize = True
            End With
            Me.Controls.Add(ObjControl)
            ObjListview = New ListView
            With ObjListview
                .Name = C_LISTORIGIN
                .Top = ObjControl.Top + ObjControl.Height
                .Left = C_INTCONTROLOUTSIDE
                .FullRowSelect = True
                .View = View.Details
                .BackColor = Color.LightYellow
                XMLDspList = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & PF_XMLSTRING_INDEX(C_LISTORIGIN), "Field")
                ' Each Field node gives a Text child (column header) and a Digit child (width in
                ' characters), which PF_FORM_STRINGSIZE turns into pixels. Because the two
                ' variables persist across iterations, a Field without one of these reuses the
                ' previous Field's value.
                For P0 = 0 To XMLDspList.Count - 1
                    For i = 0 To XMLDspList(P0).ChildNodes.Count - 1
                        With XMLDspList(P0).ChildNodes(i)
                            Select Case .Name
                                Case "Text"
                                    ListColumnsName = .InnerText
                                Case "Digit"
                                    Listcolumnswidth = .InnerText
                            End Select
                        End With
                    Next
                    .Columns.Add(ListColumnsName, PF_FORM_STRINGSIZE(Me, Me.Font, Listcolumnswidth).Width)
                Next
            End With
            Me.Controls.Add(ObjListview)
            'ヒントを関連づける(設定するコントロールの全てのコントロール)
            ToolTip1.SetToolTip(ObjListview, PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & PF_XMLSTRING_INDEX(C_LISTORIGIN), "ToolTip").InnerText)
            AddHandler ObjListview.MouseDoubleClick, AddressOf ListView_Origin_MouseDoublClick
            AddHandler ObjListview.GotFocus, AddressOf ListView_Origin_GotFocus
            'ListViewに値を設定する
            ObjListItem = New ListViewItem
            With ObjListItem
                .Text = "0"
                .SubItems.Add("登録番号")
            End With
            ObjListview.Items.Add(ObjListItem)
            For i = 0 To dt.Rows.Count - 1
                ObjListItem = New ListViewItem
                With ObjListItem
                    .Text = dt.Rows(i).Item("F_No").ToString
                    .SubItems.Add(dt.Rows(i).Item("F_Name").ToString)
                End With
                ObjListview.Items.Add(ObjListItem)
            Next
            ' The last item's rectangle gives the row height and the row's right edge. The width
            ' is the right edge plus one row height, and the height is one row per PrmListCount,
            ' e.g. rows 17 pixels high and a count of 10 give 170.
            SizeStringSize = ObjListview.GetItemRect(ObjListview.Items.Count - 1)   'Listの高さを調整する
            ObjListview.ClientSize = New Size(SizeStringSize.Right + SizeStringSize.Height, SizeStringSize.Height * PrmListCount)
            dt.Dispose()
            dAdapter.Dispose()
            DBCon.Dispose()
            XMLDspList = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Label" & PF_XMLSTRING_INDEX(C_LISTSETTING))
            ObjControl = New Label
            With ObjControl
                .Text = XMLDspList(0).InnerText
                .Top = C_INTCONTROLOUTSIDE
                ' Places the Setting label 5 pixels to the right of the Origin list.
                .Left = ObjListview.Left + ObjListview.Width + 5
                .AutoSize = True
            End With
            Me.Controls.Add(ObjControl)
            ObjListview = New ListView
            With ObjListview
                .Name = C_LISTSETTING
                .Top = ObjControl.Top + ObjControl.Height
                .Left = ObjControl.Left
                ' The Setting list gets exactly the same client size as the Origin list.
                .ClientSize = New Size(SizeStringSize.Right + SizeStringSize.Height, SizeStringSize.Height * PrmListCount)
                .FullRowSelect = True
                .View = View.Details
                .BackColor = Color.LightYellow
                XMLDspList = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & PF_XMLSTRING_INDEX(C_LISTSETTING), "Field")
                For P0 = 0 To XMLDspList.Count - 1
                    For i = 0 To XMLDspList(P0).ChildNodes.Count - 1
                        With XMLDspList(P0).ChildNodes(i)
                            Select Case .Name
                                Case "Text"
                                    ListColumnsName = .InnerText
                                Case "Digit"
                                    Listcolumnswidth = .InnerText
                            End Select
                        End With
                    Next
                    .Columns.Add(ListColumnsName, PF_FORM_STRINGSIZE(Me, Me.Font, Listcolumnswidth).Width)
                Next
            End With
            Me.Controls.Add(ObjListview)
            'ヒントを関連づける
            ToolTip1.SetToolTip(ObjListview, PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView[@Index='Setting']", "ToolTip").InnerText)
            AddHandler ObjListview.MouseDoubleClick, AddressOf ListView_Setting_MouseDoublClick
            AddHandler ObjListview.GotFocus, AddressOf ListView_Setting_GotFocus
            '編集の場合該当する値を設定する
            Dim ClickRcdindex As Integer = .CurrentRow.Index
            ' An empty cell value skips the pre-fill; a DBNull value also gives empty text through
            ' ToString.
            If Nothing <> .Rows(ClickRcdindex).Cells("OutSideSQL").Value.ToString Then
                Dim SQLSplit() As String
                Dim FieldSplit() As String
                SQLSplit = .Rows(ClickRcdindex).Cells("OutSideSQL").Value.ToString.Split(","c)
                ' Both arrays are indexed by the same i, so the two cells must hold the same count
                ' of entries in the same order.
                FieldSplit = .Rows(ClickRcdindex).Cells("OutSideFields").Value.ToString.Split(";"c)
                For i = 0 To SQLSplit.Length - 1
                    ObjListItem = New ListViewItem
                    With ObjListItem
                        If SQLSplit(i) = "D_No" Then
                            .Text = "0"
                        Else
                            ' Substring(1) drops the leading F and CInt drops padding zeros, so
                            ' "F003" becomes "3" and matches the Origin list's number text.
                            .Text = CInt(SQLSplit(i).Substring(1)).ToString
                        End If
                        .SubItems.Add(FieldSplit(i))
                    End With
                    ObjListview.Items.Add(ObjListItem)
                Next
            End If
        End With
        'Listをコントロールに合わせる
        ClientSize = New Size(ObjListview.Left + ObjListview.Width + C_INTCONTROLOUTSIDE, Me.ClientSize.Height)
        Dim ObjHintLabel As Label
        ObjHintLabel = New Label
        With ObjHintLabel
            .Name = C_HINTTEXT
            ' Starts with spaces so that AutoSize gives the label a height, which the buttons' Top
            ' values depend on.
            .Text = "    "
            .Left = C_INTCONTROLOUTSIDE
            .Top = ObjListview.Top + ObjListview.Height + 5
            .AutoSize = True
        End With
        Me.Controls.Add(ObjHintLabel)
        'ボタンを作成
        Dim ObjButton As Button
        Dim XMLDspBtnList As XmlNode
        ObjButton = New Button
        ' Each button reads its Item node from the XML; a Text child sets the caption and a
        ' ToolTip child sets the tooltip. Any other child is ignored.
        XMLDspBtnList = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & PF_XMLSTRING_INDEX("AllSelect"))
        ObjButton.AutoSize = True
        For i = 0 To XMLDspBtnList.ChildNodes.Count - 1
            Select Case XMLDspBtnList.ChildNodes(i).Name
                Case "Text"
                    ObjButton.Text = XMLDspBtnList.ChildNodes(i).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(ObjButton, XMLDspBtnList.ChildNodes(i).InnerText)
            End Select
        Next
        ObjButton.Left = 30
        ' Every button uses the same Top, two hint-label heights below the hint label's top.
        ObjButton.Top = ObjHintLabel.Top + (ObjHintLabel.Height * 2)
        Me.Controls.Add(ObjButton)
        AddHandler ObjButton.Click, AddressOf ListView_Setting_AllSelect
        ObjButton = New Button
        XMLDspBtnList = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & PF_XMLSTRING_INDEX("AllDelete"))
        ObjButton.AutoSize = True
        For i = 0 To XMLDspBtnList.ChildNodes.Count - 1
            Select Case XMLDspBtnList.ChildNodes(i).Name
                Case "Text"
                    ObjButton.Text = XMLDspBtnList.ChildNodes(i).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(ObjButton, XMLDspBtnList.ChildNodes(i).InnerText)
            End Select
        Next
        ' This button's left edge is set from its own width plus 40 pixels.
        ObjButton.Left = ObjButton.Width + 40
        ObjButton.Top = ObjHintLabel.Top + (ObjHintLabel.Height * 2)
        Me.Controls.Add(ObjButton)
        AddHandler ObjButton.Click, AddressOf ListView_Setting_AllDelete
        ObjButton = New Button
        XMLDspBtnList = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & PF_XMLSTRING_INDEX("OK"))
        ObjButton.AutoSize = True
        For i = 0 To XMLDspBtnList.ChildNodes.Count - 1
            Select Case XMLDspBtnList.ChildNodes(i).Name
                Case "Text"
                    ObjButton.Text = XMLDspBtnList.ChildNodes(i).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(ObjButton, XMLDspBtnList.ChildNodes(i).InnerText)
            End Select
        Next
        ' OK sits two button widths plus 40 pixels in from the form's outer right edge.
        ObjButton.Left = (Me.Width - (ObjButton.Width * 2) - 40)
        ObjButton.Top = ObjHintLabel.Top + (ObjHintLabel.Height * 2)
        Me.Controls.Add(ObjButton)
        AddHandler ObjButton.Click, AddressOf OK_Button_Click
        ObjButton = New Button
        XMLDspBtnList = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & PF_XMLSTRING_INDEX("Cancel"))
        ObjButton.AutoSize = True
        For i = 0 To XMLDspBtnList.ChildNodes.Count - 1
            Select Case XMLDspBtnList.ChildNodes(i).Name
                Case "Text"
                    ObjButton.Text = XMLDspBtnList.ChildNodes(i).InnerText
                Case "ToolTip"
                    ToolTip1.SetToolTip(ObjButton, XMLDspBtnList.ChildNodes(i).InnerText)
            End Select
        Next
        ' Cancel sits one button width plus 30 pixels in from the form's outer right edge.
        ObjButton.Left = (Me.Width - (ObjButton.Width * 1) - 30)
        ObjButton.Top = ObjHintLabel.Top + (ObjHintLabel.Height * 2)
        Me.Controls.Add(ObjButton)
        AddHandler ObjButton.Click, AddressOf Cancel_Button_Click
        ' Final size: the right margin past the Setting list, and the bottom margin past the last
        ' button created.
        Me.ClientSize = New Size(ObjListview.Left + ObjListview.Width + C_INTCONTROLOUTSIDE, ObjButton.Top + ObjButton.Height + C_INTCONTROLOUTSIDE)
    End Sub
End Class
