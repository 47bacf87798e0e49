' Builds and runs a search-condition form with ten rows, each a field combo, a condition text box
' and an operator combo. On first show it fills the field lists, may restore one saved default
' condition from UserCondition, loads and sizes the grid, and then runs follow-up processing
' chosen by CsDropSyori and sDMProcess. The clear buttons reset rows from the tenth back to the
' clicked one. Up and Down keys move focus to the same kind of control in the next or previous
' row. A title change re-sizes the grid to the main form.
Imports System.Data.OleDb

Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    '##### 定数 #############################################


    '##### 変数 #############################################



    '選択開始
    Private Sub FRSelectBox_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Layout stays suspended while the ten rows are filled and wired up, and is resumed once
        ' all of them are built.
        Me.SuspendLayout()
        Global.System.Windows.Forms.Application.DoEvents()
        RET_MENUSTRIPSET()

        With Me
            '条件のテキスト項目作成 ----------------------
            Dim lDspCount As Integer = 0
            Dim fCmb As ComboBox

            'ANDOR
            fCmb = comboANDOR
            With fCmb
                .Items.Add("すべての条件を満たす")
                .Items.Add("いずれかの条件を満たす")
                .Text = "すべての条件を満たす"
            End With


            .Visible = True

            '表示項目分捜査
            Dim vIRArrary() As String
            ' ReDim takes an upper bound, so Rows.Count + 2 gives Rows.Count + 3 slots: the first
            ' item, 登録番号, one slot per field row, and 作業連番. Under MS0201 the bound is one lower
            ' and there is no 作業連番 slot. With 5 rows that is 8 entries, or 7 under MS0201.
            ReDim vIRArrary(BasConst.PD_DATATABLE_MASKALL.Rows.Count + 2)
            If BasConst.PD_SYORI.sMenuRet = "MS0201" Then
                ReDim vIRArrary(BasConst.PD_DATATABLE_MASKALL.Rows.Count + 1)
            End If

            ' The first list entry comes from the message XML for this form's comboField list. It
            ' also becomes the default text of row 1.
            Dim sFirstItem As String = PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                          , "DspMessage", Name _
                          , "ComboBoxList" + PF_XMLSTRING_INDEX("comboField") _
                          , "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

            Dim ii As Integer = 0
            vIRArrary(0) = sFirstItem
            vIRArrary(1) = "登録番号"
            ' After this loop ii equals Rows.Count, so ii + 2 is the last slot reserved for 作業連番.
            For ii = 0 To BasConst.PD_DATATABLE_MASKALL.Rows.Count - 1
                vIRArrary(ii + 2) = BasConst.PD_DATATABLE_MASKALL.Rows(ii).Item("F_Name").ToString
            Next
            If BasConst.PD_SYORI.sMenuRet <> "MS0201" Then
                vIRArrary(ii + 2) = "作業連番"       '一括更新時はなし
            End If

            Dim fCtl As ComboBox
            Dim fTextBox As TextBox
            Dim fComboBox As ComboBox
            ' All ten field combos get the same list. Only row 1 starts enabled, and Tag holds the
            ' row number for the shared handler.
            For ii = 1 To 10
                fCtl = CType(Me.Controls.Item("comboField" & ii.ToString), ComboBox)
                fCtl.Items.AddRange(vIRArrary)
                If ii = 1 Then
                    fCtl.Text = sFirstItem
                Else
                    fCtl.Enabled = False
                End If

                fCtl.Tag = ii
                AddHandler fCtl.SelectedIndexChanged, AddressOf ComboField_SelectedIndexChanged
                fCtl = Nothing

                fTextBox = CType(Me.Controls.Item("textWhere" & ii.ToString), TextBox)

                AddHandler fTextBox.GotFocus, AddressOf CtlTextBox_GotFocus
                AddHandler fTextBox.KeyPress, AddressOf CtlTextBox_KeyPress

                fTextBox = Nothing

                fComboBox = CType(Me.Controls.Item("comboWhere" & ii.ToString), ComboBox)
                ' Operator combos start disabled in every row.
                fComboBox.Enabled = False
                fComboBox.Tag = ii
                fComboBox = Nothing

            Next

            PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing)

            With Me.buttonRun
                .TabStop = True
                AddHandler .Click, AddressOf ButtonRun_Click
            End With

            .ResumeLayout()

            CType(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW).Visible = True


            'フィルターが一件でもあれば設定値として検索する
            If PF_TABLE_FIELDCHECK("UserCondition", "MenuRet", 0, Nothing) = False Then RET_CONDITIONEDIT()

            ' Single quotes in the menu code are doubled so they stay inside the SQL literal. The
            ' default is restored only when exactly one default row exists for this menu. Zero or
            ' several defaults leave the form as built.
            BasConst.PD_SQLWORK = "Select Count(ID) as 件数 From UserCondition Where DefaultCheck=True And MenuRet='" & Replace(BasConst.PD_SYORI.sMenuRet, "'", "''") & "'"
            If PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 0, False) = "1" Then

                BasConst.PD_SQLWORK = "Select * From UserCondition Where DefaultCheck=True And MenuRet='" & Replace(BasConst.PD_SYORI.sMenuRet, "'", "''") & "'"
                Dim oleAdp As New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                Dim oleDt As New DataTable
                oleAdp.Fill(oleDt)

                CType(Me.Controls.Item("comboANDOR"), ComboBox).Text = oleDt.Rows(0).Item("Conditions").ToString
                For ii = 1 To 10
                    Try

                        ' A numeric ItemNo means the row was saved. Its value is used as the index
                        ' into the field list, so 0 is the first entry, and that row's text and
                        ' operator are blanked and disabled. A non-numeric value blanks and
                        ' disables the whole row.
                        If IsNumeric(oleDt.Rows(0).Item("ItemNo" & ii).ToString) = True Then

                            ' DirectCast needs the stored value to be a boxed Integer. Any other
                            ' type throws, and the empty Catch skips just that row, as it also
                            ' does for a bad index or a missing column.
                            CType(Me.Controls.Item("comboField" & ii), ComboBox).SelectedIndex = DirectCast(oleDt.Rows(0).Item("ItemNo" & ii), Integer)
                            CType(Me.Controls.Item("comboField" & ii), ComboBox).Enabled = True
                            If oleDt.Rows(0).Item("ItemNo" & ii).ToString = "0" Then
                                CType(Me.Controls.Item("textWhere" & ii), TextBox).Text = ""
                                CType(Me.Controls.Item("textWhere" & ii), TextBox).Enabled = False
                                CType(Me.Controls.Item("comboWhere" & ii), ComboBox).Text = ""
                                CType(Me.Controls.Item("comboWhere" & ii), ComboBox).Enabled = False
                            Else
                                CType(Me.Controls.Item("textWhere" & ii), TextBox).Text = oleDt.Rows(0).Item("SelectWord" & ii).ToString
                                CType(Me.Controls.Item("textWhere" & ii), TextBox).Enabled = True
                                CType(Me.Controls.Item("comboWhere" & ii), ComboBox).Text = oleDt.Rows(0).Item("Operator" & ii).ToString
                                CType(Me.Controls.Item("comboWhere" & ii), ComboBox).Enabled = True
                            End If
                        Else
                            CType(Me.Controls.Item("comboField" & ii), ComboBox).Text = ""
                            CType(Me.Controls.Item("comboField" & ii), ComboBox).Enabled = False
                            CType(Me.Controls.Item("textWhere" & ii), TextBox).Text = ""
                            CType(Me.Controls.Item("textWhere" & ii), TextBox).Enabled = False
                            CType(Me.Controls.Item("comboWhere" & ii), ComboBox).Text = ""
                            CType(Me.Controls.Item("comboWhere" & ii), ComboBox).Enabled = False
                        End If

                    Catch ex As Exception

                    End Try
                Next

                SODERBY = oleDt.Rows(0).Item("OrderBy").ToString
                ' An order saved with the key column added ("...,D_No") is kept as the order alone.
                If Strings.Right(SODERBY, 5) = ",D_No" Then SODERBY = Strings.Left(SODERBY, Len(SODERBY) - 4)
                SOrderByDsp()

            End If


            Global.System.Windows.Forms.Application.DoEvents()
            SACT = True
            ' SACT is set to True just before the grid is loaded from the base mask table.
            PS_GRIDLOAD(Me, CType(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW), BasConst.PD_DATATABLE_MASKBAS)
            With CType(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW)
                ' The grid fills the main form's client area. Width loses the left margin on both
                ' sides and a vertical scrollbar. Height loses the top offset, 10 pixels, the
                ' function menu, the status bar and a horizontal scrollbar.
                .Width = FMMain.ClientSize.Width - .Left * 2 - SystemInformation.VerticalScrollBarWidth
                .Height = FMMain.ClientSize.Height - .Top - 10 - FMMain.FncMenu.Height - FMMain.SbStatusBar.Height - SystemInformation.HorizontalScrollBarHeight
            End With

            ' Follow-up work runs only when SSectionDataRead returns False. CsDropSyori 1 runs
            ' auto input alone. Cases 2, 3/5 and 4 run auto input, selection or drop work, and
            ' then sDMProcess chooses the next step: 2 does nothing, 1 runs RET_DATACLEAN, and
            ' anything else runs RET_SECTIONWORK. For example, CsDropSyori 4 with sDMProcess 0
            ' runs RET_DROPWORK and then RET_SECTIONWORK.
            If SSectionDataRead() = False Then


                Select Case CsDropSyori
                    Case 1  '自動入力
                        RET_AUTOINPUT()         'ユーザー条件設定から戻ってきた処理

                    Case 2  '自動入力後
                        RET_AUTOINPUT()         '自動入力
                        Select Case BasConst.PD_SYSTEM_SETTING.sDMProcess
                            Case 2
                                ''「処理を行わない」
                            Case 1
                                RET_DATACLEAN()         'チェック一覧(ユニーク)


                            Case Else
                                RET_SECTIONWORK()       '該当セクション処理

                        End Select

                    Case 3, 5  '選択後(処理)
                        RET_SELECT()
                        Select Case BasConst.PD_SYSTEM_SETTING.sDMProcess
                            Case 2
                                ''「処理を行わない」
                            Case 1
                                RET_DATACLEAN()         'チェック一覧(ユニーク)


                            Case Else
                                RET_SECTIONWORK()       '該当セクション処理

                        End Select


                    Case 4  'ドロップ後(処理)
                        RET_DROPWORK()

                        Select Case BasConst.PD_SYSTEM_SETTING.sDMProcess
                            Case 2
                                ''「処理を行わない」
                            Case 1
                                RET_DATACLEAN()         'チェック一覧(ユニーク)


                            Case Else
                                RET_SECTIONWORK()       '該当セクション処理

                        End Select

                End Select

            End If
            ' The menu and the run button are enabled only after all processing above has
            ' finished.
            FMMain.FncMenu.Enabled = True

            buttonRun.Enabled = True

        End With

        Me.ResumeLayout()
        Global.System.Windows.Forms.Application.DoEvents()


    End Sub


    '条件クリア
    Private Sub ButtonClear_Click(sender As Object, e As EventArgs) Handles buttonClear1.Click, buttonClear2.Click, buttonClear3.Click, buttonClear4.Click, buttonClear5.Click, buttonClear6.Click, buttonClear7.Click, buttonClear8.Click, buttonClear9.Click, buttonClear10.Click

        ' The row number is the text after the first 11 characters, the length of "buttonClear",
        ' so buttonClear7 gives 7. Rows 10 down to that row lose their text and operator. Rows
        ' above the clicked one are blanked and disabled, while the clicked row keeps its controls
        ' and is reset to the first field entry. Clicking 8, for example, disables rows 10 and 9
        ' and resets row 8.
        Dim iCnt As Integer = CInt(CType(sender, Button).Name.Substring(11))
        For ii As Integer = 10 To iCnt Step -1
            CType(Me.Controls.Item("textWhere" & ii), TextBox).Text = ""
            CType(Me.Controls.Item("comboWhere" & ii), ComboBox).Text = ""

            If ii <> iCnt Then
                CType(Me.Controls.Item("comboField" & ii), ComboBox).Text = ""
                CType(Me.Controls.Item("comboField" & ii), ComboBox).Enabled = False
                CType(Me.Controls.Item("textWhere" & ii), TextBox).Enabled = False
                CType(Me.Controls.Item("comboWhere" & ii), ComboBox).Enabled = False
            Else
                CType(Me.Controls.Item("comboField" & ii), ComboBox).SelectedIndex = 0
            End If

        Next


    End Sub


    'サイズ変更
    Private Sub FRSelectBox_TextChanged(sender As Object, e As EventArgs) Handles Me.TextChanged

        ' A title of "CardClose" re-runs menu setup before the grid is resized.
        If Text = "CardClose" Then RET_MENUSTRIPSET()       'これはVerOlder対策
        Try

            ' Same sizing as after the grid load. Any exception, such as the grid control not
            ' being found, is ignored.
            With CType(Me.Controls.Item(CDGV), CS_DATAGRIDVIEW)
                .Width = FMMain.ClientSize.Width - .Left * 2 - SystemInformation.VerticalScrollBarWidth
                .Height = FMMain.ClientSize.Height - .Top - 10 - FMMain.FncMenu.Height - FMMain.SbStatusBar.Height - SystemInformation.HorizontalScrollBarHeight
            End With

        Catch ex As Exception

        End Try

    End Sub


    '文字列条件ポイント時にＩＭＥオン
    Private Sub TextWhere_Enter(sender As Object, e As EventArgs) Handles textWhere1.Enter, textWhere10.Enter, textWhere2.Enter, textWhere3.Enter, textWhere4.Enter, textWhere5.Enter, textWhere6.Enter, textWhere7.Enter, textWhere8.Enter, textWhere9.Enter

        Dim fctl As TextBox = CType(sender, TextBox)
        ' The box's own handle and configured ImeMode are passed on entry.
        PS_CHANGEIMEMODE(fctl.Handle, fctl.ImeMode, True)
        fctl = Nothing

    End Sub

    '読み込みエラー時 意味のないダイアログが出ない様に抑制
    Private Sub DgvSelect_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvSelect.DataError
        Dim dgv As DataGridView = CType(sender, DataGridView)

        If TypeOf dgv.Columns(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            '読み込めなかったセルがコンボボックスの時
            Dim col As DataGridViewComboBoxColumn = CType(dgv.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
            '読み込めなかった値を取得
            Dim val As String = dgv(e.ColumnIndex, e.RowIndex).Value.ToString()
            '作成されているComboBoxに読み込めなかった値が含まれていないか調べる
            If col.Items.Contains(val) = False Then
                '読み込めなかった値を少なくとも１つ持つComboBoxセルがある時、それをコンボボックスに追加する
                col.Items.Add(val)
            End If
            '値を設定するとエラーにならなくなる
            dgv(e.ColumnIndex, e.RowIndex).Value = val
        End If
    End Sub


    '閉じる
    Private Sub RET_CLOSE()

        ' Section data is saved on every call. The form is hidden, closed and disposed only when
        ' sMenuRet is already "MM0101"; otherwise saving is all that happens.
        Call PS_SECTIONDATASAVE()

        If BasConst.PD_SYORI.sMenuRet <> "MM0101" Then Return

        SMOVE = True
        BasConst.PD_SYORI.sMenuRet = "MM0101"
        Hide()
        Close()
        Me.Dispose()

        Call DrSelectBox_FormClosed()

    End Sub


    ''' <summary>
    ''' Up and Down move focus between rows of the same control type, and the key is consumed
    ''' instead of reaching the control.
    ''' </summary>
    Private Sub FRSelectBox_KeyDown(Sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Dim sConName As String
        Dim sConType As String
        Dim iConVal As Integer
        Try

            Select Case e.KeyCode
                Case Keys.Up, Keys.Down

                    sConName = Me.ActiveControl.Name
                    ' In Visual Basic, comparing a string with Nothing is also true for an empty
                    ' string, so an unnamed active control stops here.
                    If Nothing = sConName Then Return

                    ' Trailing digits are stripped to get the control type, so "comboWhere3" gives
                    ' "comboWhere" and row 3. An open dropdown returns early so the arrows still
                    ' move through its list.
                    sConType = sConName.TrimEnd("0123456789".ToCharArray())
                    If sConType <> "comboField" AndAlso
                       sConType <> "textWhere" AndAlso
                       sConType <> "comboWhere" Then Return

                    If TypeOf Me.ActiveControl Is ComboBox Then
                        If CType(Me.ActiveControl, ComboBox).DroppedDown Then Return
                    End If

                    iConVal = Integer.Parse(sConName.Substring(sConType.Length))
                    sConName = sConType
                    Dim bMove As Boolean = True
                    '↑が押された場合、繰り上げ(1以下の場合は、やめる)
                    If e.KeyCode = Keys.Up Then
                        ' Up stops at row 1.
                        If iConVal = 1 Then bMove = False

                    Else
                        ' Down stops at row 10. From a field combo, the row must have a field past
                        ' the first entry. From the other types, the next row's field combo must
                        ' have one.
                        If iConVal = 10 Then
                            bMove = False

                        ElseIf sConName = "comboField" Then
                            If CType(Me.Controls.Item("comboField" & iConVal), ComboBox).SelectedIndex < 1 Then bMove = False

                        Else
                            ' Addition binds tighter than &, so row 3 checks "comboField4".
                            If CType(Me.Controls.Item("comboField" & iConVal + 1), ComboBox).SelectedIndex < 1 Then bMove = False

                        End If

                    End If

                    ' A condition text box may move only when its own row has a field chosen and
                    ' an operator selected.
                    If bMove AndAlso sConName = "textWhere" Then
                        Dim ctField As ComboBox = CType(Me.Controls.Item("comboField" & iConVal), ComboBox)
                        Dim ctWhere As ComboBox = CType(Me.Controls.Item("comboWhere" & iConVal), ComboBox)
                        If ctField.SelectedIndex < 1 OrElse ctWhere.SelectedIndex = -1 Then bMove = False

                    End If

                    If bMove Then
                        If e.KeyCode = Keys.Up Then
                            iConVal -= 1
                        Else
                            iConVal += 1
                        End If

                        Me.Controls.Item(sConName & iConVal).Focus()
                    End If

                    ' The key is marked handled whether or not focus moved.
                    e.Handled = True

            End Select

        Catch ex As Exception

            ' Any error is shown in a message box titled with the form name.
            MsgBox(Err.Description, vbOKOnly, Me.Name & "_FormKeyDown")

        End Try

    End Sub


End Class
