Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when a grid cell is entered. It sets the grid's IME mode from the column's card-control
    ''' entry. If that entry has input support starting with 2 to 5 and no reference form is already
    ''' open, it opens a DrReference form for the cell and disables this form until control comes
    ''' back.
    ''' </summary>
    Private Sub DgvSelect_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim dgv As DataGridView
        Dim cN As Integer
        Dim SDATA As String

        ' Each grid handler here returns at once while sAppEnd is set, so grid events raised
        ' during shutdown do nothing.
        If PD_SYORI.sAppEnd Then Exit Sub

        '移動先調査
        If TypeOf sender Is DataGridView Then
            ' The entered row is stored in shared state before any early exit, so sCurrentRow is
            ' updated even when no IME change or reference form follows.
            PD_SYORI.sCurrentRow = e.RowIndex
            dgv = CType(sender, DataGridView)
            ' The column's Tag holds the index into PD_CARD_CONTROL; under Option Strict Off it is
            ' converted to Integer implicitly.
            cN = dgv.Columns(e.ColumnIndex).Tag
            '日本語入力対応
            With dgv
                ' The setting may be a numeric code or the mode's name in full-width or half-width
                ' kana. Any other value, including an empty one, falls to Else and turns the IME
                ' off.
                Select Case PD_CARD_CONTROL(cN).sIMEMODE
                    Case "2", "ひらがな"
                        .ImeMode = Windows.Forms.ImeMode.Hiragana
                    Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                        .ImeMode = Windows.Forms.ImeMode.Katakana
                    Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                        .ImeMode = Windows.Forms.ImeMode.KatakanaHalf
                    Case "5", "全角英数"
                        .ImeMode = Windows.Forms.ImeMode.AlphaFull
                    Case "6", "半角英数"
                        .ImeMode = Windows.Forms.ImeMode.Alpha
                    Case Else
                        .ImeMode = Windows.Forms.ImeMode.Off
                End Select
                ' The mode is assigned to .ImeMode first, so PS_CHANGEIMEMODE receives the value
                ' chosen above along with the grid's window handle.
                PS_CHANGEIMEMODE(.Handle, .ImeMode, True)
                ' A column with no input-support string only gets the IME setting and never opens
                ' a reference form.
                If PD_CARD_CONTROL(cN).sINPUTSUPPORT Is Nothing Then Exit Sub
                '参照起動
                If PD_SYORI.sReferenceOpen Then Exit Sub
                SDATA = PD_CARD_CONTROL(cN).sINPUTSUPPORT
                ' PadRight(1) turns an empty string into a single space, so Substring(0, 1) cannot
                ' throw. For example, "3ABC" yields "3" and opens the form, while "" yields " "
                ' and matches no case.
                Select Case SDATA.PadRight(1).Substring(0, 1)
                    Case "2", "3", "4", "5"
                        ' The reference form receives the whole support string, the current cell's
                        ' text as its search value, the row index and this form as owner. FrmR is
                        ' a shared field, so it always points to the form opened most recently.
                        FrmR = New DrReference
                        Dim iRow As Integer = .CurrentCell.RowIndex
                        Dim iCol As Integer = .CurrentCell.ColumnIndex
                        FrmR.CustomSansyo = SDATA
                        ' Convert.ToString turns a Nothing or DBNull cell value into an empty
                        ' string rather than throwing.
                        FrmR.CustomSearch = Convert.ToString(dgv.Rows(iRow).Cells(iCol).Value)
                        FrmR.CustomRowIndex = iRow
                        FrmR.CustomOwnerForm = Me
                        FrmR.CustomCardCheck = False
                        FrmR.CsImeMode = .ImeMode
                        FrmR.Owner = Me
                        ' This form is disabled while the reference form is open, so input goes to
                        ' the reference form until other code re-enables this one.
                        Enabled = False
                        ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
                        FrmR.MdiParent = FMMain
                        FrmR.Show()
                        FrmR.Focus()
                        PD_SYORI.sReferenceOpen = True
                End Select
            End With
            dgv = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The combo editing control is switched to DropDown so the user can type values that are not
    ''' in the list. CellValidating then adds such typed values to the column's Items.
    ''' </summary>
    Private Sub GridView_EditingControlShowing(sender As System.Object, e As DataGridViewEditingControlShowingEventArgs)
        Dim dgv As DataGridView
        Dim cb As DataGridViewComboBoxEditingControl
        If PD_SYORI.sAppEnd Then Exit Sub
        'コンボボックスへの手動入力を可能に
        If TypeOf (e.Control) Is DataGridViewComboBoxEditingControl Then
            dgv = CType(sender, DataGridView)
            cb = CType(e.Control, DataGridViewComboBoxEditingControl)
            cb.DropDownStyle = ComboBoxStyle.DropDown
        End If
    End Sub
    ''' <summary>
    ''' The grid raises DataError when a combo cell holds a value missing from its column's Items.
    ''' Adding the value and writing it back lets the cell display it instead of failing.
    ''' </summary>
    Private Sub GridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
        Dim dgv As DataGridView
        Dim DC As DataGridViewComboBoxColumn
        Dim sSTR As String

        If PD_SYORI.sAppEnd Then Exit Sub

        sSTR = ""
        dgv = CType(sender, DataGridView)
        '仮確認
        If TypeOf (dgv.Columns(e.ColumnIndex)) Is DataGridViewComboBoxColumn Then
            DC = CType(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            sSTR = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
            ' Items belongs to the whole column, so the added value becomes selectable in every
            ' row. No Contains check is made here, unlike in CellValidating.
            DC.Items.Add(sSTR)
            dgv(e.ColumnIndex, e.RowIndex).Value = sSTR
        End If
    End Sub


    ''' <summary>
    ''' A typed combo value is accepted by adding it to the column's Items when it is absent, then
    ''' storing it in the cell. Adding it first matters, because a combo cell whose value is not in
    ''' Items raises DataError.
    ''' </summary>
    Private Sub GridView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        Dim dgv As DataGridView
        Dim DC As DataGridViewComboBoxColumn

        If PD_SYORI.sAppEnd Then Exit Sub

        dgv = CType(sender, DataGridView)
        If TypeOf (dgv.Columns(e.ColumnIndex)) Is DataGridViewComboBoxColumn Then
            DC = CType(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            '未登録値対応
            If Not DC.Items.Contains(e.FormattedValue) Then
                DC.Items.Add(e.FormattedValue)
            End If
            dgv(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue
        End If
    End Sub
    ''' <summary>
    ''' Sets the shared SCHANGE flag. GridView_CellValidated runs its postal and calculation work
    ''' only while this flag is set, and clears it afterwards.
    ''' </summary>
    Private Sub GridView_CellValueChanged(sender As System.Object, e As DataGridViewCellEventArgs)
        SCHANGE = True
    End Sub
    ''' <summary>
    ''' Runs after a cell has been validated. It works only if a value change was flagged, and then
    ''' applies postal-code lookup, postal-barcode insertion and form recalculation for the
    ''' card-control entry of the edited field.
    ''' </summary>
    Private Sub GridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs)
        Dim dgv As DataGridView
        Dim cN As Integer
        Dim tZip As Integer
        Dim sSTR As String
        Dim sBar As String
        Dim j As Integer

        If PD_SYORI.sAppEnd Then Exit Sub

        dgv = CType(sender, DataGridView)
        cN = dgv.Columns(e.ColumnIndex).Tag
        tZip = 0
        ' The text is taken from the grid's current cell, not from the cell named in e.
        sSTR = Convert.ToString(dgv.CurrentCell.Value)
        ' cN is replaced by the entry's data number, and every later lookup indexes
        ' PD_CARD_CONTROL with that number. For example, a column Tag of 5 whose sDATANO is 7
        ' makes the rest of the method use PD_CARD_CONTROL(7).
        cN = PD_CARD_CONTROL(cN).sDATANO
        If Not SCHANGE Then
            Exit Sub
        End If
        SCHANGE = True
        '郵便番号自動入力対応
        If PD_CARD_CONTROL(cN).sYUBINSET <> "" Then
            tZip = PD_CARD_CONTROL(cN).sYUBINSET.Substring(1, 3)
            PF_POSTALSUPPOTGRID(CType(sender, CS_DATAGRIDVIEW), sSTR, tZip, PD_CARD_CONTROL(cN).sYUBINSET, PD_CARD_CONTROL(cN).sYUBINSET.Substring(4))
        End If
        '郵便バーコード挿入機能
        If PD_DATATABLE_POSTBAR.Rows.Count > 0 Then
        sBar = PD_CARD_CONTROL(cN).sDATANO.ToString("000")
        sSTR = Nothing
        For j = 0 To PD_DATATABLE_POSTBAR.Rows.Count - 1
            sSTR = PD_DATATABLE_POSTBAR.Rows(j).Item("GetID").ToString
            ' Comparing a String with Nothing is also true for "", so rows with an empty GetID are
            ' skipped.
            If sSTR = Nothing Then Continue For
            ' This is a substring match, so a GetID listing several numbers can match. "1007" also
            ' contains "007".
            If -1 < sSTR.IndexOf(sBar) Then
                PF_POSTALBARSET(Me, PD_DATATABLE_POSTBAR.Rows(j).Item("SetID").ToString, sSTR)
                CType(sender, DataGridView).EndEdit()
                Exit For
            End If
        Next
        End If
        ' PF_CALCUCHECK decides from the data number whether PF_FORM_CALCUl recalculates the form,
        ' which is called with -1.
        If PF_CALCUCHECK(cN, False) Then
            PF_FORM_CALCUl(Me, -1, False, Nothing)
        End If
        dgv = Nothing
        ' Clearing the flag means a later validation with no value change skips all of the work
        ' above.
        SCHANGE = False
    End Sub
    ''' <summary>
    ''' Checks a row before the grid leaves it. It is skipped while SMOVE is set, which
    ''' RET_ALLDELETE sets before closing, and for menu MS0301. When PF_OVERLAP_GRID returns a
    ''' positive count, a message is shown and leaving the row is cancelled.
    ''' </summary>
    Private Sub GridView_RowValidating(sender As System.Object, e As DataGridViewCellCancelEventArgs)
        Dim dgv As DataGridView
        Dim iret As Integer

        If PD_SYORI.sAppEnd Then Exit Sub

        If SMOVE Then Exit Sub
        dgv = CType(sender, DataGridView)
        If PD_SYORI.sMenuRet <> "MS0301" Then
            iret = PF_OVERLAP_GRID(False, dgv, Nothing, True)
            If 0 < iret Then
                sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("CellOverlap"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Dim SW As String = Nothing
                For i As Integer = 0 To PD_ROWOVERLAP.Length - 1
                    ' Each overlapping field's F_Name from PD_ROWOVERLAP is appended with a
                    ' leading comma.
                    SW &= "," & PD_ROWOVERLAP(i)("F_Name").ToString
                Next
                ' Substring(1) drops the first comma. For example, "A" and "B" give ",A,B" and
                ' then "(A,B)", which replaces _FIELD_ while the count replaces _NO_.
                SW = "(" & SW.Substring(1) & ")"
                MsgBox(sMsg.sMSGTEXT.Replace("_NO_", iret.ToString).Replace("_FIELD_", SW), sMsg.sMSGSTYLE, sMsg.sMSGTITLE)
                ' Cancelling keeps the current row in the grid until the overlap is resolved.
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' After confirmation, this deletes every record matching the current filter sSelectString, or
    ''' all records when the filter is empty. It works on both the header tables and, with
    ''' sLinesCheck, their line tables, through connection indexes 0 and 1. Then it closes the form.
    ''' </summary>
    Private Sub RET_ALLDELETE()
        Dim sSTR As String
        Dim rTBL As DataTable
        Dim dgv As DataGridView

        '複数更新
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("AllDelete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub
        ' Any pending cell edit is committed before the bulk delete.
        CType(Controls(CDGV), CS_DATAGRIDVIEW).EndEdit()
        Cursor = Cursors.WaitCursor
        Dim iCnt As Integer = 0
        sSTR = ""

        Select Case PD_SYORI.sMenuRet
            Case "MS0401"
                '明細も全て消す
                If PD_SYSTEM_SETTING.sLinesCheck Then
                    '非商品
                    sSTR = "Select D_No From DMData"
                    If "" <> PD_SYORI.sSelectString Then
                        sSTR &= " Where " & PD_SYORI.sSelectString
                    End If
                    PD_SQLWORK = "Delete From DMDataLines Where D_No In (" & sSTR & ")"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                    '商品
                    sSTR = "Select D_No From DWData"
                    If "" <> PD_SYORI.sSelectString Then
                        sSTR &= " Where " & PD_SYORI.sSelectString
                    End If
                    ' The filter text is written for DMData, so Replace retargets any
                    ' table-qualified names to DWData. For example, "DMData.Kind=1" becomes
                    ' "DWData.Kind=1".
                    PD_SQLWORK = "Delete From DWDataLines Where D_No In (" & sSTR.Replace("DMData", "DWData") & ")"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                End If
                '本体
                sSTR = ""
                If "" <> PD_SYORI.sSelectString Then
                    sSTR &= " Where " & PD_SYORI.sSelectString
                End If
                '非商品
                PD_SQLWORK = "Delete From DMData" & sSTR
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                '商品
                PD_SQLWORK = "Delete From DWData" & sSTR.Replace("DMData", "DWData")
                PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
            Case "MS0301"
                '明細も全て消す
                If PD_SYSTEM_SETTING.sLinesCheck Then
                    '非商品
                    sSTR = "Select W_No From DHData"
                    If "" <> PD_SYORI.sSelectString Then
                        sSTR &= " Where " & PD_SYORI.sSelectString
                    End If
                    PD_SQLWORK = "Delete From DHDataLines Where W_No In (" & sSTR & ")"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                    '商品
                    sSTR = "Select W_No From DWData"
                    If "" <> PD_SYORI.sSelectString Then
                        sSTR &= " Where " & PD_SYORI.sSelectString
                    End If
                    ' In this menu the filter is written for DHData and is retargeted to DWData
                    ' the same way.
                    PD_SQLWORK = "Delete From DWDataLines Where W_No In (" & sSTR.Replace("DHData", "DWData") & ")"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                End If
                '本体
                sSTR = ""
                If "" <> PD_SYORI.sSelectString Then
                    sSTR &= " Where " & PD_SYORI.sSelectString
                End If
                '非商品
                PD_SQLWORK = "Delete From DHData" & sSTR
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                '商品
                PD_SQLWORK = "Delete From DWData" & sSTR.Replace("DHData", "DWData")
                PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        End Select
        Cursor = Cursors.Default
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("AllDelete"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"), Nothing, Nothing, Nothing, Nothing, Nothing)
        ' SMOVE is set before the form closes so that GridView_RowValidating skips its overlap
        ' check while rows are torn down.
        SMOVE = True
        PD_SYORI.sMenuRet = "MM0101"
        Me.Hide()
        Me.Close()
        ' The base Dispose runs after Close, and DrSelectBox_FormClosed is then called directly.
        MyBase.Dispose()
        '基底クラスdispose
        Call DrSelectBox_FormClosed()
    End Sub
    ''' <summary>
    ''' Deletes either the selected grid rows or, with none selected, the current row, along with
    ''' their line rows when sLinesCheck is set. The deletions are then written back through
    ''' PD_adapter_WORK. More than 1000 selected rows are refused.
    ''' </summary>
    Private Sub RET_DELETE()
        Dim dgv As DataGridView
        Dim SCRROW As Integer
        Dim DRROW As Integer
        Dim DC As DataGridViewComboBoxColumn
        Dim DCT As DataGridViewRow = Nothing
        Dim DNO As String = Nothing

        dgv = CType(Controls(CDGV), CS_DATAGRIDVIEW)
        ' Up to 1000 selected rows are allowed; 1001 or more shows the limit message and deletes
        ' nothing.
        If dgv.Rows.GetRowCount(DataGridViewElementStates.Selected) > 1000 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Limit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub
        ' These handlers are detached while rows are removed, so that removal does not trigger
        ' reference-form opening, custom painting or data-error handling. They are re-attached at
        ' the end.
        RemoveHandler dgv.CellEnter, AddressOf DgvSelect_CellEnter
        RemoveHandler dgv.CellPainting, AddressOf DgvSelect_CellPainting
        RemoveHandler dgv.DataError, AddressOf DgvSelect_DataError

        ' The current row index is captured before the edit ends. The table row with the same
        ' index has its edit ended too.
        DRROW = dgv.CurrentCell.RowIndex
        dgv.EndEdit()
        PD_DATATABLE_DATA.Rows(DRROW).EndEdit()
        Dim iNo As Integer = -1
        ' An empty D_No leaves iNo at -1, and the single-row path below turns -1 into an "Is Null"
        ' condition.
        If "" <> dgv.Rows(DRROW).Cells("D_No").Value.ToString Then
            iNo = dgv.Rows(DRROW).Cells("D_No").Value.ToString
        End If
        Dim iCnt As Integer = 0
        SCRROW = -1
        Select Case PD_SYORI.sMenuRet
            Case "MS0401"
                ' The command builder lets Update generate DELETE commands from the adapter's
                ' SELECT. It is disposed after the final Update.
                Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(PD_adapter_WORK)

                If dgv.Rows.GetRowCount(DataGridViewElementStates.Selected) > 0 Then
                    Cursor = Cursors.WaitCursor
                    ' The loop walks backwards so that removing row i does not shift the indexes
                    ' of rows still to be visited.
                    For i As Integer = dgv.RowCount - 1 To 0 Step -1
                        If dgv.Rows(i).Selected Then
                            DCT = dgv.Rows(i)
                            iCnt += 1
                            '明細DB処理
                            If PD_SYSTEM_SETTING.sLinesCheck Then
                                DNO = DCT.Cells("D_No").FormattedValue.ToString
                                ' An empty formatted D_No also equals Nothing here, so it selects
                                ' the line rows whose D_No is Null.
                                If DNO = Nothing Then
                                    PD_SQLWORK = "Delete From DMDataLines Where D_No Is Null"
                                Else
                                    PD_SQLWORK = "Delete From DMDataLines Where D_No = " & DNO
                                End If
                                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                                '商品明細
                                If DNO = Nothing Then
                                    PD_SQLWORK = "Delete From DWDataLines Where D_No Is Null"
                                Else
                                    PD_SQLWORK = "Delete From DWDataLines Where D_No = " & DNO
                                End If
                                PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                            End If
                            ' Removing a row from a grid bound to a DataTable deletes the
                            ' underlying DataRow, which Update then sends to the database.
                            dgv.Rows.Remove(DCT)
                            ' Pending deletions are saved once more than 1000 rows have been
                            ' removed since the last save.
                            If iCnt > 1000 Then
                                iCnt = 0
                                PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                            End If
                        End If
                    Next
                    Cursor = Cursors.Default
                Else
                    '明細DB処理
                    If PD_SYSTEM_SETTING.sLinesCheck Then
                        If iNo = -1 Then
                            PD_SQLWORK = "Delete From DMDataLines Where D_No Is Null"
                        Else
                            PD_SQLWORK = "Delete From DMDataLines Where D_No = " & iNo
                        End If
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                        '商品明細
                        If iNo = -1 Then
                            PD_SQLWORK = "Delete From DWDataLines Where D_No Is Null"
                        Else
                            PD_SQLWORK = "Delete From DWDataLines Where D_No = " & iNo
                        End If
                        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                    End If
                    ' With no selection, the DataRow behind the current grid row is marked Deleted
                    ' so that the Update below removes it.
                    Dim wRow As DataRow = CType(dgv.Rows(DRROW).DataBoundItem, DataRowView).Row
                    wRow.Delete()
                    wRow.EndEdit()
                End If
                ' This Update sends all deletions not yet saved.
                PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                cb.Dispose()
            Case "MS0301"
                Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(PD_adapter_WORK)
                Dim WNO As String = Nothing

                If dgv.Rows.GetRowCount(DataGridViewElementStates.Selected) > 0 Then
                    Cursor = Cursors.WaitCursor
                    For i As Integer = dgv.RowCount - 1 To 0 Step -1
                        If dgv.Rows(i).Selected Then
                            DCT = dgv.Rows(i)
                            iCnt += 1
                            '明細DB処理
                            If PD_SYSTEM_SETTING.sLinesCheck Then
                                ' W_No is taken from the formatted value and converted to String
                                ' implicitly.
                                WNO = DCT.Cells("W_No").FormattedValue
                                If WNO = Nothing Then
                                    PD_SQLWORK = "Delete From DHDataLines Where W_No Is Null"
                                Else
                                    PD_SQLWORK = "Delete From DHDataLines Where W_No = " & WNO
                                End If
                                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                                '商品明細
                                If WNO = Nothing Then
                                    PD_SQLWORK = "Delete From DWDataLines Where W_No Is Null"
                                Else
                                    PD_SQLWORK = "Delete From DWDataLines Where W_No = " & WNO
                                End If
                                PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                            End If
                            dgv.Rows.Remove(DCT)
                            If iCnt > 1000 Then
                                iCnt = 0
                                PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                            End If
                        End If
                    Next
                    Cursor = Cursors.Default
                Else
                    '明細DB処理
                    If PD_SYSTEM_SETTING.sLinesCheck Then
                        ' A DBNull W_No becomes "" through ToString, which equals Nothing and
                        ' gives the "Is Null" condition.
                        WNO = dgv.Rows(DRROW).Cells("W_No").Value.ToString
                        If WNO = Nothing Then
                            PD_SQLWORK = "Delete From DHDataLines Where W_No Is null"
                        Else
                            PD_SQLWORK = "Delete From DHDataLines Where W_No = " & WNO
                        End If
                        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                        '商品明細
                        If WNO = Nothing Then
                            PD_SQLWORK = "Delete From DWDataLines Where W_No Is Null"
                        Else
                            PD_SQLWORK = "Delete From DWDataLines Where W_No = " & WNO
                        End If
                        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
                    End If
                    Dim wRow As DataRow = CType(dgv.Rows(DRROW).DataBoundItem, DataRowView).Row
                    wRow.Delete()
                    wRow.EndEdit()
                End If
                '最後のクエリー実行
                PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                cb.Dispose()
        End Select
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Function" & PF_XMLSTRING_INDEX(SMENU), "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        AddHandler dgv.CellEnter, AddressOf DgvSelect_CellEnter
        AddHandler dgv.CellPainting, AddressOf DgvSelect_CellPainting
        'ハンドラ追加
        AddHandler dgv.DataError, AddressOf DgvSelect_DataError
    End Sub

End Class
