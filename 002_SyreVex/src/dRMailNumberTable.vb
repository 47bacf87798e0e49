''' <summary>
''' Loads every row of the YMT_QNO table into a grid built in code, lets the user edit it, and
''' writes the changes back through the same data adapter when the form closes. The load handler
''' creates the grid, fills the shared DataTable through the shared adapter, sizes the form to the
''' grid and attaches the cell handlers. While editing, columns 1, 3, 4 and 5 accept only digit
''' keys, column 1 must be a unique integer once other fields in its row are filled, and column 5 is
''' defaulted from column 3. Any cell value change sets a shared flag, and on closing that flag
''' decides whether to confirm, check each keyed row and save.
''' </summary>
Public Class dRMailNumberTable
    '******************************************************************
    ' 機能      : フォーム ロード
    ' 返り値    : 
    ' 機能説明  : 
    ' 備考      : 
    '******************************************************************
    '定数宣言///////////////////////////////////////////////////////////////////////////////
    Dim S_DGV As String = "dgvNumber"
    '変数宣言///////////////////////////////////////////////////////////////////////////////
    Dim S_ADP As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Shared between load and closing: filled once on load, bound to the grid, and written back by
    ''' S_ADP.Update when the form closes.
    ''' </summary>
    Dim S_TBL As New DataTable
    ''' <summary>
    ''' Set only by the CellValueChanged handler; while it is False, closing skips the confirmation,
    ''' the checks and the save.
    ''' </summary>
    Dim S_CHK As Boolean = False

    '******************************************************************
    ' 機能      : Form表示
    ' 返り値    : 
    ' 機能説明  : 
    ' 備考      :  
    '******************************************************************

    Private Sub dRMailNumberTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'ローカル宣言///////////////////////////////////////////////////////////////////////////
        Dim LCS_SQL As String = ""
        ' The grid has no field of its own, so the later handlers find it again through
        ' Me.Controls by the name S_DGV given to it here.
        Dim LCS_GVIEW As New CS_DATAGRIDVIEW
        '初期処理///////////////////////////////////////////////////////////////////////////////

        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        Me.Font = PD_FONT_POPUP
        LCS_GVIEW.Name = S_DGV
        Me.Controls.Add(LCS_GVIEW)
        With LCS_GVIEW
            .ScrollBars = ScrollBars.Both
            .Font = Me.Font
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            ' Header is 1.2 times the text height, for example 15 px gives 18 px.
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .Location = New Point(0, 0)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 3)
            .ShowCellToolTips = True
        End With

        PF_FORMGRIDSET(Me, Me.Name, LCS_GVIEW, PD_SYSTEM_SETTING.sRunMessageXML, Nothing)
        'データ

        LCS_SQL = "Select * From YMT_QNO Order By YMT_ID"
        ' The adapter keeps this SELECT, and the command builder created on closing derives its
        ' update statements from it.
        S_ADP = New OleDb.OleDbDataAdapter(LCS_SQL, PDCONNECTION_HOJYO)
        S_ADP.Fill(S_TBL)

        With LCS_GVIEW
            .DataSource = S_TBL
            Dim Li_WIDTH As Integer = 0
            For LI_I As Integer = 0 To .Columns.Count - 1
                Li_WIDTH += .Columns(LI_I).Width
            Next LI_I
            ' Width is the row header plus every column's width plus the vertical scrollbar and a
            ' 10 px margin, so all columns fit; for example 40 + 300 + 17 + 10 = 367.
            .Width = .RowHeadersWidth + Li_WIDTH + SystemInformation.VerticalScrollBarWidth + 10
            ' Height takes the first row's height for every row, for example 18 + 22 * 5 + 17 =
            ' 145; with no range yet there is no first row and no row height.
            .Height = .ColumnHeadersHeight + If(.Rows.Count = 0, 0, .Rows(0).Height * .Rows.Count) + SystemInformation.HorizontalScrollBarHeight
            ' These four handlers give the digit filter, IME switching, cell validation and change
            ' tracking described below.
            AddHandler .CellEnter, AddressOf GridView_CellEnter
            AddHandler .CellValidating, AddressOf GridView_CellValidating
            AddHandler .CellValueChanged, AddressOf gridView_CellValueChanged
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing
        End With
        ' The client area is made to match the grid, so the form's size follows the column widths
        ' and row count found at load.
        Me.ClientSize = New Size(LCS_GVIEW.Width, LCS_GVIEW.Height)

    End Sub


    '******************************************************************
    ' 機能      : 編集中のコントロールへのイベントハンドラの設定
    ' 返り値    : なし
    ' 機能説明  : 
    ' 備考      : 
    '******************************************************************
    Private Sub GridView_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
        ' Only text box editors get the digit filter; other editor types are left as they are.
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim LCS_GRIDVIEW As DataGridView = CType(sender, DataGridView)
            Dim LCS_TEXTBOX As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
            '一旦解除する
            RemoveHandler LCS_TEXTBOX.KeyPress, AddressOf dataGridViewTextBox_KeyPress
            ' The editing control is reused from cell to cell, so the KeyPress handler removed
            ' above is added back only for columns 1, 3, 4 and 5; without the removal it would
            ' stack up or stay active in other columns.
            Select Case LCS_GRIDVIEW.CurrentCell.ColumnIndex
                Case 1, 3, 4, 5
                    '追加する
                    AddHandler LCS_TEXTBOX.KeyPress, AddressOf dataGridViewTextBox_KeyPress
                Case Else
            End Select
        End If
    End Sub

    '******************************************************************
    ' 機能      : 値が数字かをチェック
    ' 返り値    : なし
    ' 機能説明  : 
    ' 備考      : 
    '******************************************************************
    Private Sub dataGridViewTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Any character outside 0 to 9 is dropped by setting Handled, so for example a minus sign
        ' or a decimal point cannot be typed.
        If ((e.KeyChar < "0"c) Or (e.KeyChar > "9"c)) Then
            e.Handled = True
        End If

    End Sub

    '******************************************************************
    ' 機能      : IME設定
    ' 返り値    : なし
    ' 機能説明  : 
    ' 備考      : 
    '******************************************************************
    Private Sub GridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs)

        If Not TypeOf sender Is DataGridView Then Exit Sub

        Dim LCS_GVIEW As DataGridView = CType(sender, DataGridView)

        ' Column 2 keeps whatever IME mode is current; every other column turns the IME off so
        ' input there is direct.
        Select Case e.ColumnIndex
            Case 2
            Case Else
                LCS_GVIEW.ImeMode = ImeMode.Off
                PS_CHANGEIMEMODE(LCS_GVIEW.Handle, LCS_GVIEW.ImeMode, True)
        End Select

    End Sub

    '******************************************************************
    ' 機能      : データチェック 機能説明
    ' 返り値    : なし
    ' 機能説明  : セルの値が有効かどうかのバリデーション
    ' 備考      : 
    '******************************************************************
    Private Sub GridView_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs)
        'ローカル宣言///////////////////////////////////////////////////////////////////////////
        Dim LTYPE_JHOU As New PD_XML_MSGBOX_TYPE
        ' The grid is looked up by name on each validation, since no field holds it.
        Dim LCS_WORK As CS_DATAGRIDVIEW = CType(Me.Controls.Item(S_DGV), CS_DATAGRIDVIEW)

        '行のチェック (the grid takes no new rows, so every row is checked)
        If LCS_WORK.CurrentRow.Index <> LCS_WORK.NewRowIndex Then
            '郵便番号
            If e.ColumnIndex = 1 Then
                ' Column 1 may stay empty only while columns 2 to 5 are all empty; once any of
                ' them holds text, an empty column 1 is refused and e.Cancel keeps the focus in
                ' the cell.
                If Not (LCS_WORK.Rows(e.RowIndex).Cells(2).FormattedValue.ToString = Nothing And LCS_WORK.Rows(e.RowIndex).Cells(3).FormattedValue.ToString = Nothing And LCS_WORK.Rows(e.RowIndex).Cells(4).FormattedValue.ToString = Nothing And LCS_WORK.Rows(e.RowIndex).Cells(5).FormattedValue.ToString = Nothing) Then
                    If e.FormattedValue.ToString = Nothing Then
                        'データチェック 機能説明
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX("1"), "MsgBox" & PF_XMLSTRING_INDEX("IDNoNull"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                        e.Cancel = True
                        Exit Sub
                    End If
                End If
                If Not e.FormattedValue.ToString = Nothing Then
                    ' A number too long for Integer is refused as an empty one is.
                    Dim Li_KOUMOKU As Integer
                    If Not Integer.TryParse(e.FormattedValue.ToString, Li_KOUMOKU) Then
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX("1"), "MsgBox" & PF_XMLSTRING_INDEX("IDNoNull"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                        e.Cancel = True
                        Exit Sub
                    End If
                    ' The value is compared with column 1 of every other row that has one; the row
                    ' itself is skipped so re-entering its own value passes, while entering 7
                    ' where another row already holds 7 cancels.
                    For LI_ROW As Integer = 0 To LCS_WORK.Rows.Count - 1
                        If LI_ROW <> e.RowIndex Then
                            If Not LCS_WORK.Rows(LI_ROW).Cells(1).FormattedValue.ToString = Nothing Then
                                If Li_KOUMOKU = CInt(LCS_WORK.Rows(LI_ROW).Cells(1).Value) Then
                                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "DataGridView", "Field" & PF_XMLSTRING_INDEX("1"), "MsgBox" & PF_XMLSTRING_INDEX("Overlap"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                                    e.Cancel = True
                                    ' Leaving at the first match shows the overlap message only
                                    ' once.
                                    Exit For
                                End If
                            End If
                        End If
                    Next LI_ROW
                End If
            ElseIf e.ColumnIndex = 3 Then
                ' When column 3 is filled and columns 4 and 5 are both still empty, column 5
                ' receives column 3's text converted to narrow (half-width) characters.
                If Not e.FormattedValue.ToString = Nothing Then
                    If LCS_WORK.Rows(e.RowIndex).Cells(4).FormattedValue.ToString = Nothing Then
                        If LCS_WORK.Rows(e.RowIndex).Cells(5).FormattedValue.ToString = Nothing Then
                            LCS_WORK.Rows(e.RowIndex).Cells(5).Value = StrConv(e.FormattedValue.ToString, VbStrConv.Narrow)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    '******************************************************************
    ' 機能      : データ保持
    ' 返り値    : なし
    ' 機能説明  : 
    ' 備考      : 
    '******************************************************************
    Private Sub dRMailNumberTable_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        'コミット
        CType(Me.Controls.Item(S_DGV), CS_DATAGRIDVIEW).EndEdit()
        'データ変更有無 確認メッセージ
        If S_CHK Then
            ' Answering No closes the form without checking or saving; any other answer goes on to
            ' the checks and the save.
            Select Case PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("Change"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Case MsgBoxResult.No
                    Exit Sub
            End Select
            'DataGridViewコントロールの編集を明示的に終了させる
            CType(Me.Controls.Item(S_DGV), CS_DATAGRIDVIEW).EndEdit()

            '入力チェック 機能説明 項目未入力
            With CType(Me.Controls.Item(S_DGV), CS_DATAGRIDVIEW)
                ' Every row whose column 1 is filled needs each column from 2 onward filled; the
                ' first empty one is reported with its 1-based row number and item name, and
                ' closing is cancelled so the user can correct it.
                For Li_Row As Integer = 0 To .Rows.Count - 1
                    If Not .Rows(Li_Row).Cells(1).FormattedValue.ToString = Nothing Then
                        For Li_Col As Integer = 2 To .ColumnCount - 1
                            If .Rows(Li_Row).Cells(Li_Col).FormattedValue.ToString = Nothing Then
                                '項目名取得
                                Dim LCS_ITEM = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Item" & PF_XMLSTRING_INDEX(.Columns(Li_Col).DataPropertyName.ToString), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                'メッセージ内容取得
                                Dim LTYPE_MSGBOX = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("NullValue"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                'メッセージ表示
                                MsgBox(LTYPE_MSGBOX.sMSGTEXT.Replace("_LINE_", CStr(Li_Row + 1)).Replace("_ITEM_", LCS_ITEM), LTYPE_MSGBOX.sMSGSTYLE, LTYPE_MSGBOX.sMSGTITLE)


                                e.Cancel = True
                                Exit Sub
                            End If
                        Next Li_Col
                    End If
                Next Li_Row
            End With

            '入力チェック 機能説明  開始～終了逆転・指定範囲外
            With CType(Me.Controls.Item(S_DGV), CS_DATAGRIDVIEW)
                ' Rows with a key must have column 3 not above column 4 and column 5 between them,
                ' compared as numbers through CDbl; for example 100, 199, 150 passes, while 100,
                ' 199, 200 fails the second check.
                For Li_Row As Integer = 0 To .Rows.Count - 1
                    If Not .Rows(Li_Row).Cells(1).FormattedValue.ToString = Nothing Then
                        For Li_Col As Integer = 2 To .ColumnCount - 1
                            Dim LTYPE_MSGBOX As PD_XML_MSGBOX_TYPE
                            If (CDbl(.Rows(Li_Row).Cells(3).FormattedValue.ToString) > CDbl(.Rows(Li_Row).Cells(4).FormattedValue.ToString)) Then
                                'メッセージ内容取得
                                LTYPE_MSGBOX = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("RuleOut1"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                'メッセージ表示
                                MsgBox(LTYPE_MSGBOX.sMSGTEXT.Replace("_LINE_", CStr(Li_Row + 1)), LTYPE_MSGBOX.sMSGSTYLE, LTYPE_MSGBOX.sMSGTITLE)
                                e.Cancel = True
                                Exit Sub
                            End If
                            If (CDbl(.Rows(Li_Row).Cells(3).FormattedValue.ToString) > CDbl(.Rows(Li_Row).Cells(5).FormattedValue.ToString)) OrElse (CDbl(.Rows(Li_Row).Cells(5).FormattedValue.ToString) > CDbl(.Rows(Li_Row).Cells(4).FormattedValue.ToString)) Then
                                'メッセージ内容取得
                                LTYPE_MSGBOX = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("RuleOut2"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                'メッセージ表示
                                MsgBox(LTYPE_MSGBOX.sMSGTEXT.Replace("_LINE_", CStr(Li_Row + 1)), LTYPE_MSGBOX.sMSGSTYLE, LTYPE_MSGBOX.sMSGTITLE)
                                e.Cancel = True
                                Exit Sub
                            End If
                        Next Li_Col
                    End If
                Next Li_Row
            End With

            'テーブル反映
            With CType(Me.Controls.Item(S_DGV), CS_DATAGRIDVIEW)
                ' The current grid row's DataRow edit is ended before the update, and only when
                ' its index lies inside the table.
                If .CurrentRow.Index <= S_TBL.Rows.Count - 1 Then
                    S_TBL.Rows(.CurrentRow.Index).EndEdit()
                End If
            End With
            'コマンドビルダの生成（ADPにUPDATEコマンドを自動設定するため）
            Dim LCMD_BUILDER As New System.Data.OleDb.OleDbCommandBuilder(S_ADP)
            'データ更新
            S_ADP.Update(S_TBL)
            ' The builder supplies the adapter's update commands for the Update call above and is
            ' disposed once that call returns.
            LCMD_BUILDER.Dispose()

        End If
    End Sub

    '******************************************************************
    ' 機能      : データ保持
    ' 返り値    : なし
    ' 機能説明  : 
    ' 備考      : 
    '******************************************************************
    Private Sub gridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        ' Any value change marks the data as edited; nothing in this form sets the flag back, so
        ' after a cancelled close the next close asks again.
        S_CHK = True
    End Sub
End Class
