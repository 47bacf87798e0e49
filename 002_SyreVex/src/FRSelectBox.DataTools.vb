' Menu-command handlers for the record-selection form: each opens a dialog and, on OK, queries the
' OleDb databases and rebinds the grid or hands off to another form. Shared state lives in
' BasConst: sSelectString holds the current Where condition, PD_DATATABLE_DATA is the table the
' grid shows, and PD_SQLWORK is a scratch SQL buffer overwritten by each step. Duplicate search
' records each condition in WSELECTSTRING and switches the menus between output and input modes by
' whether rows were found. Sorting reloads PD_DATATABLE_DATA from the table chosen by sMenuRet,
' and numbering reads a counter row, runs the progress dialog and writes the advanced counter
' back.
Imports System.Data.OleDb

Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 重複検索
    ''' </summary>
    Private Sub RET_DUPLICATESEARCH()
        ' The dialog returns both the Where condition (customSQL) and the sort column (customFLD);
        ' nothing below runs unless it closes with OK.
        Using DR As New dRDaburi
        ' 重複検索ダイアログの表示
        If System.Windows.Forms.DialogResult.OK = DR.ShowDialog() Then
            '選択データの作成
            BasConst.PD_SYORI.sSelectString = DR.customSQL
            ' cnt becomes the SELECT_ID for this condition: 1 on an empty table, otherwise the
            ' current maximum, plus one when sSelectOperator is non-empty (an added condition).
            Dim cnt As Integer = 0
            BasConst.PD_SQLWORK = "Select Count(SELECT_ID) From WSELECTSTRING"
            If "0" = basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 1, False) Then
                cnt = 1
            Else
                BasConst.PD_SQLWORK = "Select Max(SELECT_ID) From WSELECTSTRING"
                cnt = CInt(basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 1, False))
                ' Example: with Max(SELECT_ID) = 3, an empty operator reuses ID 3 (deleted and
                ' rewritten below), while a non-empty one appends ID 4.
                If "" <> BasConst.PD_SYORI.sSelectOperator Then
                    cnt += 1
                End If
            End If
            '追加ボタンでない(真の重複検索)場合は選択データを削除する
            If "" = BasConst.PD_SYORI.sSelectOperator Then
                ' Deleting first lets the Insert below reuse the same ID, so a plain search
                ' replaces the latest stored condition instead of stacking a new one.
                BasConst.PD_SQLWORK = "Delete From WSELECTSTRING Where SELECT_ID=" & cnt.ToString
                basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 1, False)
            End If
            '選択データを追加する
            BasConst.PD_SQLWORK = "INSERT INTO WSELECTSTRING (SELECT_ID,SELECT_STRING) "
            ' Double quotes inside the condition are doubled so it can sit inside the
            ' double-quoted SQL literal.
            BasConst.PD_SQLWORK += "Values(" & cnt & ",""" & Replace(BasConst.PD_SYORI.sSelectString, """", """""") & """)"
            basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 1, False)
            '検索結果の表示
            Cursor = Cursors.WaitCursor
            BasConst.PD_SQLWORK = "SELECT * FROM DMData"
            If "" <> BasConst.PD_SYORI.sSelectString Then
                BasConst.PD_SQLWORK += " Where " & BasConst.PD_SYORI.sSelectString
            End If
            ' D_No follows the chosen column as a tie-breaker, so rows with equal sort values keep
            ' a stable order.
            BasConst.PD_SQLWORK += " Order By " & DR.customFLD & ", D_No"
            ' For MS0201 the DMData query just built is left in PD_SQLWORK and the table is not
            ' filled here.
            If BasConst.PD_SYORI.sMenuRet = "MS0201" Then
                ' 一括発行 shows its work set: the records go into DWData with their work numbers (W_No), as a
                ' selection puts them there.
                SDATASELECT()
            Else
                BasConst.PD_DATATABLE_DATA = New DataTable
                BasConst.PD_adapter_WORK = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                BasConst.PD_adapter_WORK.Fill(BasConst.PD_DATATABLE_DATA)
            End If
            Dim cnt検索回数 As Integer
            ' The grid is rebound to whatever PD_DATATABLE_DATA now holds, so both branches above
            ' must leave it filled.
            With CType(Controls(CDGV), CS_DATAGRIDVIEW)
                .DataSource = BasConst.PD_DATATABLE_DATA
                For cntField As Integer = 0 To .ColumnCount - 1
                    If "Print_Date" = .Columns(cntField).DataPropertyName Then
                        .Columns(cntField).Visible = False        ' フィールドが"Print_Date"なら、非表示にする
                    End If
                Next
            End With
            Cursor = Cursors.Default
            '件数・回数の表示
            cnt検索回数 = 0
            BasConst.PD_SQLWORK = "Select Max([SELECT_ID]) As IDMAX From WSELECTSTRING"
            ' The status line shows the row count and the highest SELECT_ID, which serves as the
            ' number of stored selection rounds.
            cnt検索回数 = CInt(basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 1, False))
            BasForm.PS_SETSTATUS(0, "選択数 = " & BasConst.PD_DATATABLE_DATA.Rows.Count & "件　　選択回数(" & cnt検索回数 & ")")
            '初期化
            BasConst.PD_SYORI.sSelectOperator = ""
            ' With rows found the menus switch to output mode; with none they switch to input
            ' mode.
            If 0 < BasConst.PD_DATATABLE_DATA.Rows.Count Then
                '出力モードに切替
                For Each MIX As ToolStripMenuItem In FMMain.FncMenu.Items
                    MIX.Enabled = True
                    ' In output mode every dropdown item except DataInput and DuplicateSearch is
                    ' enabled.
                    For cntSub As Integer = 0 To MIX.DropDownItems.Count - 1
                        Select Case MIX.DropDownItems(cntSub).Name
                            Case "DataInput", "DuplicateSearch"
                                MIX.DropDownItems(cntSub).Enabled = False
                            Case Else
                                MIX.DropDownItems(cntSub).Enabled = True
                        End Select
                    Next
                Next
                Call CType(Controls(CDGV), CS_DATAGRIDVIEW).Focus()
            Else
                '入力モードに切替
                For Each MIX As ToolStripMenuItem In FMMain.FncMenu.Items
                    Select Case MIX.Name
                        Case "Close", "ConditionRec", "Other"
                            MIX.Enabled = True
                        Case Else
                            MIX.Enabled = False
                    End Select
                    MIX.Enabled = True
                    ' In input mode only DataInput, DuplicateSearch and NumberEdit stay enabled
                    ' among the dropdown items.
                    For cntSub As Integer = 0 To MIX.DropDownItems.Count - 1
                        Select Case MIX.DropDownItems(cntSub).Name
                            Case "DataInput", "DuplicateSearch", "NumberEdit"
                                MIX.DropDownItems(cntSub).Enabled = True
                            Case Else
                                MIX.DropDownItems(cntSub).Enabled = False
                        End Select
                    Next
                Next
                Call CType(Controls(CDGV), CS_DATAGRIDVIEW).Focus()
            End If
        End If
        End Using
    End Sub
    ''' <summary>
    ''' データクリーンアップ
    ''' </summary>
    Private Sub RET_DATACLEAN()
        Dim CustomDr As New DrDataClean
        If System.Windows.Forms.DialogResult.OK = CustomDr.ShowDialog() Then
            Dim CustomSt As New DrDataCleanResult
            CustomSt.PpStrSQL = CustomDr.customSQL
            With dgvSelect
                'プロパティ設定
                CustomSt.CustomSize = New Size(.ClientSize.Width - .RowHeadersWidth, .ClientSize.Height - (4 * .ColumnHeadersHeight))
                ' Its top is pushed below the menu strip, the column header and one row height;
                ' this reads dgvSelect.CurrentCell, so a current cell must exist.
                CustomSt.CustomLocation = New Point(.Left + .RowHeadersWidth, FMMain.FncMenu.Height + .Top + .ColumnHeadersHeight + .CurrentCell.Size.Height)
            End With
            ' The dialog result is not acted on; only showing the dialog matters.
            If System.Windows.Forms.DialogResult.OK = CustomSt.ShowDialog Then

            End If
            CustomSt.Dispose()
        End If
        CustomDr.Dispose()
    End Sub
    ''' <summary>
    ''' 原反カード
    ''' </summary>
    Private Sub RET_CARD()

        '選択行をポイント
        BasConst.PD_SYORI.sCurrentRow = CType(Controls(CDGV), CS_DATAGRIDVIEW).CurrentRow.Index
        ' The current row index is kept in both sCurrentRow and sGridRow before the form is
        ' hidden.
        BasConst.PD_SYORI.sGridRow = BasConst.PD_SYORI.sCurrentRow
        'カードテーブルの作成

        BasConst.PD_DATATABLE_WORK = New DataTable
        ' The card works on a copy, so edits to PD_DATATABLE_WORK leave the grid's table as it is.
        BasConst.PD_DATATABLE_WORK = BasConst.PD_DATATABLE_DATA.Copy

        ' 選択行のカレントセルを変更
        With CType(Controls(CDGV), CS_DATAGRIDVIEW)
            ' The current cell is moved to the D_No column of the same row, keeping the row
            ' selected.
            .CurrentCell = .Rows(.CurrentRow.Index).Cells("D_No")
        End With
        '原反カードの表示
        Text = "CardOpen"
        ' The form hides itself and passes itself to the card through CustomForm; the card is
        ' shown modelessly, so this method returns at once.
        Call Hide()
        Dim CS = New FRCard()
        CS.CustomForm = Me
        CS.Show()

    End Sub
    ''' <summary>
    ''' データ出力
    ''' </summary>
    Private Sub RET_DATAOUTPUT()
        Dim Kuwake As Boolean = False
        ' Kuwake becomes True as soon as a KuwakeNo or PrintNo column is found: other columns hit
        ' Continue For, and a match reaches Exit For.
        For cnt As Integer = 0 To dgvSelect.ColumnCount - 1
            Select Case dgvSelect.Columns(cnt).DataPropertyName
                Case "KuwakeNo", "PrintNo"
                    Kuwake = True
                Case Else
                    Continue For
            End Select
            Exit For
        Next
        Dim drw As New Drdatareadwrite
        With drw
            .CustomOwnerForm = Me
            ' False selects output in the shared read/write dialog; RET_DATAINPUT passes True.
            .CustomInOut = False
            .CustomKuwake = Kuwake
            .ShowDialog()
        End With
        drw.Dispose()
    End Sub
    ''' <summary>
    ''' データ入力
    ''' </summary>
    Private Sub RET_DATAINPUT()
        Dim drw As New Drdatareadwrite
        With drw
            .CustomOwnerForm = Me
            .CustomInOut = True
            .ShowDialog()
        End With
        drw.Dispose()
        ' Menus and function states are refreshed after input whatever the dialog returned, since
        ' the data may have changed.
        Call RET_MENUSTRIPSET()
        Call SFuncEnabled()
    End Sub
    ''' <summary>
    ''' 採番
    ''' </summary>
    Private Sub RET_NUMBERING()
        Using drn As New dRNumbering
        If DialogResult.OK = drn.ShowDialog(Me) Then
            Dim Field As String = ""
            ' The chosen field name is mapped to its column name "F" plus the three-digit F_No,
            ' e.g. F_No 7 gives "F007"; with duplicate names the last match wins.
            For cnt As Integer = 0 To BasConst.PD_DATATABLE_MASKBAS.Rows.Count - 1
                If drn.customField = BasConst.PD_DATATABLE_MASKBAS.Rows(cnt).Item("F_Name").ToString Then
                    Field = "F" & CInt(BasConst.PD_DATATABLE_MASKBAS.Rows(cnt).Item("F_No")).ToString("000")
                End If
            Next
            ' A field not found in the mask table ends numbering without touching data.
            If "" = Field Then
                Exit Sub
            End If
            Dim StartWork As Integer = 0
            Dim MinWork As Integer = 0
            Dim MaxWork As Integer = 0
            Dim Result As Byte = 0
            Dim StrSQL As String = ""

            Dim DT As New DataTable
            Dim DA As New OleDbDataAdapter
            ' The first four characters of the selection pick the counter source; the text from
            ' index 6 on is the counter number placed in the SQL.
            Select Case drn.customSelect.Substring(0, 4)
                Case "システム"
                    StrSQL = "Select * From SHFdCnt Where FdNo=" & drn.customSelect.Substring(6)
                    DA = New OleDbDataAdapter(StrSQL, BasConst.PDCONNECTION_HOJYO)
                    DA.Fill(DT)
                    ' If no counter row exists, start, min and max stay 0 but Result is still set,
                    ' so the counter row is still updated on completion.
                    If DT.Rows.Count > 0 Then
                        StartWork = CInt(DT.Rows(0).Item("FdCnt").ToString)
                        MinWork = CInt(DT.Rows(0).Item("FdMin").ToString)
                        MaxWork = CInt(DT.Rows(0).Item("FdMax").ToString)
                    End If
                    Result = 1
                Case "データ別"
                    StrSQL = "Select * From SMDtCnt Where DtNo=" & drn.customSelect.Substring(6)
                    DA = New OleDbDataAdapter(StrSQL, BasConst.PD_connection_DATA)
                    DA.Fill(DT)
                    If DT.Rows.Count > 0 Then
                        StartWork = CInt(DT.Rows(0).Item("DtCnt").ToString)
                        MinWork = CInt(DT.Rows(0).Item("DtMin").ToString)
                        MaxWork = CInt(DT.Rows(0).Item("DtMax").ToString)
                    End If
                    Result = 2
                ' A user-given start uses no counter table: min and max stay 0 (no wrap), and
                ' Result 0 writes nothing back.
                Case "初期値指"
                    StartWork = drn.customStart
                    Result = 0
                Case Else
                    Exit Sub
            End Select

            Dim drp As New dRProgres
            With drp
                .CustomOwnerForm = Me
                .CustomSyori = "Numbering"
                .NumberField = Field
                .NumberSelect = Result
                .NumberStart = StartWork
                .NumberMin = MinWork
                .NumberMax = MaxWork
                .ShowDialog(Me)
                Try
                    If .CustomSet = clsdRProgres.CustomSet.Complete Then
                        ' NumberStart is read back after the dialog as the next free value.
                        StartWork = CInt(.NumberStart)
                        '更新後の開始値が最大値より大きいとき、最小値側からループするように調整
                        If MaxWork > 0 Then     '0は無制限
                            If StartWork > MaxWork Then
                                ' Wraps an overflow back from the minimum, once: Min 1, Max 100
                                ' and next value 103 give 103 - 100 + 1 - 1 = 3; 101 gives 1.
                                StartWork = StartWork - MaxWork + MinWork - 1
                            End If
                        End If
                        Select Case Result
                            Case 1
                                StrSQL = "Update SHFdCnt Set FdCnt=" & StartWork & " Where FdNo=" & drn.customSelect.Substring(6)
                                ' The counter is written back to the table it was read from; the
                                ' index argument differs between the two tables (2 here, 0 below).
                                Call basOledb.PF_EXECUTENONQUERY(StrSQL, 2, False)
                            Case 2
                                StrSQL = "Update SMDtCnt Set DtCnt=" & StartWork & " Where DtNo=" & drn.customSelect.Substring(6)
                                Call basOledb.PF_EXECUTENONQUERY(StrSQL, 0, False)
                        End Select
                        ' The completion message text comes from the run-message XML, keyed by
                        ' form, menu item and message.
                        Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name _
                            , "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Other"), "DropDownItem" & basXML.PF_XMLSTRING_INDEX("Numbering") _
                            , "MsgBox" & basXML.PF_XMLSTRING_INDEX("Complet"), Nothing, Nothing, Nothing, Nothing, Nothing)
                    End If
                Catch ex As Exception
                    MsgBox(Err.Description)
                End Try
            End With
            drp.Dispose()
        End If
        End Using
    End Sub
    ''' <summary>
    ''' ソートへの対応
    ''' </summary>
    Private Sub RET_ORDERBY()
        Using drb As New dROrderby
        ' The dialog starts from the current sort so the user edits it instead of rebuilding it.
        drb.customOrderby = SODERBY
        If DialogResult.OK = drb.ShowDialog(Me) Then
            SODERBY = drb.customOrderby
            Call SOrderByDsp()
            ' Nothing compared with a String counts as an empty string, so a cleared sort stops
            ' here after the display is updated but before any reload.
            If Nothing = SODERBY Then
                Exit Sub
            End If
            Dim WorkStr As String = ""
            Select Case BasConst.PD_SYORI.sMenuRet
                Case "MS0201"
                    BasConst.PD_DATATABLE_DATA = New DataTable
                    ' SODERBY is joined straight to the tie-break column, so the SQL is only valid
                    ' if it already ends with a comma separator, e.g. "F001, " gives "Order By
                    ' F001, D_No".
                    BasConst.PD_SQLWORK = "Select * From DWData Order By " & SODERBY & "D_No"
                    BasConst.PD_adapter_WORK = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_WORK)
                    BasConst.PD_adapter_WORK.Fill(BasConst.PD_DATATABLE_DATA)
                ' MS0301 reloads DHData with the current condition and W_No as the tie-breaker;
                ' MS0401 does the same on DMData with D_No.
                Case "MS0301"
                    BasConst.PD_SQLWORK = "SELECT * FROM DHData"
                    If "" <> BasConst.PD_SYORI.sSelectString Then
                        BasConst.PD_SQLWORK += " Where " & BasConst.PD_SYORI.sSelectString
                    End If
                    BasConst.PD_SQLWORK += " Order By " & SODERBY & "W_No"
                    BasConst.PD_DATATABLE_DATA = New DataTable
                    BasConst.PD_adapter_WORK = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                    BasConst.PD_adapter_WORK.Fill(BasConst.PD_DATATABLE_DATA)
                Case "MS0401"
                    BasConst.PD_SQLWORK = "SELECT * FROM DMData"
                    If "" <> BasConst.PD_SYORI.sSelectString Then
                        BasConst.PD_SQLWORK += " Where " & BasConst.PD_SYORI.sSelectString
                    End If
                    BasConst.PD_SQLWORK += " Order By " & SODERBY & "D_No"
                    BasConst.PD_DATATABLE_DATA = New DataTable
                    BasConst.PD_adapter_WORK = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                    BasConst.PD_adapter_WORK.Fill(BasConst.PD_DATATABLE_DATA)
            End Select
            ' For any other sMenuRet no reload happens and the grid is rebound to the existing
            ' table.
            With CType(Controls(CDGV), CS_DATAGRIDVIEW)
                .DataSource = BasConst.PD_DATATABLE_DATA
                For cntField As Integer = 0 To .ColumnCount - 1
                    If "Print_Date" = .Columns(cntField).DataPropertyName Then
                        .Columns(cntField).Visible = False        ' フィールドが"Print_Date"なら、非表示にする
                    End If
                Next
            End With
            Cursor = Cursors.Default
        End If
        End Using
    End Sub
End Class
