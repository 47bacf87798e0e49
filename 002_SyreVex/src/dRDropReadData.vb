' Shows a dialog listing saved data sets and returns the one the user confirms. Load reads the
' data names from a Shift_JIS list file in the data folder, keeps only names whose .mdb exists,
' sorts them and puts the format template row last. Shown then counts the DMData rows of each
' listed .mdb on a background task and writes each count into the grid's second column on the UI
' thread. The OK button checks the chosen .mdb's setting tables against csFldCt, which the caller
' must set beforehand along with csSyori. On success it sets csMdbName and closes with
' DialogResult.OK.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Text
Imports System.IO
Imports basOledb
Imports basXML
Imports basFile
Imports basForm
Imports System.IO.Compression

Public Class dRDropReadData
    ''' <summary>
    ''' Processing mode set by the caller. The values 4 and 5 take the SWDropSetting checks in the
    ''' OK handler, and every other value, including the default 0, takes the SWInOut/SWInOutList
    ''' checks.
    ''' </summary>
    Public Property csSyori As Integer = Nothing
    ''' <summary>
    ''' Set only when the user confirms in the OK handler. It holds the bare data name as shown in
    ''' the grid, without the folder or the .mdb extension.
    ''' </summary>
    Public Property csMdbName As String = Nothing           '書き込むMDBフルパス
    ''' <summary>
    ''' Filled for the caller only on the mode 4/5 path, with all SWDropSetting rows. On the other
    ''' path it is left as Nothing.
    ''' </summary>
    Public Property csTBL As DataTable = Nothing            '書き込む項目名リストDATATBL
    ''' <summary>
    ''' Expected count of setting rows. If the chosen .mdb's checked setting rows differ from it, OK
    ''' is refused.
    ''' </summary>
    Public Property csFldCt As Integer = Nothing            '書き込む項目数

    ''' <summary>
    ''' Used only to report a failure of the form control setup during Load.
    ''' </summary>
    Private sMsg As PD_XML_MSGBOX_TYPE

    '--------------------------------------------------------------------------------
    '   機能:ボタン以外でEnterキーが押されたとき、次のコントロールへフォーカスを移動する
    '     ：Shift+Enterのときは前のコントロールへ移動する
    '   引数:keyData
    '   戻値:処理した場合True
    '---------------------------------------------------------------------------------
    <Security.Permissions.UIPermission(Security.Permissions.SecurityAction.Demand, Window:=Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overloads Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' With a button focused, Enter keeps its normal click behaviour.
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf (keyData And Keys.KeyCode) = Keys.Return AndAlso (keyData And (Keys.Alt Or Keys.Control)) = 0 Then
            ' Enter without Alt or Ctrl moves focus forward, and Shift reverses the direction
            ' because ProcessTabKey gets False. Returning True consumes the key.
            Me.ProcessTabKey(Not ((keyData And Keys.Shift) = Keys.Shift))
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    '---------------------------------------------------------------------------------
    '   機能:初期処理 
    '   引数:none
    '   戻値:none
    '---------------------------------------------------------------------------------
    Private Sub dRDropNewData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'フォント設定
        Me.Font = PD_FONT_POPUP

        'フォームタイトル設定
        Me.Text = (PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)).InnerText

        'フォームの初期化メソッド
        If Not PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing) Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE + "(" + Me.Name + ")")
        End If

        ' Grid width is the row header, the vertical scrollbar and 2, plus each column's width
        ' plus 1. With a 40 header, a 17 scrollbar and columns of 200 and 80, that gives
        ' 40+17+2+201+81 = 341, and the form becomes 371.
        Dim W_MAXWIDTH As Integer = 0                    '表の幅

        'グリッドの列設定
        PF_FORMGRIDSET(Me, Me.Name, gridList, PD_SYSTEM_SETTING.sRunMessageXML, Nothing)

        With gridList
            .ReadOnly = True
            .ScrollBars = ScrollBars.Both
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            'グリッドの列幅
            W_MAXWIDTH = .RowHeadersWidth + SystemInformation.VerticalScrollBarWidth + 2
            For i = 0 To .ColumnCount - 1
                W_MAXWIDTH = W_MAXWIDTH + (.Columns(i).Width + 1)
            Next

            .Width = W_MAXWIDTH 'グリッドの幅
            Me.Width = .Width + 30  'フォームの幅
        End With


        '保存済みデータ一覧作成 -------------------------------------------------------
        Dim strFILE As String = Nothing
        Dim enc As Encoding = Nothing
        Dim fContents, ArrayLine() As String

        ' The list file holds one data name per line. It is read outside the Try below, so a
        ' missing or unreadable file throws out of Load.
        strFILE = PD_SYSTEM_SETTING.sDataFolder + "_MaskList.Ap"
        enc = Encoding.GetEncoding("shift_jis")
        fContents = File.ReadAllText(strFILE, enc)
        ArrayLine = File.ReadAllLines(strFILE, enc)

        Dim cn As OleDbConnection = New OleDbConnection
        Dim cmd As OleDbCommand = New OleDbCommand

        Dim cCount As Integer = 0   'MDBに保存されてある文章数
        Dim gRow As Integer = 0     'グリッドのROW番号
        Dim strSQL As String = "Select Count(AutoNo) as cnt From DMData"

        Try
            'データが入っているグリッドに設定
            With gridList

                ' Each accepted name adds one row with the name in column 0. Column 1 stays empty
                ' until Shown fills in the counts.
                For i = 0 To ArrayLine.Length - 1

                    '書式テンプレートは並び替え後に最後へ追加する
                    If ArrayLine(i) = "_書式テンプレート" Then
                        Continue For
                    End If

                    'MDBが存在しないデータは除外
                    If PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & ArrayLine(i) & ".mdb") = False Then
                        Continue For
                    End If

                    ' A failure on one row is written to the console and the loop goes on with the
                    ' next name.
                    Try
                        .Rows.Add()
                        'データ名
                        gRow = .Rows.Count - 1
                        .Rows(gRow).Cells(0).Value = ArrayLine(i)
                        Console.WriteLine(ArrayLine(i))
                    Catch ex As Exception
                        Console.WriteLine("Err=" & ArrayLine(i))
                    End Try

                Next

                .Focus()

                '並び替えを昇順に指定
                .Sort(.Columns(0), ComponentModel.ListSortDirection.Ascending)

                '書式テンプレートを最後に追加
                If PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & "_書式テンプレート.mdb") = True Then
                    Try
                        .Rows.Add()
                        'データ名
                        gRow = .Rows.Count - 1
                        .Rows(gRow).Cells(0).Value = "_書式テンプレート"
                    Catch ex As Exception
                        Console.WriteLine("Err=_書式テンプレート")
                    End Try
                End If

            End With
        Catch ex As Exception

        End Try

        gridList.Focus()
    End Sub


    ''' <summary>
    ''' キャンセルボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        ' The caller reads DialogResult after the dialog closes, so it is set before Dispose.
        Me.DialogResult = DialogResult.Cancel
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' OKボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        Dim msg As PD_XML_MSGBOX_TYPE = New PD_XML_MSGBOX_TYPE
        Dim mdbName As String           '選択MDBファイル名
        Dim mdbPUF As String            '選択MDBファイルフルパス
        Dim cn1 As OleDbConnection      '選択MDBファイル
        Dim da1 As New OleDbDataAdapter '選択MDBファイル

        '未選択ならメッセージして終了
        If gridList.SelectedRows.Count = 0 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("NameNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            gridList.Focus()
            Exit Sub
        End If

        '選択ＭＤＢデータの取得 ------------------------------
        mdbName = gridList.SelectedRows(0).Cells(0).FormattedValue.ToString
        mdbPUF = PD_SYSTEM_SETTING.sDataFolder & mdbName & ".mdb"
        ' The connection is created unopened and passed to the table checks below.
        cn1 = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & mdbPUF)

        ' 選択データ書式テンプレートは、対象外
        If mdbName = "_書式テンプレート" Then
            Exit Sub
        End If

        '------------------------------------------------------
        '設定テーブルが作成されている ？　No → メッセージ　終了
        '           ↓ Yes
        '選択しているデータのMDBに、設定テーブルの項目設定数と同じフィールドが作成されている ？　No → メッセージ　Focusグリッド
        '           ↓ Yes
        '選択しているデータのMDBに、Save_DWDataが保存されている？　Yes→確認メッセージ　No→元画面
        '                                                                       ↓ Yes
        '                                                                  保存テーブル削除
        '------------------------------------------------------

        '保存データ、設定データの確認
        If csSyori = 4 OrElse csSyori = 5 Then

            'フィールド設定テーブルが作成済みか？
            If PF_TABLEEXISTS("SWDropSetting", 3, cn1, False) = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("DropSettingNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gridList.Focus()
                Exit Sub
            End If

            '読込設定データの作成 ----------------------------------------------------------------------------
            da1 = New OleDbDataAdapter("Select * From SWDropSetting Where FieldCheck=True", cn1)
            csTBL = New DataTable
            da1.Fill(csTBL)

            'フィールド数が同じか？
            If csTBL.Rows.Count <> csFldCt Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("DropFieldCountDiffer"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gridList.Focus()
                csTBL.Dispose()
                da1.Dispose()
                Exit Sub
            End If

            'Save_DWDataテーブルが作成済みか？
            If PF_TABLEEXISTS("Save_DWData", 3, cn1, False) = True Then

                '「いいえ」なら元画面に戻る
                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("KuwakeData"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                    gridList.Focus()
                    Exit Sub
                End If

                ' The connection is opened only when closed, so this works whatever state the
                ' checks above left it in.
                If cn1.State = ConnectionState.Closed Then
                    cn1.Open()
                End If

                ' This drop has no Try, so a failure here propagates out of the handler. Each
                ' later drop sits in its own Try, so a table that is absent is skipped.
                PD_SQLWORK = "Drop Table Save_DWData"
                Dim cmd = New OleDbCommand(PD_SQLWORK, cn1)
                cmd.ExecuteNonQuery()

                Try
                    PD_SQLWORK = "Drop Table Save_DWData"
                    cmd = New OleDbCommand(PD_SQLWORK, cn1)
                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    PD_SQLWORK = "Drop Table Save_MailData"
                    cmd = New OleDbCommand(PD_SQLWORK, cn1)
                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try


                Try
                    PD_SQLWORK = "Drop Table Save_MailDataSort"
                    cmd = New OleDbCommand(PD_SQLWORK, cn1)
                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try


                Try
                    PD_SQLWORK = "Drop Table Save_MailTotal"
                    cmd = New OleDbCommand(PD_SQLWORK, cn1)
                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try


                Try
                    PD_SQLWORK = "Drop Table Save_MailTotalSort"
                    cmd = New OleDbCommand(PD_SQLWORK, cn1)
                    cmd.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                cmd.Dispose()
                cn1.Close()
            End If


            '設定したフィールド項目で読込データの作成
            Dim strFldName As String = Nothing
            For i As Integer = 0 To csTBL.Columns.Count - 1
                If csTBL.Columns.Item(i).ColumnName <> "AutoNo" Then
                    If strFldName <> "" Then
                        strFldName &= ","
                    End If
                    strFldName &= csTBL.Columns.Item(i).ColumnName
                End If
            Next
            ' This reload has no FieldCheck filter, so csTBL ends up holding every SWDropSetting
            ' row without AutoNo for the caller.
            da1 = New OleDbDataAdapter("Select " & strFldName & " From SWDropSetting", cn1)
            csTBL = New DataTable
            da1.Fill(csTBL)
            da1.Dispose()

        Else
            'SWInOutテーブルが作成済みか？
            If PF_TABLEEXISTS("SWInOut", 3, cn1, False) = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("SettingNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gridList.Focus()
                Exit Sub
            End If

            'デフォルトライン選択されている読込データの作成 ----------------------------------------------------------------------------
            da1 = New OleDbDataAdapter("Select * From SWInOut Where DefaultCheck=True", cn1)
            csTBL = New DataTable
            da1.Fill(csTBL)

            'デフォルトが選択されていないなら
            If csTBL.Rows.Count = 0 Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("SettingNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gridList.Focus()
                csTBL.Dispose()
                csTBL = Nothing
                cn1.Close()
                Exit Sub
            End If

            'ライン設定項目で読込データの作成
            da1 = New OleDbDataAdapter("Select * From SWInOutList Where MenuRet = ? And InOutNo = ?", cn1)
            da1.SelectCommand.Parameters.AddWithValue("@MenuRet", csTBL.Rows(0)("MenuRet").ToString)
            da1.SelectCommand.Parameters.AddWithValue("@InOutNo", csTBL.Rows(0)("InOutNo"))
            csTBL = New DataTable
            da1.Fill(csTBL)

            'フィールド数が同じか？
            If csTBL.Rows.Count <> csFldCt Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("SettingFieldCountDiffer"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gridList.Focus()
                csTBL.Dispose()
                da1.Dispose()
                Exit Sub
            End If

            ' On this path csTBL is released and left as Nothing, so the caller gets no table.
            csTBL.Dispose()
            csTBL = Nothing
            da1.Dispose()
        End If

        ' The connection is closed before the confirmation prompt, whichever branch ran.
        cn1.Close()

        '確認メッセージ
        msg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '確認メッセージでNoなら元画面に戻る
        Select Case MsgBox(msg.sMSGTEXT.Replace("_NAME_", mdbName), msg.sMSGSTYLE, msg.sMSGTITLE)
            Case MsgBoxResult.No
                gridList.Focus()
            Case MsgBoxResult.Cancel
                Me.DialogResult = DialogResult.Cancel
                Me.Dispose()
            Case Else
                csMdbName = mdbName
                Me.DialogResult = DialogResult.OK
                Me.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' Runs after Load has filled the grid, so the row order is final. The row counts are fetched
    ''' off the UI thread so the dialog stays responsive.
    ''' </summary>
    Private Async Sub dRDropReadData_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim tsk As Task

        Dim dataNames As New List(Of String)
        For Each r As DataGridViewRow In gridList.Rows
            ' Names are copied on the UI thread because the worker must not read the grid. Index i
            ' in the list therefore matches grid row i, including the template row.
            dataNames.Add(r.Cells(0).FormattedValue.ToString)
        Next

        ' Task を使用して、コントロールが応答する ---------------------------------------------------------------
        tsk = Task.Run(
            Sub()
                Dim cn As OleDbConnection = New OleDbConnection
                Dim cmd As OleDbCommand = New OleDbCommand

                Dim cCount As Integer = 0   'MDBに保存されてある文章数
                Dim gCount As Integer = 0   'グリッドに表示される数
                Dim strSQL As String = "Select Count(AutoNo) as cnt From DMData"
                'グリッドに入っているデータのMDB件数をセット
                Try
                    With Me.gridList
                        For i = 0 To dataNames.Count - 1
                            Try
                                cn = New OleDbConnection
                                ' Each data name opens its own .mdb in the data folder to count
                                ' its DMData rows.
                                cn.ConnectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & dataNames(i) & ".mdb"

                                cn.Open()

                                cmd = New OleDbCommand()
                                cmd.Connection = cn
                                cmd.CommandText = strSQL
                                ' Waiting on Result blocks only the worker thread. The scalar
                                ' count is converted to Integer.
                                cCount = CInt(cmd.ExecuteScalarAsync.Result)
                                cmd.Dispose()

                                cn.Close()
                                cn.Dispose()
                                ' Copies the loop values into locals so each queued UI update
                                ' writes its own row and count.
                                Dim rowNo As Integer = i
                                Dim rowCount As Integer = cCount
                                ' Invoke runs the cell update on the UI thread and waits for it to
                                ' finish.
                                Me.Invoke(Sub() Me.gridList.Rows(rowNo).Cells(1).Value = rowCount)
                            Catch ex As Exception
                                ' If a file cannot be opened or queried, its count cell stays
                                ' empty and the next file is tried.
                                Console.WriteLine("Err=" & dataNames(i))
                            Finally
                                ' Disposes the command and connection even when an exception
                                ' skipped the disposal in the Try block.
                                cmd.Dispose()
                                cn.Dispose()
                            End Try
                        Next
                    End With
                Catch ex As Exception

                End Try
            End Sub)

        ' 使用中の Task が終わるまで、コントロールは応答する ----------------------------------------------------
        Await tsk

        ' Await resumes on the UI thread, so the cursor is reset there once every count is done.
        Me.Cursor = Cursors.Default
    End Sub

End Class
