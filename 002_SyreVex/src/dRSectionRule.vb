''' <summary>
''' Edits the rows of the MailSectionMove table in a grid built at load time. The grid is bound to a
''' DataTable filled through one shared OleDb adapter, and changes are written back through that
''' same adapter. Load sizes the grid to show ten rows and its visible columns, places the buttons
''' to its right, and adds handlers that keep column 1 to two typed digits and stop new rows past a
''' limit. Save (button or F7), delete (button or F8) and closing each first commit pending grid
''' edits through S_EDITEND, so the table's row states are current before they are checked or
''' written.
''' </summary>
Public Class dRSectionRule
    'フォームの入力動作に必要なメンバー
    Private S_DGV As String = "dgvRule"             'DGVネーム
    ''' <summary>
    ''' Replaced in Load by an adapter for the real query. That instance serves Fill and every
    ''' Update, so the command builders derive their insert, update and delete commands from its
    ''' Select.
    ''' </summary>
    Private S_ADP As New OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Backs the grid. Its row states alone decide whether closing asks to save.
    ''' </summary>
    Private S_TBL As New DataTable
    Private S_CHK As Boolean = False


    'フォームクロースの際のイベント
    Private Sub dRSectionRule_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim bolCHK As Boolean = False

        '編集中のセル・行の確定
        S_EDITEND()

        ' Any row that is Added, Modified or Deleted counts as unsaved, including rows marked by
        ' S_RET_DELETE that are not yet written.
        For Each objROW As DataRow In S_TBL.Rows
            If Not objROW.RowState = DataRowState.Unchanged Then
                bolCHK = True
                Exit For
            End If
        Next

        '未保存のデータがある場合のメッセージ表示
        If bolCHK Then
            ' Answering No does not cancel the close. The form closes and the pending changes are
            ' dropped.
            If vbNo = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                          "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonClose"),
                                          "MsgBox" & basXML.PF_XMLSTRING_INDEX("Close")) Then
                Exit Sub
            End If

            '保存処理
            Dim cmdCB As New OleDb.OleDbCommandBuilder(S_ADP)
            ' Update uses the commands generated by the builder above, so the builder must exist
            ' before this call.
            S_ADP.Update(S_TBL)
            cmdCB.Dispose()
        End If
    End Sub

    'フォーム内キーイベント
    Private Sub dRSectionRule_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Function keys mirror the three buttons, so they run the same confirmations.
        Select Case e.KeyCode
            Case Keys.F7
                S_RET_SAVE()

            Case Keys.F8
                S_RET_DELETE()

            Case Keys.F12
                Me.Close()
                MyBase.Dispose()
        End Select
    End Sub

    'フォームロードイベント
    Private Sub dRSectionRule_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strSQL As String = ""                       'SQL文
        Dim objDGV As New CS_DATAGRIDVIEW               'DATAGRIDVIEW
        Dim intWID As Integer = 0                       '幅合計

        '-------------------------------------------------------------------------------------------------------------------
        'タイトル、ボタン、およびそれに伴うコントロールの一括設定
        Me.Text = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                         "Form", "Text")                                              'タイトル
        Me.Font = BasConst.PD_FONT_POPUP                                                              'フォント
        BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1)   'フォーム上のコントロール

        '-------------------------------------------------------------------------------------------------------------------
        'DataGridView設定
        objDGV.Name = S_DGV
        ' The grid is added and named before PF_FORMGRIDSET runs. The other methods find it again
        ' by looking up S_DGV in Me.Controls.
        Me.Controls.Add(objDGV)
        BasForm.PF_FORMGRIDSET(Me, Me.Name, objDGV, BasConst.PD_SYSTEM_SETTING.sRunMessageXML)

        With objDGV
            .Location = New Point(0, 0)
            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = True

            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray

            '-------------------------------------------------------------------------------------------------------------------
            'ToolTip関連のセル特性設定
            .ShowCellToolTips = True

        End With

        '-------------------------------------------------------------------------------------------------------------------
        'SQL文作成
        strSQL = "Select * From MailSectionMove"

        'リソースに対するテーブルのフィルタ
        S_ADP = New OleDb.OleDbDataAdapter(strSQL, BasConst.PDCONNECTION_HOJYO)

        'DATATABLEにデータの反映
        S_ADP.Fill(S_TBL)

        '-------------------------------------------------------------------------------------------------------------------
        'DataGridViewの編集
        With DirectCast(objDGV, CS_DATAGRIDVIEW)
            '-------------------------------------------------------------------------------------------------------------------
            'DataGridViewの各列の設定・表示（コードから動的に生成）

            '項目の設定（必要な場合のみ設定）
            '項目をセルに直接バインド（自動表示）－列の追加はVisualStudio上で行う
            .DataSource = S_TBL

            '100行を超える場合は行追加不可
            If S_TBL.Rows.Count > 100 Then
                ' With more than 100 loaded rows the blank new-row line is hidden, so no further
                ' rows can be typed in. S_RET_DELETE turns it back on.
                .AllowUserToAddRows = False
            End If

            .ImeMode = Windows.Forms.ImeMode.Off

            '入力桁数の制限
            With CType(.Columns(1), DataGridViewTextBoxColumn)
                ' Together with the KeyPress filter, this lets at most two digits be typed into
                ' column 1.
                .MaxInputLength = 2
            End With

            '10行以上の場合　表示制限
            For intC As Integer = 0 To .ColumnCount - 1
                ' Only visible columns count toward the width. For example, with a 40 row header,
                ' columns of 100 and 60 and a 17 scrollbar, the width is 40 + 160 + 34 = 234. The
                ' height below fits ten rows of the first row's height, e.g. 23 + 22*10 + 17 =
                ' 260.
                If .Columns(intC).Visible Then
                    intWID = intWID + .Columns(intC).Width
                End If
            Next

            '幅の設定(スクロール領域の幅)
            .Width = .RowHeadersWidth + intWID + (SystemInformation.VerticalScrollBarWidth * 2)

            '高さの設定
            .Height = .ColumnHeadersHeight + (.Rows(0).Height * 10) + SystemInformation.HorizontalScrollBarHeight

            '編集コントロールが表示されるときに発生するイベントを登録する
            AddHandler .EditingControlShowing, AddressOf GridView_EditingControlShowing

            '行が追加されたときに発生するイベントハンドラを追加する
            AddHandler .UserAddedRow, AddressOf GridView_RowsAdded

            ' The buttons line up 15 pixels right of the grid, and the client size is then taken
            ' from the close button's right edge.
            buttonSave.Left = .Right + 15
            buttonDelete.Left = .Right + 15
            buttonClose.Left = .Right + 15
        End With

        '-------------------------------------------------------------------------------------------------------------------
        'フォームサイズの設定
        Me.ClientSize = New System.Drawing.Size(buttonClose.Right + 15, objDGV.Height + 15)


    End Sub

    'テキストボックス入力制限処理（数字のみ）
    Private Sub GridView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        ' The grid reuses one text editing control for all cells. The KeyPress handler is
        ' therefore always removed first and re-added only for column 1. Otherwise the filter
        ' would follow the editor into other columns, or be attached twice.
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim objDGV As DataGridView = CType(sender, DataGridView)

            'イベントハンドラを削除
            RemoveHandler CType(e.Control, DataGridViewTextBoxEditingControl).KeyPress, AddressOf dataGridViewTextBox_KeyPress

            '使用するセルかどうか確かめる
            Select Case objDGV.CurrentCell.ColumnIndex
                Case 1
                    '入力制限
                    AddHandler CType(e.Control, DataGridViewTextBoxEditingControl).KeyPress, AddressOf dataGridViewTextBox_KeyPress
                Case Else
            End Select
        End If
    End Sub

    '数字以外の値を入力できないようにする
    Private Sub dataGridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        ' Only 0 to 9 and Backspace get through. For example, 'a' or '-' is swallowed by setting
        ' Handled, while '5' is kept.
        If (e.KeyChar < "0"c OrElse e.KeyChar > "9"c) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    '行追加時の最大行数処理
    Private Sub GridView_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs)

        '行数が100行を超えた場合に、DataGridView の AllowUserToAddRows プロパティを False にする
        If e.Row.Index > 100 Then
            ' Once the added row's index passes 100, the new-row line is turned off.
            CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW).AllowUserToAddRows = False
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------------
    '
    '   ボタン処理関連
    '
    '----------------------------------------------------------------------------------------------------------------
    'クローズボタン押下時の処理

    Private Sub buttonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClose.Click
        Me.Close()
        MyBase.Dispose()
    End Sub

    'SAVEボタン押下時の処理
    Private Sub buttonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSave.Click
        S_RET_SAVE()

    End Sub
    Private Sub S_RET_SAVE()

        '確認メッセージ処理
        If vbNo = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                     "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonSave"),
                                     "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If

        '編集中のセル・行の確定
        S_EDITEND()

        ' The builder reads the adapter's Select to generate write commands. It is disposed right
        ' after the Update that needs it.
        Dim cmdCB As New OleDb.OleDbCommandBuilder(S_ADP)       'データセットコマンドビルダー
        ' Update also accepts the written rows, so they return to Unchanged and a later close
        ' finds nothing to save.
        S_ADP.Update(S_TBL)
        cmdCB.Dispose()

        '完了メッセージ処理
        basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                        "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonSave"),
                                        "MsgBox" & basXML.PF_XMLSTRING_INDEX("Complete"))

    End Sub

    '編集中のセル・行の確定（手を付けていない新規行は確定しない）
    Private Sub S_EDITEND()
        With CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW)
            ' The row is taken before EndEdit, which may commit a typed new row and move to a blank one;
            ' a new row is committed only when typed into.
            Dim objEdit As DataRowView = If(.CurrentRow Is Nothing, Nothing, TryCast(.CurrentRow.DataBoundItem, DataRowView))
            ' An untouched new row has IsNew set and is not dirty, so it is skipped. That keeps an
            ' empty row from being added to the table.
            Dim bolEdit As Boolean = objEdit IsNot Nothing AndAlso (Not objEdit.IsNew OrElse .IsCurrentRowDirty)
            .EndEdit()
            ' Ending the DataRowView edit pushes the values into the DataRow, which sets the
            ' RowState that the close check and Update rely on.
            If bolEdit Then objEdit.EndEdit()
        End With
    End Sub

    'DELETEボタン押下時の処理
    Private Sub buttonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonDelete.Click
        S_RET_DELETE()

    End Sub
    Private Sub S_RET_DELETE()
        'メッセージボックス処理
        If vbNo = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                                                                "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonDelete"),
                                                                "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If

        '現在のセル位置を取得後その行を削除
        Dim intR As Integer
        With CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW)
            ' The blank new-row line has no DataRow behind it, so it is never deleted.
            If .CurrentRow IsNot Nothing AndAlso Not .CurrentRow.IsNewRow Then
                intR = .CurrentRow.Index
                ' Mono only: the current cell is let go first (F8 comes with a cell's editor open): Mono moves it off the
                ' deleted row onto the next under the old row number, and the editor's text went into that row.
                .CurrentCell = Nothing
                ' The row's DataRow is deleted (Mono's grid ignores RemoveAt on a bound row). The
                ' database changes only on save or on close.
                CType(.Rows(intR).DataBoundItem, DataRowView).Delete()
            End If
        End With

        '行追加設定リセット
        With CType(Me.Controls(S_DGV), CS_DATAGRIDVIEW)
            ' After a delete, a count under 100 enables row adding again. This undoes the limit
            ' set in Load or by GridView_RowsAdded.
            If .Rows.Count < 100 Then
                .AllowUserToAddRows = True
            End If
        End With

    End Sub
End Class
