' Routes a menu command key to one of many command handlers, after first saving pending grid edits
' when the return menu is MS0201. Most handlers shown follow one pattern: a settings dialog
' gathers parameters, then a dRProgres dialog does the work, chosen by its CustomSyori key, with
' this form as owner. When the progress dialog reports Complete, the grid's current edit is
' committed into PD_DATATABLE_DATA and the table is written back through PD_adapter_WORK, followed
' by a completion message. The handlers share the grid control found under the CDGV key, the table
' PD_DATATABLE_DATA bound to it, and the adapter PD_adapter_WORK that fills and saves that table.
Imports System.Data.OleDb

Partial Public Class FRSelectBox
    Inherits Form

#Region "定数"
#End Region

#Region "Public変数"
#End Region

#Region "Private変数"
#End Region

    ''' <summary>
    ''' When the return menu is MS0201, pending grid edits are written to the database before any
    ''' command runs, so commands that move the position or refill the table start from saved data.
    ''' If the save fails, the error is shown and the command does not run.
    ''' </summary>
    Private Sub SFunctionRet(Optional ByVal strRetSyori As String = Nothing)

        '2019/07/29 元から古いロジックが残った状況だったのを修正
        If PD_SYORI.sMenuRet = "MS0201" Then

            '急いでいたので汚いロジックでごめんなさい
            '本来は位置を移動する前にUpdateしないといけないけど位置移動を始めちゃったんだよ
            '仕方がないのでMoveの前ならどこでも設定OKぐらいにしておいてさっさと改造しちゃった
            If (Not PD_DATATABLE_DATA Is Nothing) Then
                ' An empty table or a missing adapter skips the save, and the command still runs.
                If PD_DATATABLE_DATA.Rows.Count > 0 Then
                    If Not PD_adapter_WORK Is Nothing Then
                        Try
                            ' The grid edit is ended first so the typed value reaches the bound
                            ' row, and then that DataRow's edit is ended so Update sees it as
                            ' modified. The grid's current row index is used directly as the table
                            ' row index.
                            With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                                If .Rows.Count > 0 Then
                                    .EndEdit()
                                    PD_DATATABLE_DATA.Rows(.CurrentRow.Index).EndEdit()
                                End If
                            End With
                            ' The command builder derives insert, update and delete commands from
                            ' the adapter's select command, so it must exist while Update runs. It
                            ' is disposed straight afterwards.
                            Dim Temp As New OleDbCommandBuilder(PD_adapter_WORK)
                            PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                            Temp.Dispose()
                        Catch ex As Exception
                            ' A failed save is reported and the selected command does not run.
                            MsgBox(Err.Description)
                            Exit Sub
                        End Try
                    End If
                End If
            End If
        End If
        ' A key that matches no case, including the default Nothing, runs nothing; the save above
        ' still happens when the return menu is MS0201.
        Try
            Select Case strRetSyori
#Region "選択ボックス専用機能"
                Case "AddSelect"         '選択追加
                    Call RET_ADDSELECT()
                Case "RefineSelect"      '選択絞込
                    Call RET_REFINESELECT()
                Case "FarstRelease"      '解除
                    Call RET_RELEASE()
                Case "AllRelease"        '全解除
                    Call RET_ALLRELEASE()
                Case "SectionWork"       '事業所毎作業
                    Call RET_SECTIONWORK()
                Case "SinglePrint"       '単票印字
                    Call RET_SINGLEPRINT()
                Case "AllPrint"          '一括印字
                    Call RET_ALLPRINT()
                Case "Update"            '修正保存
                    Call RET_SAVE()
                Case "Delete"            '削除
                    Call RET_DELETE()
                Case "Lines"             '行追加
                    Call RET_LINES()
                Case "CardForm"          'カード表示
                    Call RET_CARD()
                Case "ConditionRec"      '条件
                    Call RET_CONDITIONREC()
                Case "Close"             '終了
                    Call RET_CLOSE()
                Case "ListPrint"         '一覧印字
                    Call RET_LISTPRINT()
#End Region

#Region "DataGridView共通機能"
                Case "LayoutSave"          'レイアウト保存
                    Call RET_LAYOUTSAVE()
                Case "LayoutReset"         'レイアウト初期化
                    Call RET_LAYOUTRESET()
                Case "DataOutput"          'データ出力
                    Call RET_DATAOUTPUT()
                Case "DataInput"           'データ入力
                    Call RET_DATAINPUT()
#End Region

#Region "Window制御"
                Case "AllDelete"           '全部削除
                    Call RET_ALLDELETE()
                Case "OrSearch"            'Or検索
                    Call RET_ORSEARCH()
                Case "Orderby"             'ソート
                    Call RET_ORDERBY()
                Case "Numbering"           '連番発行
                    Call RET_NUMBERING()
                Case "AllInput"            '全部入力
                    Call RET_ALLINPUT()
                    '2019/11/20 - 追加
                Case "WorkNoSet"
                    Call RET_WORKNOSET()
                Case "DuplicateSearch"
                    Call RET_DUPLICATESEARCH()
                Case "NumberEdit"
                    Call RET_NUMBEREDIT()
                Case "ZipBarSet"
                    Call RET_ZIPBARSET()
                Case "MassChange"
                    Call RET_MASSCHANGE()
                Case "ReCalcu"
                    Call RET_RECALCU()
                Case "DataNoSet"
                    Call RET_DATANOSET()
                Case "AutoInput"
                    Call RET_AUTOINPUT()
                Case "DataClean"
                    Call RET_DATACLEAN()
                Case "SortingCode"
                    Call RET_SORTINGCODE()
                Case "PostalNormal"
                    Call RET_POSTALNORMAL()
                Case "DigitCheck"
                    Call RET_DIGITCHECK()
#End Region

            End Select
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' The digit check is carried out entirely by the progress dialog. Whatever the dialog returns,
    ''' no save or completion message follows here.
    ''' </summary>
    Private Sub RET_DIGITCHECK()
        Dim FRM As dRProgres
        FRM = New dRProgres
        FRM.CustomSyori = "DigitCheck"
        FRM.CustomOwnerForm = Me
        If DialogResult.No = FRM.ShowDialog() Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' On OK, a new DataTable is filled from the work adapter and bound to the grid, so the grid
    ''' shows the database contents after the dialog's changes. References to the previous table
    ''' object are not refreshed. The dialog is disposed on both the OK and the cancel path.
    ''' </summary>
    Private Sub RET_ALLINPUT()
        Dim frm As New dRSelectAllInput
        If DialogResult.OK = frm.ShowDialog() Then
            PD_DATATABLE_DATA = New DataTable()
            PD_adapter_WORK.Fill(PD_DATATABLE_DATA)
            With CType(Me.Controls(CDGV), CS_DATAGRIDVIEW)
                .DataSource = PD_DATATABLE_DATA
            End With
        End If
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' The dialog is shown modally, and nothing further happens here after it closes.
    ''' </summary>
    Private Sub RET_NUMBEREDIT()
        Dim frm As New dRSystemNumber
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Recalculation reads every row of SMKeisan through the data connection. An empty result shows
    ''' the Nothing message and stops. Otherwise the user confirms with the Run message, where No
    ''' stops, and the rows are handed to the progress dialog.
    ''' </summary>
    Private Sub RET_RECALCU()
        PD_SQLWORK = "SELECT * FROM SMKeisan"
        Dim adapter As OleDbDataAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim dtKeisan As New DataTable()
        adapter.Fill(dtKeisan)
        If 0 = dtKeisan.Rows.Count Then
            dtKeisan.Dispose()
            adapter.Dispose()
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                               Me.Name, "Function",
                               "Item" & PF_XMLSTRING_INDEX("Other"),
                               "DropDownItem" & PF_XMLSTRING_INDEX("ReCalcu"),
                               "MsgBox" & PF_XMLSTRING_INDEX("Nothing"))
        Else
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                   Me.Name, "Function",
                                   "Item" & PF_XMLSTRING_INDEX("Other"),
                                   "DropDownItem" & PF_XMLSTRING_INDEX("ReCalcu"),
                                   "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
                Exit Sub
            End If

            Dim MyCP As dRProgres
            MyCP = New dRProgres
            MyCP.CustomSyori = "ReCalcu"      '処理分岐
            MyCP.CustomOwnerForm = Me
            ' The dialog receives a copy, so its changes do not alter dtKeisan, which is disposed
            ' below.
            MyCP.CustomDatatable = dtKeisan.Copy()
            MyCP.ShowDialog()
            Try
                ' Only a Complete result saves and reports. Any other result leaves the grid and
                ' table as they are.
                If MyCP.CustomSet = clsdRProgres.CustomSet.Complete Then
                    ' DataGridView の編集終了を通知していないため変更が反映されないケースに対応する.
                    '-------------------------------------------------------------------------------
                    Dim P As Integer
                    'カーソルのある場所
                    P = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).CurrentCell.RowIndex
                    ' The row position is read before the edits are ended and is used to end the
                    ' edit on the matching table row. If there is no current cell, an exception is
                    ' thrown, caught below and shown.
                    CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).EndEdit()
                    PD_DATATABLE_DATA.Rows(P).EndEdit()
                    Dim Temp As New OleDbCommandBuilder(PD_adapter_WORK)
                    ' Rows changed by the progress work in PD_DATATABLE_DATA, plus the committed
                    ' grid edit, are written to the database in one Update call.
                    PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                    Temp.Dispose()

                    '処理完了メッセージ
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                        Me.Name, "Function",
                                        "Item" & PF_XMLSTRING_INDEX("Other"),
                                        "DropDownItem" & PF_XMLSTRING_INDEX("ReCalcu"),
                                        "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
                End If
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
            ' These are disposed after the progress dialog path, whether or not it completed.
            dtKeisan.Dispose()
            adapter.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Postal barcode setting uses the barcode dialog to choose the barcode field, the postal
    ''' number field and three address fields. The progress dialog then fills the data using those
    ''' choices.
    ''' </summary>
    Private Sub RET_ZIPBARSET()
        Dim Form As dRYbBarcode
        Form = New dRYbBarcode
        ' Any result other than OK stops before a progress dialog is created, so no data changes.
        If DialogResult.OK <> Form.ShowDialog(Me) Then
            Exit Sub
        End If
        Dim MyCP As dRProgres
        MyCP = New dRProgres
        MyCP.CustomOwnerForm = Me
        MyCP.CustomSyori = "ZipBarSet"      '処理分岐
        ' Each field chosen in the settings dialog is passed by property to the progress dialog
        ' before it is shown, because the work starts when the dialog opens.
        MyCP.YbberField = Form.customYBBar
        MyCP.YbnoField = Form.customYBNo
        MyCP.Ybad1Field = Form.customAdr1
        MyCP.Ybad2Field = Form.customAdr2
        MyCP.Ybad3Field = Form.customAdr3
        MyCP.ShowDialog(Me)
        Try
            If MyCP.CustomSet = clsdRProgres.CustomSet.Complete Then
                ' DataGridView の編集終了を通知していないため変更が反映されないケースに対応する.
                '-------------------------------------------------------------------------------
                Dim P As Integer
                'カーソルのある場所
                P = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).CurrentCell.RowIndex
                ' This uses the same commit-and-save sequence as the other handlers: the cell
                ' position is taken, grid and row edits are ended, and the adapter is updated
                ' through a temporary command builder.
                CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).EndEdit()
                PD_DATATABLE_DATA.Rows(P).EndEdit()
                Dim Temp As New OleDbCommandBuilder(PD_adapter_WORK)
                PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                Temp.Dispose()

                '処理完了メッセージ
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                    Me.Name, "Function",
                                    "Item" & PF_XMLSTRING_INDEX("Other"),
                                    "DropDownItem" & PF_XMLSTRING_INDEX("ZipBarSet"),
                                    "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Postal number normalisation passes the target postal number field and the origin value from
    ''' its settings dialog to the progress dialog. It saves only when the progress dialog reports
    ''' Complete.
    ''' </summary>
    Private Sub RET_POSTALNORMAL()
        Dim Form As dRPostalNormal
        Form = New dRPostalNormal
        If DialogResult.OK <> Form.ShowDialog(Me) Then
            Exit Sub
        End If
        Dim MyCP As dRProgres
        MyCP = New dRProgres
        MyCP.CustomOwnerForm = Me
        MyCP.CustomSyori = "PostalNormal"      '処理分岐
        MyCP.YbnoField = Form.customYBNo
        MyCP.YbnoOrigin = Form.customOrigin
        MyCP.ShowDialog(Me)
        Try
            If MyCP.CustomSet = clsdRProgres.CustomSet.Complete Then
                ' DataGridView の編集終了を通知していないため変更が反映されないケースに対応する.
                '-------------------------------------------------------------------------------
                Dim P As Integer
                'カーソルのある場所
                P = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).CurrentCell.RowIndex
                ' The grid edit and row edit are ended before Update, so a value still being typed
                ' is included in the save.
                CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).EndEdit()
                PD_DATATABLE_DATA.Rows(P).EndEdit()
                Dim Temp As New OleDbCommandBuilder(PD_adapter_WORK)
                PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                Temp.Dispose()

                '処理完了メッセージ
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                    Me.Name, "Function",
                                    "Item" & PF_XMLSTRING_INDEX("Other"),
                                    "DropDownItem" & PF_XMLSTRING_INDEX("PostalNormal"),
                                    "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Sorting code assignment first requires the YBNO_SHIP table on the postal connection. If it
    ''' is absent, the UpMailFile message is shown and nothing else runs.
    ''' </summary>
    Private Sub RET_SORTINGCODE()
        If False = PF_TABLEEXISTS("YBNO_SHIP", 3, PDCONNECTION_POST, False) Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                   Me.Name, "Function",
                                   "Item" & PF_XMLSTRING_INDEX("Other"),
                                   "DropDownItem" & PF_XMLSTRING_INDEX("SortingCode"),
                                   "MsgBox" & PF_XMLSTRING_INDEX("UpMailFile"))
            Exit Sub
        End If
        Dim MyFO As dRSortingCode
        MyFO = New dRSortingCode
        ' Cancelling the sorting code dialog stops before any progress work.
        If DialogResult.OK <> MyFO.ShowDialog(Me) Then
            Exit Sub
        End If
        Dim MyCP As dRProgres
        MyCP = New dRProgres
        MyCP.CustomOwnerForm = Me
        MyCP.CustomSyori = "SortingCode"      '処理分岐
        ' Shipping organisation, postal organisation and sort division, plus two further postal
        ' and division pairs, are copied from the dialog.
        MyCP.CustomSortingShip = MyFO.customShip '出荷組織
        MyCP.CustomSortingPost = MyFO.customPost '郵便物組織
        MyCP.CustomSortingSort = MyFO.customSort '区分
        MyCP.CustomSortingPost1 = MyFO.customPost1 '郵便物組織１
        MyCP.CustomSortingSort1 = MyFO.customSort1 '区分１
        MyCP.CustomSortingPost2 = MyFO.customPost2 '郵便物組織２
        MyCP.CustomSortingSort2 = MyFO.customSort2 '区分２
        ' Unlike the other progress handlers here, no save or completion message follows the
        ' dialog in this method.
        MyCP.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Mass change passes a field, a processing mode, and before and after values from its dialog
    ''' to the progress dialog. The changed table is saved only when the progress dialog reports
    ''' Complete.
    ''' </summary>
    Private Sub RET_MASSCHANGE()
        Dim Form As dRMassChange
        Form = New dRMassChange
        If DialogResult.OK <> Form.ShowDialog(Me) Then
            Exit Sub
        End If
        Dim MyCP As dRProgres
        MyCP = New dRProgres
        MyCP.CustomOwnerForm = Me
        MyCP.CustomSyori = "MassChange"      '処理分岐
        MyCP.MassField = Form.customField
        MyCP.MassSyori = Form.customSyori
        MyCP.MassBefore = Form.customBefore
        MyCP.MassAfter = Form.customAfter
        MyCP.ShowDialog(Me)
        Try
            ' A failure in the commit or the Update is caught below and shown. Rows already
            ' changed in the table stay changed in memory.
            If MyCP.CustomSet = clsdRProgres.CustomSet.Complete Then
                ' DataGridView の編集終了を通知していないため変更が反映されないケースに対応する.
                '-------------------------------------------------------------------------------
                Dim P As Integer
                'カーソルのある場所
                P = CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).CurrentCell.RowIndex
                CType(Me.Controls(CDGV), CS_DATAGRIDVIEW).EndEdit()
                PD_DATATABLE_DATA.Rows(P).EndEdit()
                Dim Temp As New OleDbCommandBuilder(PD_adapter_WORK)
                PD_adapter_WORK.Update(PD_DATATABLE_DATA)
                Temp.Dispose()

                '処理完了メッセージ
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                    Me.Name, "Function",
                                    "Item" & PF_XMLSTRING_INDEX("Other"),
                                    "DropDownItem" & PF_XMLSTRING_INDEX("MassChange"),
                                    "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
End Class
