Option Explicit On
Imports System.Data.OleDb
Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the dRSelectOR dialog and, on OK, merges its condition into PD_SYORI.sSelectString,
    ''' records the result in WSELECTSTRING, reloads PD_DATATABLE_DATA for the current menu, rebinds
    ''' the grid, clears the condition controls and sets which menu items are enabled from the row
    ''' count.
    ''' </summary>
    Private Sub RET_ORSEARCH()      'OR追加
        Dim FR As New dRSelectOR
        If FR.ShowDialog() = DialogResult.OK Then
            Dim HSQLF As String = ""
            Dim LTbl As String = ""

            ' "MS0301" takes its line-level conditions from DHDataLines and every other menu from
            ' DMDataLines. When customLin is set, the condition is wrapped as a D_No subquery on
            ' that table, so it picks whole records whose lines match.
            Select Case PD_SYORI.sMenuRet
                Case "MS0301"
                    LTbl = "DHDataLines"
                Case Else
                    LTbl = "DMDataLines"
            End Select

            ' With an operator, the earlier string is bracketed and joined, so "A=1" plus "Or" and
            ' "B=2" gives "(A=1) Or B=2". With no operator, the new condition replaces the old
            ' one.
            If PD_SYORI.sSelectOperator <> "" Then
                If PD_SYORI.sSelectString <> "" Then
                    PD_SYORI.sSelectString = "(" & PD_SYORI.sSelectString & ") " & PD_SYORI.sSelectOperator & " "
                End If
                If FR.customLin Then
                    PD_SYORI.sSelectString = PD_SYORI.sSelectString & "D_No In (Select D_No From " & LTbl & " Where (" & FR.customSQL & "))"
                Else
                    PD_SYORI.sSelectString = PD_SYORI.sSelectString & FR.customSQL
                End If
            Else
                If FR.customLin Then
                    PD_SYORI.sSelectString = "D_No In (Select D_No From " & LTbl & " Where (" & FR.customSQL & "))"
                Else
                    PD_SYORI.sSelectString = FR.customSQL
                End If
            End If

            ' An empty table starts at 1. Otherwise a combined search takes max+1, and a fresh
            ' search reuses the max. For example, with max 3, "Or" inserts row 4, while an empty
            ' operator deletes row 3 and writes it again.
            Dim SELID As Integer = 0
            PD_SQLWORK = "Select Count(SELECT_ID) From WSELECTSTRING"
            If PF_EXECUTESCALAR(PD_SQLWORK, 1) = "0" Then
                SELID = 1
            Else
                PD_SQLWORK = "Select Max(SELECT_ID) From WSELECTSTRING"
                SELID = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 1))
                If PD_SYORI.sSelectOperator <> "" Then
                    SELID = SELID + 1
                End If
            End If
            If PD_SYORI.sSelectOperator = "" Then
                PD_SQLWORK = "Delete From WSELECTSTRING Where SELECT_ID=" & SELID
                PF_EXECUTENONQUERY(PD_SQLWORK, 1)
            End If

            PD_SQLWORK = "INSERT INTO WSELECTSTRING (SELECT_ID,SELECT_STRING) "
            ' Double quotes inside the string are doubled so it stays one double-quoted literal.
            PD_SQLWORK = PD_SQLWORK & "Values(" & SELID & ",""" & PD_SYORI.sSelectString.Replace("""", """""") & """)"
            PF_EXECUTENONQUERY(PD_SQLWORK, 1)

            Me.Cursor = Cursors.WaitCursor

            Select Case PD_SYORI.sMenuRet
                Case "MS0201"   '一括修正
                    ' Errors while clearing the work tables are ignored, so the insert below still
                    ' runs.
                    Try
                        PD_SQLWORK = "Delete From DWData"
                        PF_EXECUTENONQUERY(PD_SQLWORK, 1)
                        If PF_TABLEEXISTS("DWDataLines", 1) Then
                            PD_SQLWORK = "Delete From DWDataLines"
                            PF_EXECUTENONQUERY(PD_SQLWORK, 1)
                        End If
                    Catch exx As Exception
                    End Try

                    HSQLF = "D_No," & PD_MASKLIST_CARD
                    ' The In clause names the work .mdb as the target, so the rows are copied from
                    ' DMData into the work DWData in one statement. The caller's condition follows
                    ' Where unbracketed.
                    PD_SQLWORK = "INSERT INTO DWData (" & HSQLF & ") In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' "
                    PD_SQLWORK = PD_SQLWORK & " SELECT " & HSQLF & " FROM DMData Where "
                    PD_SQLWORK = PD_SQLWORK & " " & PD_SYORI.sSelectString & " "
                    PD_SQLWORK = PD_SQLWORK & " Order By D_No"

                    PF_EXECUTENONQUERY(PD_SQLWORK, 0)

                    'DWData,DWDataのWNO設定
                    Dim LMINNO As Integer = 1
                    ' New rows still have a Null W_No. The smallest AutoNo and the count of these
                    ' rows default to 1 when Min or Count returns an empty string.
                    If "" <> PF_EXECUTESCALAR("Select Min(AutoNo) As MinNo From DWData Where W_No Is Null", 1) Then
                        LMINNO = CInt(PF_EXECUTESCALAR("Select Min(AutoNo) As MinNo From DWData Where W_No Is Null", 1))
                    End If
                    Dim LCOUNT As Integer = 1
                    If "" <> PF_EXECUTESCALAR("Select Count(AutoNo) As CntNo From DWData Where W_No Is Null", 1) Then
                        LCOUNT = CInt(PF_EXECUTESCALAR("Select Count(AutoNo) As CntNo From DWData Where W_No Is Null", 1))
                    End If
                    ' The stored counter moves forward by the number of new rows, and every DWData
                    ' row gets W_No = AutoNo shifted by (counter - min AutoNo). For example, a
                    ' counter of 50 and AutoNo 1..3 give W_No 50..52, and the counter is saved as
                    ' 53.
                    Dim LWCOUNT As Integer = CInt(PF_EXECUTESCALAR("Select WorkNo_Count From SSSetting", 0))
                    PD_SQLWORK = "Update SSSetting Set WorkNo_Count = " & LWCOUNT + LCOUNT
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0)
                    PD_SQLWORK = "Update DWData Set W_No = AutoNo"
                    If LMINNO <> LWCOUNT Then
                        If LWCOUNT > LMINNO Then
                            PD_SQLWORK = PD_SQLWORK & "+" & LWCOUNT - LMINNO
                        Else
                            PD_SQLWORK = PD_SQLWORK & "-" & LMINNO - LWCOUNT
                        End If
                    End If
                    PF_EXECUTENONQUERY(PD_SQLWORK, 1)

                    ' Line rows are copied by joining DWData to DMDataLines in the data .mdb
                    ' through its bracketed path, so each line carries its record's new W_No.
                    If PD_SYSTEM_SETTING.sLinesCheck Then   'Linesがある場合
                        HSQLF = PD_MASKLIST_LINE

                        PD_SQLWORK = "INSERT INTO DWDataLines ( W_No,D_No,L_No," & HSQLF & ") "
                        PD_SQLWORK = PD_SQLWORK & "SELECT W_No,DWData.D_NO,L_No," & HSQLF & " FROM DWData INNER JOIN [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].[DMDataLines] ON DWData.D_No = DMDataLines.D_No;"
                        PF_EXECUTENONQUERY(PD_SQLWORK, 1)
                    End If
                    ' The grid is filled from the work copy, ordered by D_No.
                    PD_DATATABLE_DATA = New DataTable
                    'Select Section
                    PD_SQLWORK = "Select * From DWData Order By D_No"
                    PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                    PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

                ' This menu and "MS0401" query the data database directly. For any other menu
                ' value, PD_DATATABLE_DATA keeps its previous table.
                Case "MS0301"   'ヘッダー情報
                    PD_SQLWORK = "SELECT * FROM DHData"
                    PD_SQLWORK = PD_SQLWORK & " Where " & PD_SYORI.sSelectString
                    PD_SQLWORK = PD_SQLWORK & " Order By D_No" 'Defaultはデータ
                    PD_DATATABLE_DATA = New DataTable
                    PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    PD_adapter_WORK.Fill(PD_DATATABLE_DATA)
                Case "MS0401"   'Lines情報
                    PD_SQLWORK = "SELECT * FROM DMData"
                    PD_SQLWORK = PD_SQLWORK & " Where " & PD_SYORI.sSelectString
                    PD_SQLWORK = PD_SQLWORK & " Order By D_No" 'Defaultはデータ
                    PD_DATATABLE_DATA = New DataTable
                    PD_adapter_WORK = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    PD_adapter_WORK.Fill(PD_DATATABLE_DATA)
            End Select

            ' Print_Date stays bound to the grid but is hidden.
            Dim dgv As CS_DATAGRIDVIEW = Me.Controls(CDGV)
            dgv.DataSource = PD_DATATABLE_DATA

            For i As Integer = 0 To dgv.ColumnCount - 1
                If "Print_Date" = dgv.Columns(i).DataPropertyName Then
                    dgv.Columns(i).Visible = False
                End If
            Next
            dgv = Nothing

            Me.Cursor = Cursors.Default

            PS_SETSTATUS(0, "選択数 = " & PD_DATATABLE_DATA.Rows.Count & "件　　ＯＲ選択")

            ' The operator is cleared so the next search replaces the condition unless an operator
            ' is chosen again.
            PD_SYORI.sSelectOperator = ""

            ' Row 1 goes back to its first field and stays enabled. Rows 2 to 10 are cleared and
            ' disabled. An error on one row is shown, and the loop goes on.
            For ii As Integer = 1 To 10 'comboField1 ～ 10,textWhere1 ～ 10,comboWhere1 ～ 10
                Try
                    If ii = 1 Then
                        CType(Me.Controls("comboField" & ii), ComboBox).SelectedIndex = 0
                        CType(Me.Controls("comboField" & ii), ComboBox).Enabled = True
                        CType(Me.Controls("textWhere" & ii), TextBox).Text = ""
                        CType(Me.Controls("textWhere" & ii), TextBox).Enabled = False
                        CType(Me.Controls("comboWhere" & ii), ComboBox).Text = ""
                        CType(Me.Controls("comboWhere" & ii), ComboBox).Enabled = False
                    Else
                        CType(Me.Controls("comboField" & ii), ComboBox).Text = ""
                        CType(Me.Controls("comboField" & ii), ComboBox).Enabled = False
                        CType(Me.Controls("textWhere" & ii), TextBox).Text = ""
                        CType(Me.Controls("textWhere" & ii), TextBox).Enabled = False
                        CType(Me.Controls("comboWhere" & ii), ComboBox).Text = ""
                        CType(Me.Controls("comboWhere" & ii), ComboBox).Enabled = False
                    End If
                Catch ex As Exception
                    MsgBox(Err.Description)
                End Try
            Next

            ' When rows are found, every top item except Select and Release is enabled, along with
            ' all drop-down items. When none are found, only Close, ConditionRec and Other stay
            ' enabled, and among drop-down items only DataInput.
            If 0 < PD_DATATABLE_DATA.Rows.Count Then
                For Each menuItemx1 As ToolStripMenuItem In FMMain.FncMenu.Items
                    Select Case menuItemx1.Name
                        Case "Select", "Release"
                            menuItemx1.Enabled = False
                        Case Else
                            menuItemx1.Enabled = True
                    End Select
                    For ii As Integer = 0 To menuItemx1.DropDownItems.Count - 1
                        menuItemx1.DropDownItems(ii).Enabled = True
                    Next
                Next

                CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).Focus()       'フォーカスセット
            Else
                For Each menuItemx1 As ToolStripMenuItem In FMMain.FncMenu.Items
                    Select Case menuItemx1.Name
                        Case "Close", "ConditionRec", "Other"
                            menuItemx1.Enabled = True
                        Case Else
                            menuItemx1.Enabled = False
                    End Select
                    For ii As Integer = 0 To menuItemx1.DropDownItems.Count - 1
                        If menuItemx1.DropDownItems(ii).Name = "DataInput" Then
                            menuItemx1.DropDownItems(ii).Enabled = True
                        Else
                            menuItemx1.DropDownItems(ii).Enabled = False
                        End If
                    Next
                Next

                CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).Focus()       'フォーカスセット

            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the grid layout for the current menu in SMGridLayout. A header-height row goes in as
    ''' ColumnID -1, then one row per column with its width, its visibility and the first data row's
    ''' height.
    ''' </summary>
    Private Sub RET_LAYOUTSAVE()
        ' An empty grid is skipped, since the column rows read Rows(0).Height.
        If CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).Rows.Count = 0 Then Exit Sub
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
            "Function" & PF_XMLSTRING_INDEX(SMENU),
            "Item" & PF_XMLSTRING_INDEX("Other"),
            "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"),
            "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub

        'レイアウトテーブルの存在を保証します。
        PS_GRIDLAYOUT_TABLE()

        ' Earlier rows for this menu are removed first, so a save replaces the old layout and
        ' never adds to it.
        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
        PF_EXECUTENONQUERY(PD_SQLWORK, 0)

        Dim DGV As CS_DATAGRIDVIEW = Me.Controls(CDGV)

        'トランザクションのイメージ
        If PD_connection_DATA.State = ConnectionState.Closed Then
            PD_connection_DATA.Open()
        End If
        Try
            '高さをデータベースに書き込む
            PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
            PD_SQLWORK = PD_SQLWORK & "VALUES ('" & PD_SYORI.sMenuRet & "',-1,'HeaderHeight'," & DGV.ColumnHeadersHeight & ",0,0)"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)

            '各列をデータベースに書き込む
            For ii As Integer = 0 To DGV.Columns.Count - 1
                '列毎にデータベースに書き込むSQLを動的に作成し、実行する
                PD_SQLWORK = "INSERT INTO SMGridLayout (MenuRet,ColumnID,ColumnName,RowHeight,ColumnWidth,ColumnVew) "
                ' Visible is concatenated as True or False, which the SQL reads as a boolean
                ' literal.
                PD_SQLWORK = PD_SQLWORK & "VALUES ('" & PD_SYORI.sMenuRet & "'," & ii & ",'" & DGV.Columns(ii).Name & "'," & DGV.Rows(0).Height & "," & DGV.Columns(ii).Width & "," & DGV.Columns(ii).Visible & ")"
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
            If PD_connection_DATA.State = ConnectionState.Open Then
                PD_connection_DATA.Close()
            End If
            ' On failure, every row for this menu is deleted again, so no partial layout is left
            ' behind.
            PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0)
            DGV = Nothing
            Exit Sub
        End Try

        If PD_connection_DATA.State = ConnectionState.Open Then
            PD_connection_DATA.Close()
        End If
        DGV = Nothing

        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
                     "Function" & PF_XMLSTRING_INDEX(SMENU),
                     "Item" & PF_XMLSTRING_INDEX("Other"),
                     "DropDownItem" & PF_XMLSTRING_INDEX("LayoutSave"),
                     "MsgBox" & PF_XMLSTRING_INDEX("End"))

    End Sub
    ''' <summary>
    ''' Deletes the saved layout for the current menu after confirmation, then closes the form with
    ''' sMenuRet set to "MM0101".
    ''' </summary>
    Private Sub RET_LAYOUTRESET()
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name,
            "Function" & PF_XMLSTRING_INDEX(SMENU),
            "Item" & PF_XMLSTRING_INDEX("Other"),
            "DropDownItem" & PF_XMLSTRING_INDEX("LayoutReset"),
            "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub

        'レイアウトテーブルの存在を保証します。
        PS_GRIDLAYOUT_TABLE()

        PD_SQLWORK = "Delete From SMGridLayout Where MenuRet='" & PD_SYORI.sMenuRet & "'"
        PF_EXECUTENONQUERY(PD_SQLWORK, 0)

        PD_SYORI.sMenuRet = "MM0101"

        Me.Close()
    End Sub
    Private Sub FRSelectBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        If SACT = False Then Exit Sub
        'LOADの時に、一度読まれ、その時、FMMain.FncMenuが、Nothingで、エラーとなるため、SACTを設けて抑制

        Try
            Dim dgv As CS_DATAGRIDVIEW = Me.Controls(CDGV)
            ' Resizing is skipped when the grid would be under 100 pixels wide or about 50 high.
            ' For example, a client width of 800, a grid left of 10 and a 17-pixel scroll bar give
            ' a width of 763.
            If (FMMain.ClientSize.Width - dgv.Left * 2 - SystemInformation.VerticalScrollBarWidth) < 100 Then Exit Sub
            If (FMMain.ClientSize.Height - dgv.Top - FMMain.FncMenu.Height * 2 - SystemInformation.HorizontalScrollBarHeight) < 50 Then Exit Sub
            dgv.Width = FMMain.ClientSize.Width - dgv.Left * 2 - SystemInformation.VerticalScrollBarWidth
            ' The height leaves room for the function menu, the status bar, a 10-pixel margin and
            ' the horizontal scroll bar. Any exception here is ignored.
            dgv.Height = FMMain.ClientSize.Height - dgv.Top - 10 - FMMain.FncMenu.Height - FMMain.SbStatusBar.Height - SystemInformation.HorizontalScrollBarHeight
            dgv = Nothing
        Catch ex As Exception
        End Try
    End Sub
End Class
