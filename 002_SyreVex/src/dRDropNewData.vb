''' <summary>
''' Lets the user name a new data set and refuses names that already exist. On load it reads the
''' name list file in the data folder and lists each name whose .mdb file exists, sorted, with the
''' "_書式テンプレート" entry moved to the end. It then places the cursor on the last opened data and sizes
''' the window to fit the grid. After the form is shown, a background task opens each listed .mdb
''' and writes its DMData row count into the second column. The OK handler checks the typed name
''' against the grid and the data folder, then asks for confirmation. On confirmation it stores the
''' name in csMdbName and closes the dialog with OK.
''' </summary>
Public Class dRDropNewData

    ''' <summary>非公開定数</summary>
    Private Const C_DGV As String = "gridList"

    ''' <summary>非公開変数</summary>
    Private sMsg As PD_XML_MSGBOX_TYPE = Nothing

#Region "公開変数"
#Region "外部へ変更渡す変数"
    ''' <summary>外部へ変更渡す変数</summary>
    Public csMdbName As String = Nothing
#End Region
#End Region

    ''' <summary>
    ''' キーイベント
    ''' </summary>
    ''' <param name="keyData">押されたキー</param>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean

        ' When a button has focus, Enter keeps its standard dialog meaning and presses the button
        ' instead of moving focus.
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        End If

        ' Masking with KeyCode strips the modifier bits, so Shift+Enter still matches the Enter
        ' case.
        Select Case keyData And Keys.KeyCode
            Case Keys.Enter
                ' Only plain Enter or Shift+Enter is turned into focus movement; combinations with
                ' Alt or Ctrl fall through to the base handling.
                If (keyData And (Keys.Alt Or Keys.Control)) = 0 Then
                    ' ProcessTabKey(True) moves to the next control and Shift+Enter passes False
                    ' to move back; returning True marks the key as handled.
                    Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
                    Return True
                End If

        End Select


        Return MyBase.ProcessDialogKey(keyData)

    End Function

    ''' <summary>
    ''' ロード処理
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">発生イベント</param>
    Private Sub dRDropNewData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Index is used both by the grid width loop and by the loop that finds the previously
        ' opened data.
        Dim Index As Integer

        '-----------------------------------
        'フォームイニシャライズ
        '-----------------------------------
        Me.Name = "dRDropNewData"

        '-----------------------------
        'メッセージ
        '-----------------------------
        Me.Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                                            , "DspMessage" _
                                            , Me.Name _
                                            , "Form" _
                                            , "Text").InnerText

        '**********フォント設定**********
        Me.Font = BasConst.PD_FONT_POPUP
        ' KeyPreview routes key events to the form before they reach the focused control.
        Me.KeyPreview = True

        'フォームのコントロール初期設定
        If (BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) = False) Then
            ' If the control setup fails, an error text is read from the error message XML and
            ' shown with the form name added to the title; loading carries on either way.
            sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sErrMessageXML _
                                        , "ErrMessage" _
                                        , "MsgBox" & basXML.PF_XMLSTRING_INDEX("FormControlSetErr"))
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
        End If

        'データグリッドのコントロール初期設定
        BasForm.PF_FORMGRIDSET(Me _
                             , Me.Name _
                             , gridList _
                             , BasConst.PD_SYSTEM_SETTING.sRunMessageXML)

        '-----------------------------
        'データグリッドの初期設定、幅設定
        '-----------------------------
        Dim intGridWidth As Integer = 0

        ' The grid is read-only with single full-row selection, so it only shows existing names
        ' and the user cannot edit them.
        With gridList
            .ReadOnly = True
            .ScrollBars = ScrollBars.Both
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            .AllowDrop = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            '-----------------------------
            'データグリッドの大きさ設定
            '-----------------------------
            intGridWidth = .RowHeadersWidth + SystemInformation.VerticalScrollBarWidth + 2
            ' Each column adds its width plus one; for example, a 41 px row header plus a 17 px
            ' scroll bar plus 2 gives 60, and columns of 100 and 80 bring the total to 242, making
            ' the form 272 wide.
            For Index = 0 To .ColumnCount - 1
                intGridWidth += (.Columns(Index).Width + 1)
            Next
            .Width = intGridWidth
            Me.Width = .Width + 30
        End With

        '-----------------------------
        'マスタ一覧の読み込み
        '-----------------------------
        '読み込むファイル
        Dim FILE_NAME As String = BasConst.PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap"

        'エンコーディングを指定する（Shift_JIS）。
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")

        'データを読み込む
        Dim list() As String
        ' Each line of the list file is taken as one data name without extension; this read sits
        ' outside the Try blocks below, so a missing or unreadable file raises out of the Load
        ' handler.
        list = System.IO.File.ReadAllLines(FILE_NAME, enc)

        '-----------------------------
        'マスタ一覧の設定
        '-----------------------------
        Dim Arecords As Integer = 0
        Dim Drecords As Integer = 0
        Dim SQLstring As String = "Select Count(AutoNo) as cnt From DMData"

        Try
            With gridList

                '---------------------------------
                'グリッドにレコード数を取得。
                '---------------------------------
                For i As Integer = 0 To list.Length() - 1

                    ' The template entry is skipped here so that the sort below cannot move it; it
                    ' is appended after sorting instead.
                    If list(i) = "_書式テンプレート" Then
                        Continue For
                    End If

                    ' Names without a matching .mdb file in the data folder are left out of the
                    ' grid.
                    If PF_FILEEXISTS(BasConst.PD_SYSTEM_SETTING.sDataFolder & list(i) & ".mdb") = False Then
                        Continue For
                    End If
                    Try
                        'データ名の表示
                        .Rows().Add()
                        ' User-added rows are disabled, so the row just added is always the last
                        ' one at index Count-1.
                        Drecords = .Rows.Count - 1
                        .Rows(Drecords).Cells(0).Value = list(i)
                        Console.WriteLine(list(i))
                    Catch ex As Exception
                        ' A failure on one name only logs it, and the loop goes on with the next
                        ' line.
                        Console.WriteLine("Err=" & list(i))
                    End Try

                Next
                .Focus()
                ' Sorting happens before the template row is added, which keeps the template at
                ' the bottom of the list.
                .Sort(.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                '_書式テンプレートをマスタ一覧の最後に追加
                If PF_FILEEXISTS(BasConst.PD_SYSTEM_SETTING.sDataFolder & "_書式テンプレート.mdb") = True Then
                    Try
                        'データ名の表示
                        .Rows().Add()
                        Drecords = .Rows.Count - 1
                        .Rows(Drecords).Cells(0).Value = "_書式テンプレート"
                        Console.WriteLine("_書式テンプレート")
                    Catch ex As Exception
                        Console.WriteLine("Err=_書式テンプレート")
                    End Try
                End If

                ' The grid takes the first tab stop, and the OK and Cancel buttons follow it.
                .TabIndex = 0
            End With

        Catch ex As Exception

        End Try

        Try
            ' If no row matches the last opened name, Drecords stays 0 and the first row becomes
            ' current; on an empty grid, Rows(0) throws and the Catch leaves no current cell.
            Drecords = 0
            '-----------------------------
            '前回開いていたマスタにカーソルを設定
            '-----------------------------
            With CType(Controls.Item(C_DGV), DataGridView)
                For Index = 0 To .Rows.Count - 1
                    ' The match compares the displayed text of column 0 with the data name stored
                    ' in the system settings.
                    If .Rows(Index).Cells(0).FormattedValue.ToString = BasConst.PD_SYSTEM_SETTING.sMdbName Then
                        Drecords = Index
                        Exit For
                    End If
                Next
                .CurrentCell = .Rows(Drecords).Cells(0)
            End With

        Catch ex As Exception
        End Try

        'グリッドの幅設定
        intGridWidth = 0
        ' The grid is found again by its name in C_DGV, so it must be a direct child of the form.
        With CType(Controls.Item(C_DGV), DataGridView)
            For intIndex = 0 To CType(Controls.Item(C_DGV), DataGridView).ColumnCount - 1
                intGridWidth += .Columns(intIndex).Width
            Next
            ' This width adds no per-column pixel and a 10 px margin; columns of 100 and 80 with a
            ' 41 px header and a 17 px scroll bar give 248 for the client width.
            intGridWidth += (.RowHeadersWidth + (SystemInformation.VerticalScrollBarWidth + 10))

        End With

        '-----------------------------
        'ウインドウ幅設定
        '-----------------------------
        buttonOK.TabIndex = 1
        buttonCancel.TabIndex = 2
        ' The client height is set to end 20 px below the bottom of the OK button.
        ClientSize = New System.Drawing.Size(intGridWidth, buttonOK.Bottom + 20)

        ' Focus goes to the name box so the user can type at once; the Shown handler sets it again
        ' once the form is visible.
        textDataName.Focus()

    End Sub

    ''' <summary>
    ''' キャンセルボタンクリックイベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">発生イベント</param>
    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        '-----------------------------
        'ウインドウ終了
        '-----------------------------
        DialogResult = DialogResult.Cancel
        ' DialogResult is set before Dispose so that the caller reads Cancel.
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' ＯＫボタンクリックイベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">発生イベント</param>
    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        Dim sMsg As PD_XML_MSGBOX_TYPE = Nothing
        Dim sMdbName As String = Nothing

        '-----------------------------
        'メッセージボックス内容初期設定
        '-----------------------------
        sMsg = Nothing

        ' VB treats Nothing as an empty string in string comparison, so this branch runs when the
        ' box is empty.
        If Nothing = textDataName.Text Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                              , "DspMessage" _
                              , Me.Name _
                              , "Control" _
                              , "Item" & basXML.PF_XMLSTRING_INDEX("buttonOK") _
                              , "MsgBox" & basXML.PF_XMLSTRING_INDEX("NameNothing"))

            textDataName.Focus()

        Else

            sMdbName = textDataName.Text

            '---------------------------------
            'グリッドにレコード数を取得。
            '---------------------------------
            With gridList
                ' The duplicate check compares the typed name with the displayed text of every
                ' grid row and stops at the first match.
                For i As Integer = 0 To .RowCount - 1

                    If sMdbName = .Rows(i).Cells(0).FormattedValue.ToString Then

                        basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                                  , "DspMessage" _
                                  , Me.Name _
                                  , "Control" _
                                  , "Item" & basXML.PF_XMLSTRING_INDEX("buttonOK") _
                                  , "MsgBox" & basXML.PF_XMLSTRING_INDEX("NameOverlap"))
                        textDataName.Focus()

                        Exit Sub

                    End If

                Next
            End With

            '*********************************
            'ファイルが既に存在する
            '*********************************
            If PF_FILEEXISTS(BasConst.PD_SYSTEM_SETTING.sDataFolder & sMdbName & ".mdb") = True Then

                ' A file with this name can exist without being in the grid, because the list file
                ' may not name it; this check catches that case.
                sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                                            , "DspMessage" _
                                            , Me.Name _
                                            , "Control" _
                                            , "Item" & basXML.PF_XMLSTRING_INDEX("buttonOK") _
                                            , "MsgBox" & basXML.PF_XMLSTRING_INDEX("FileOverlap"))

                ' The "_NAME_" placeholder in the message text is replaced by the typed name.
                MsgBox(sMsg.sMSGTEXT.Replace("_NAME_", sMdbName), sMsg.sMSGSTYLE, sMsg.sMSGTITLE)
                textDataName.Focus()

            Else
                sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                                           , "DspMessage" _
                                           , Me.Name _
                                           , "Control" _
                                           , "Item" & basXML.PF_XMLSTRING_INDEX("buttonOK") _
                                           , "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run"))

                ' The button the user presses in the confirmation box decides whether the dialog
                ' stays open, is cancelled or is accepted.
                Select Case MsgBox(sMsg.sMSGTEXT.Replace("_NAME_", sMdbName), sMsg.sMSGSTYLE, sMsg.sMSGTITLE)

                    ' No keeps the dialog open and returns to the name box without disposing.
                    Case MsgBoxResult.No
                        textDataName.Focus()
                        Exit Sub

                    ' Cancel falls through to Dispose with a Cancel result and csMdbName left
                    ' unchanged.
                    Case MsgBoxResult.Cancel
                        DialogResult = DialogResult.Cancel

                    ' Any other answer, such as Yes or OK, accepts the name.
                    Case Else
                        '-----------------------------
                        '子ウィンドウに渡す変数を設定
                        '-----------------------------
                        csMdbName = sMdbName
                        ' csMdbName is the value the caller reads after an OK result.
                        DialogResult = DialogResult.OK

                End Select

                '-----------------------------
                'ウインドウ終了
                '-----------------------------
                Me.Dispose()

            End If

        End If

    End Sub

    ''' <summary>
    ''' グリッドペイントイベント
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">発生イベント</param>
    Private Sub GridView_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        '行ヘッダーに行番号を描画
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            ' The default header is painted first, and the row number is drawn over it afterwards.
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim indexRect As Rectangle = e.CellBounds
            ' Shrinking the bounds by 2 px on each side keeps the number clear of the header
            ' border; row index 0 is shown as "1".
            indexRect.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), e.CellStyle.Font, indexRect, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            ' Handled stops the grid from painting the header again over the number.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Async Sub lets the form stay responsive while the row counts load after it appears.
    ''' </summary>
    Private Async Sub dRDropNewData_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        textDataName.Focus()

        Me.Cursor = Cursors.WaitCursor
        ' The names are copied on the UI thread before the task starts, so the worker reads this
        ' list rather than the grid cells.
        Dim dataNames As New List(Of String)
        For Each r As DataGridViewRow In gridList.Rows
            dataNames.Add(r.Cells(0).FormattedValue.ToString)
        Next
        ' The counting runs on a thread-pool thread, and Await returns here on the UI thread to
        ' restore the cursor.
        Await Task.Run(Sub()
                           Dim MdbDB As New System.Data.OleDb.OleDbConnection
                           Dim MdbCmd As New System.Data.OleDb.OleDbCommand

                           Dim intCount As Integer = 0
                           Dim Drecords As Integer = 0
                           Dim SQLstring As String = "Select Count(AutoNo) as cnt From DMData"

                           Try
                               With CType(Controls(C_DGV), DataGridView)

                                   '---------------------------------
                                   'グリッドにレコード数を取得。
                                   '---------------------------------
                                   For intIndex = 0 To dataNames.Count - 1
                                       ' Each row index is copied into a local inside the loop so
                                       ' that the Invoke lambda writes to the matching row.
                                       Dim iRow As Integer = intIndex
                                       Dim sName As String = dataNames(intIndex)

                                       Try
                                           ' 開くデータベースのパスを指定
                                           MdbDB = New System.Data.OleDb.OleDbConnection
                                           ' Each name maps to "<data folder><name>.mdb", opened
                                           ' through the ACE OLE DB provider.
                                           MdbDB.ConnectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;" _
                                                                  & "Data Source=" & BasConst.PD_SYSTEM_SETTING.sDataFolder & sName & ".mdb"

                                           'データベースに接続する
                                           MdbDB.Open()
                                           'MDBデータ全件取得
                                           MdbCmd = New System.Data.OleDb.OleDbCommand
                                           MdbCmd.Connection = MdbDB
                                           MdbCmd.CommandText = SQLstring
                                           ' Result blocks the worker until the count returns;
                                           ' DirectCast needs the boxed value to be an Integer,
                                           ' and any failure goes to the Catch, leaving that row's
                                           ' count blank.
                                           intCount = DirectCast(MdbCmd.ExecuteScalarAsync.Result, Integer)
                                           'DataGridViewが複数回呼ばれた時に複数回Dispose処理しないと例外が発生
                                           'MSDNにこのフォーラム記事掲載されています。
                                           'https://social.msdn.microsoft.com/Forums/ja-JP/d5a6bc7b-0394-4499-bae9-befa6660e037/2-datagridview?forum=vbgeneralja
                                           MdbCmd.Dispose()

                                           ' The connection is closed and disposed on each pass,
                                           ' so only one database is open at a time.
                                           MdbDB.Close()
                                           MdbDB.Dispose()

                                           ' Invoke runs the write to column 1 on the UI thread,
                                           ' which owns the grid.
                                           Me.Invoke(Sub() gridList.Rows(iRow).Cells(1).Value = intCount)
                                       Catch ex As Exception
                                           ' On failure, the command and connection are disposed,
                                           ' the name is logged, and the loop moves on to the next
                                           ' row.
                                           MdbCmd.Dispose()
                                           MdbDB.Dispose()
                                           Console.WriteLine("Err=" & sName)
                                       End Try

                                   Next

                               End With

                           Catch ex As Exception

                           End Try

                       End Sub)

        ' The wait cursor set before the task stays until every row has been tried.
        Me.Cursor = Cursors.Default
    End Sub

End Class
