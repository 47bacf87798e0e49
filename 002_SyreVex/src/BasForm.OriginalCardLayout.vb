' Builds a data-entry form's controls at run time from the layout records in PD_ORIG_CONTROL and
' the field-definition tables. A first pass copies each layout record into PD_CARD_CONTROL,
' indexed by field number, with the grid record in slot 999. A second pass creates labels,
' byte-limited text boxes, combo boxes filled by OleDb queries, check text boxes and one grid with
' a column per PD_DATATABLE_MASKDBL row, and it writes control names, IME modes and types back
' into PD_CARD_CONTROL. On the form named FRCard, a last pass turns each field's F_Setting text
' into print, furigana, postal and input-support codes. The form name, PD_SYORI.sMenuRet and
' PD_SYSTEM_SETTING.sSyskbn decide which fields get controls, so the mask tables and both
' connections must be loaded before the call.
Imports System.Data.OleDb

Partial Module BasForm

    ''' <summary>
    '''   画面読み込み処理
    ''' </summary>
    ''' <param name="ActForm">対象フォーム</param>
    ''' <remarks>コントロール位置・個数を決める。</remarks>
    Function PF_FORMORIGINAL_LOAD(ByRef ActForm As Form, ByRef prmDataCk As Boolean) As Boolean
        ' Any runtime error, such as a bad cast, a failed query or an out-of-range index, moves
        ' execution to the next statement. A field that fails is left half built rather than
        ' stopping the load.
        On Error Resume Next

        ' The return value is set to True here and is not assigned again in this function, so
        ' callers always receive True.
        PF_FORMORIGINAL_LOAD = True
        ' This is cleared so that only a カスタマ/ｶｽﾀﾏ setting found in the FRCard pass below can set
        ' it. If several fields carry that setting, the last one processed wins.
        PD_SYSTEM_SETTING.sYbCdCk = Nothing
        Dim Setting_Buffer As String = Nothing
        Dim Height_Buffer As Integer = 0
        Dim Width_Buffer As Integer = 0
        ' This stays 0 in this function and is copied into PD_CONTROLCOUNT after the build loop.
        Dim InsertCount As Integer = 0  'ｺﾝﾄﾛｰﾙ挿入位置
        Dim YbcdNo As Integer = 0
        Dim FieldNo As Integer = 0
        Dim GridFieldNo As Integer = 0
        Dim SpaceData() As String
        Dim dtMaskDbl As New DataTable
        Dim GridColType As Integer
        Dim gridCard As New CS_DATAGRIDVIEW
        Dim colText As DataGridViewTextBoxColumn
        Dim colCombo As DataGridViewComboBoxColumn
        Dim colCheck As DataGridViewCheckBoxColumn
        Dim strWork As String = Nothing                                                          '汎用

        PD_CONTROLCOUNT = 0

        'ｶｰﾄﾞ画面のコントロール設定
        ReDim PD_CARD_CONTROL(999)
        ' This first pass indexes the layout by field number so that later steps, and code
        ' elsewhere, can look up a field's settings as PD_CARD_CONTROL(FieldNo). Slots 0 to 999
        ' are available, and each sDATANO must fall in that range.
        IEnd_i = PD_ORIG_CONTROL.Length - 1
        For I = 0 To IEnd_i
            Select Case PD_ORIG_CONTROL(I).sTYPE
                Case 0, 100
                    '空の場合はスルー
                Case 110 'グリッド
                    ' Only one grid slot exists. If several records have type 110, the last one
                    ' overwrites the earlier ones.
                    PD_CARD_CONTROL(999) = PD_ORIG_CONTROL(I)
                Case Else
                    ' Records of type 0 and 100 are not indexed. A label therefore never
                    ' overwrites the input control that shares its field number.
                    PD_CARD_CONTROL(PD_ORIG_CONTROL(I).sDATANO) = PD_ORIG_CONTROL(I)
            End Select
        Next I

        With PD_SYSTEM_SETTING

            '引渡フォントにて設定
            ActForm.Font = PD_FONT_CARD

            ' The counter is incremented once per text, combo, check or grid control created
            ' below.
            PD_CONTROLCOUNT = 0

            ' Records are processed in array order. Keyboard order comes from each record's
            ' sTABINDEX, not from this loop.
            For Each PR_ORIG_CONTROLCOMMON As PC_FORMCONTROL_CONTEXT In PD_ORIG_CONTROL

                Select Case PR_ORIG_CONTROLCOMMON.sTYPE
                    Case 0 'ラベル
                        'マスタ取込でもーどはコントロール作成分岐
                        If "作業連番" = PR_ORIG_CONTROLCOMMON.sTEXT Then
                            ' On FRFind, and on the MS0401 menu, the 作業連番 label is skipped. Field
                            ' 501 is also excluded on those screens further down, so label and
                            ' field stay consistent.
                            If ActForm.Name = "FRFind" Or PD_SYORI.sMenuRet = "MS0401" Then 'ﾏｽﾀ取込　郵便番号更新
                                'ロケーションの対象外
                                Continue For
                            End If
                        Else
                            '2008.07.01追加
                            If "登録番号" = PR_ORIG_CONTROLCOMMON.sTEXT Then

                            Else
                                ' When sSyskbn is 3, a label is created only if PF_SIMPLEFIELD
                                ' returns a non-zero value for its field number. The 登録番号 label
                                ' bypasses this test and is always created.
                                If PD_SYSTEM_SETTING.sSyskbn = 3 Then
                                    If PF_SIMPLEFIELD(PR_ORIG_CONTROLCOMMON.sDATANO) = 0 Then
                                        Continue For
                                    End If
                                End If
                            End If

                        End If

                        Dim labelTit As New Label
                        With labelTit
                            ' Label names and tags carry the field number. For example, sDATANO 12
                            ' gives the name labelField12 and the tag "0012", which is a "0"
                            ' prefix followed by the number padded to three digits.
                            .Name = "labelField" & PR_ORIG_CONTROLCOMMON.sDATANO
                            .AutoSize = True
                            .Text = PR_ORIG_CONTROLCOMMON.sTEXT
                            .Font = PR_ORIG_CONTROLCOMMON.sFONT
                            .Height = CType(PR_ORIG_CONTROLCOMMON.sCTLHEIGHT - 1.0F, Integer)
                            .Width = CType(PR_ORIG_CONTROLCOMMON.sCTLWIDTH, Integer)
                            .ForeColor = PR_ORIG_CONTROLCOMMON.sFORECOLOR
                            .BackColor = PR_ORIG_CONTROLCOMMON.sBACKCOLOR
                            .BorderStyle = BorderStyle.None
                            .Tag = "0" & PR_ORIG_CONTROLCOMMON.sDATANO.ToString("000")
                            .Location = New System.Drawing.Point(CType(PR_ORIG_CONTROLCOMMON.sCTLLEFT, Integer), CType(PR_ORIG_CONTROLCOMMON.sCTLTOP, Integer))
                        End With
                        ActForm.Controls.Add(labelTit)

                        ' Labels are sent to the back and text boxes are brought to the front, so
                        ' where a label and an input overlap, the input stays clickable and
                        ' visible.
                        labelTit.SendToBack()
                        Continue For
                    Case 100 'グループボックス
                        Continue For

                    Case 110 'グリッド
                        'マスタ取込、カード入力データ入力、カード連結画面在籍変更ではグリッドは作成対象外
                        If PD_SYSTEM_SETTING.sSyskbn = 3 Then
                            ' When sSyskbn is 3, the grid and all its columns are skipped
                            ' entirely.
                            Continue For
                        End If

                        ' This is the grid's fixed slot, filled during the first pass.
                        FieldNo = 999

                    ' Types 120 to 129 are the codes this function assigns to grid columns below,
                    ' so records of those types produce no form control.
                    Case 120 To 129
                        Continue For
                    Case Else
                        '項目№
                        FieldNo = PR_ORIG_CONTROLCOMMON.sDATANO
                        '2008.07.01追加
                        If FieldNo <> 0 And FieldNo <> 501 Then

                            If PD_SYSTEM_SETTING.sSyskbn = 3 Then
                                If PF_SIMPLEFIELD(FieldNo) = 0 Then
                                    Continue For
                                End If
                            End If
                        End If

                End Select

                ' On FRFind, field 501 and the grid are not created.
                If ActForm.Name = "FRFind" Then
                    'ﾏｽﾀ取込の場合作成項目の制御
                    Select Case FieldNo
                        Case 501, 999
                            Continue For
                    End Select

                End If

                '描画項目別作成
                Select Case PD_SYORI.sMenuRet
                    Case "MS0401"
                        ' Under menu MS0401, field 501 gets no control. This matches the label
                        ' skip above.
                        If FieldNo = 501 Then
                            'ﾏｽﾀ取込　郵便番号更新は作業番号は参照
                            Continue For
                        End If
                End Select

                ' On FRFind, combo types 2, 3 and 5 are rewritten to type 1 in the shared
                ' PD_CARD_CONTROL entry. The Select below then builds a plain text box, and later
                ' readers of that entry also see type 1.
                If ActForm.Name = "FRFind" Then
                    'ロケーションコードを参照に
                    Select Case PR_ORIG_CONTROLCOMMON.sTYPE
                        Case 2, 3, 5
                            PD_CARD_CONTROL(FieldNo).sTYPE = 1
                    End Select
                End If

                'マスタ取込、カード入力データ入力、カード連結画面在籍変更はこの処理になる
                Select Case PD_CARD_CONTROL(FieldNo).sTYPE
                    Case 1, 6, 7, 8, 9
                        ' *** テキストボックス　入力学生用  ***
                        '------------------------------------------------------------
                        Dim textTxb As New CS_MaxByteTextBox

                        With textTxb
                            ' Field 501 is named textW_No, field 0 is named textD_No, and every
                            ' other field is named textField followed by its number. Code that
                            ' looks controls up by name depends on these exact names.
                            Select Case FieldNo
                                Case 501
                                    .Name = "textW_No"
                                Case 0
                                    .Name = "textD_No"
                                Case Else
                                    .Name = "textField" & FieldNo.ToString
                            End Select
                            .Font = PR_ORIG_CONTROLCOMMON.sFONT
                            ' The length limit is counted in bytes by the custom text box, using
                            ' the layout's sMAXDIGIT.
                            .MaxByteLength = PR_ORIG_CONTROLCOMMON.sMAXDIGIT
                            .ForeColor = PR_ORIG_CONTROLCOMMON.sFORECOLOR
                            .BackColor = PR_ORIG_CONTROLCOMMON.sBACKCOLOR
                            ' Only layouts with more than one line become multiline. Those boxes
                            ' take the record height minus 5; single-line boxes keep the height
                            ' that comes from their font.
                            If PR_ORIG_CONTROLCOMMON.sMULTILINELINE > 1 Then                    '20101028追加
                                .Multiline = True
                                .Height = CType(PR_ORIG_CONTROLCOMMON.sCTLHEIGHT - 5.0F, Integer)
                            Else
                                .Multiline = False
                            End If
                            .BorderStyle = BorderStyle.None
                            ' Text boxes are 4 pixels narrower than the record and are placed 3
                            ' pixels right and 5 pixels down from it, so they sit inside the drawn
                            ' cell. For example, a record at (100, 40) with width 80 gives a box
                            ' at (103, 45) with width 76.
                            .Width = CType(PR_ORIG_CONTROLCOMMON.sCTLWIDTH - 4.0F, Integer)
                            .TabIndex = PR_ORIG_CONTROLCOMMON.sTABINDEX
                            .Tag = FieldNo

                            PD_CARD_CONTROL(FieldNo).sCONTROLNAME = .Name

                            ' sALIGN 0 means left and 1 means right. Any other value centers the
                            ' text.
                            Select Case PR_ORIG_CONTROLCOMMON.sALIGN

                                Case 0
                                    .TextAlign = HorizontalAlignment.Left

                                Case 1
                                    .TextAlign = HorizontalAlignment.Right

                                Case Else
                                    .TextAlign = HorizontalAlignment.Center

                            End Select

                            ' Each recognized IME name is applied both to the control and to
                            ' sIntIMEMODE in the shared entry. An unrecognized or empty name
                            ' leaves both at their previous values.
                            Select Case PR_ORIG_CONTROLCOMMON.sIMEMODE

                                Case "ｵﾌ"
                                    .ImeMode = ImeMode.Off
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.Off
                                Case "ひらがな"
                                    .ImeMode = ImeMode.Hiragana
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.Hiragana
                                Case "全角ｶﾀｶﾅ"
                                    .ImeMode = ImeMode.Katakana
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.Katakana
                                Case "半角ｶﾀｶﾅ"
                                    .ImeMode = ImeMode.KatakanaHalf
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.KatakanaHalf
                                Case "全角英数"
                                    .ImeMode = ImeMode.AlphaFull
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.AlphaFull
                                Case "半角英数"
                                    .ImeMode = ImeMode.Alpha
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.Alpha

                            End Select
                            ' Fields 0 and 501 are fixed as numeric. Every other field takes
                            ' F_Type from PD_DATATABLE_MASKALL row sDATANO − 1, so that table must
                            ' hold field n at row n − 1.
                            Select Case PR_ORIG_CONTROLCOMMON.sDATANO
                                Case 0, 501                  '2011/09/12
                                    .DataType = "数値"

                                Case Else                                                                          '2011/02/02
                                    .DataType = PD_DATATABLE_MASKALL.Rows(PR_ORIG_CONTROLCOMMON.sDATANO - 1).Item("F_Type").ToString '2011/02/02
                            End Select
                            .Format = PR_ORIG_CONTROLCOMMON.sFORMATSTRING    'ﾌｫｰﾏｯﾄ

                            ' For text boxes the shared format string is cleared to Nothing. Combo
                            ' boxes store "" instead, further down.
                            PD_CARD_CONTROL(FieldNo).sFORMATSTRING = Nothing

                            If ActForm.Name <> "FRFind" Then
                                ' Field 0 is read-only and grayed on every form except FRFind,
                                ' where it stays editable. Field 501 is read-only on every form.
                                If FieldNo = 0 Then
                                    'データ№は入力不許可
                                    .Enabled = False
                                    .BackColor = SystemColors.ControlLight
                                End If
                            End If
                            If FieldNo = 501 Then
                                .Enabled = False
                                .BackColor = SystemColors.ControlLight
                            End If

                        End With

                        ActForm.Controls.Add(textTxb)
                        textTxb.BringToFront()
                        ' The location is set after the control is added to the form, using the
                        ' same inset described for the width.
                        textTxb.Location = New Point(CType(PR_ORIG_CONTROLCOMMON.sCTLLEFT + 3.0F, Integer), (CType(PR_ORIG_CONTROLCOMMON.sCTLTOP + 5.0F, Integer)))

                        '------------------------
                        PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1

                    Case 2, 3, 5
                        ' *** コンボボックス作成 ***
                        '------------------------------------------------------------
                        Dim comComb As New ComboBox

                        With comComb
                            .Name = "comboField" & FieldNo.ToString
                            .Font = PR_ORIG_CONTROLCOMMON.sFONT
                            .ForeColor = PR_ORIG_CONTROLCOMMON.sFORECOLOR
                            .DropDownStyle = ComboBoxStyle.DropDown
                            .FlatStyle = FlatStyle.Flat
                            ' Combo geometry is derived from the record's height. For example,
                            ' with height 20, width 100 and border width 1, the combo is 17 high
                            ' and 99 wide, and it sits 1 pixel right and 1 pixel down from the
                            ' record's corner.
                            .Height = CType(PR_ORIG_CONTROLCOMMON.sCTLHEIGHT - PR_ORIG_CONTROLCOMMON.sBORDERWIDTH * 3.0F, Integer)
                            .Width = CType(PR_ORIG_CONTROLCOMMON.sCTLWIDTH - PR_ORIG_CONTROLCOMMON.sCTLHEIGHT / 20.0F, Integer)
                            .TabIndex = PR_ORIG_CONTROLCOMMON.sTABINDEX
                            .Location = New Point(CType(PR_ORIG_CONTROLCOMMON.sCTLLEFT + PR_ORIG_CONTROLCOMMON.sCTLHEIGHT / 20.0F, Integer), CType(PR_ORIG_CONTROLCOMMON.sCTLTOP + PR_ORIG_CONTROLCOMMON.sCTLHEIGHT / 20.0F, Integer))
                            .MaxLength = PR_ORIG_CONTROLCOMMON.sMAXDIGIT
                            .Tag = FieldNo
                            ' This Select reads the IME name from PD_CARD_CONTROL(FieldNo), which
                            ' the first pass copied from the layout record. Unknown names leave
                            ' the IME mode unchanged.
                            Select Case PD_CARD_CONTROL(FieldNo).sIMEMODE

                                Case "ｵﾌ"
                                    .ImeMode = ImeMode.Off
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.Off
                                Case "ひらがな"
                                    .ImeMode = ImeMode.Hiragana
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.Hiragana
                                Case "全角ｶﾀｶﾅ"
                                    .ImeMode = ImeMode.Katakana
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.Katakana
                                Case "半角ｶﾀｶﾅ"
                                    .ImeMode = ImeMode.KatakanaHalf
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.KatakanaHalf
                                Case "全角英数"
                                    .ImeMode = ImeMode.AlphaFull
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.AlphaFull
                                Case "半角英数"
                                    .ImeMode = ImeMode.Alpha
                                    PD_CARD_CONTROL(FieldNo).sIntIMEMODE = ImeMode.Alpha

                            End Select
                            PD_CARD_CONTROL(FieldNo).sFORMATSTRING = ""
                            ' The F_Setting text comes from mask row sDATANO − 1, using the same
                            ' row-per-field rule as the data type.
                            Setting_Buffer = PD_DATATABLE_MASKALL.Rows(PR_ORIG_CONTROLCOMMON.sDATANO - 1).Item("F_Setting").ToString

                            PD_SQLWORK = Nothing
                            ' Every combo gets a fresh table. Each of the three queries below
                            ' aliases its text column as DropText so that one copy loop can read
                            ' them all.
                            PD_DATATABLE_HOJYO = New DataTable

                            Select Case PD_CARD_CONTROL(FieldNo).sTYPE
                                Case 2
                                    '20120209追加
                                    PD_SQLWORK = Setting_Buffer.Substring(Setting_Buffer.IndexOf("選択"))
                                    ' Type 2 expects the setting to contain 選択 followed by a list
                                    ' number. For example, a setting ending in 選択12 queries
                                    ' SHFDropList with ListNo=12, ordered by DropNo.
                                    PD_SQLWORK = "Select DropText From SHFDropList Where ListNo=" & CInt(PD_SQLWORK.Substring(2)) & " AND  Not -999999999 = DropNo ORDER BY DropNo"
                                    '補助用ｺﾝﾎﾞ
                                    PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)

                                Case 3
                                    '登録帳票名
                                    'データ接続
                                    PD_SQLWORK = "SELECT FormName as DropText FROM PPTable where Invisible = false ORDER BY FormNo"
                                    PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                    PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)

                                Case 5
                                    'メモ選択テキストを検索データに追加
                                    PD_SQLWORK = "SELECT Format(Mem_No,'00000') & ':' & Mem_Text As DropText FROM SHFMemo WHERE Mem_File Is Not Null ORDER BY Mem_No"
                                    PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)

                            End Select

                            '得られた項目をコンボボックスに設定する
                            ReDim SpaceData(PD_DATATABLE_HOJYO.Rows.Count)
                            ' The item array is one longer than the result, and slot 0 is a blank
                            ' entry so the user can clear the field. For example, 3 rows give the
                            ' items "", row 1, row 2, row 3.
                            SpaceData(0) = ""
                            IEnd_i = PD_DATATABLE_HOJYO.Rows.Count
                            For I = 0 To IEnd_i - 1
                                SpaceData(I + 1) = PD_DATATABLE_HOJYO.Rows(I).Item("DropText").ToString
                            Next
                            PD_DATATABLE_HOJYO.Dispose()

                            Select Case PD_CARD_CONTROL(FieldNo).sTYPE
                                Case 2, 5
                                    PDADAPTER_HOJYO.Dispose()
                                Case 3
                                    PDADAPTER_DATA.Dispose()
                            End Select
                            .Items.AddRange(SpaceData)

                            ' The shared entry records the combo's name so other code can find the
                            ' control from the field number.
                            PD_CARD_CONTROL(FieldNo).sCONTROLNAME = .Name

                        End With
                        ActForm.Controls.Add(comComb)
                        PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1

                    ' A check field is shown as a centered text box limited to 2 bytes with IME
                    ' off, rather than as a CheckBox.
                    Case 4
                        ' *** チェック表示用 テキストボックス作成 ***
                        Dim textTxb As New CS_MaxByteTextBox
                        With textTxb
                            .Name = "checkField" & FieldNo
                            .Font = PR_ORIG_CONTROLCOMMON.sFONT
                            .ForeColor = PR_ORIG_CONTROLCOMMON.sFORECOLOR
                            .MaxByteLength = 2
                            .Multiline = True
                            .BorderStyle = BorderStyle.None
                            ' The size and offset are one fifth of the record height. For example,
                            ' with height 20 and width 60, the box is 16 by 56 and placed 4 pixels
                            ' right and down.
                            .Height = CType(PR_ORIG_CONTROLCOMMON.sCTLHEIGHT - PR_ORIG_CONTROLCOMMON.sCTLHEIGHT / 5.0F, Integer)
                            .Width = CType(PR_ORIG_CONTROLCOMMON.sCTLWIDTH - PR_ORIG_CONTROLCOMMON.sCTLHEIGHT / 5.0F, Integer)
                            .TabIndex = PR_ORIG_CONTROLCOMMON.sTABINDEX
                            .Location = New Point(CType(PR_ORIG_CONTROLCOMMON.sCTLLEFT + PR_ORIG_CONTROLCOMMON.sCTLHEIGHT / 5.0F, Integer), CType(PR_ORIG_CONTROLCOMMON.sCTLTOP + PR_ORIG_CONTROLCOMMON.sCTLHEIGHT / 5.0F, Integer))
                            .TabIndex = PR_ORIG_CONTROLCOMMON.sTABINDEX
                            .Tag = FieldNo

                            PD_CARD_CONTROL(FieldNo).sCONTROLNAME = .Name

                            .TextAlign = HorizontalAlignment.Center
                            .ImeMode = ImeMode.Off
                            PD_CARD_CONTROL(FieldNo).sFORMATSTRING = Nothing
                        End With

                        ActForm.Controls.Add(textTxb)
                        PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1

                    Case 110
                        'グリッド
                        PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1
                        Dim FontSize As Size
                        Dim CharHeight As Integer
                        Dim CharWidth As Integer
                        ' PF_FORMCONTROLSIZE measures CN_CONTROLSIZE_CHECKSTRING in the grid font,
                        ' and dividing by the string's length gives an average character width.
                        ' For example, a measured width of 80 over 10 characters gives 8 pixels
                        ' per character.
                        FontSize = PF_FORMCONTROLSIZE(PR_ORIG_CONTROLCOMMON.sGRIDFONT, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing)
                        CharHeight = FontSize.Height
                        CharWidth = CInt(FontSize.Width / CN_CONTROLSIZE_CHECKSTRING.Length)

                        gridCard.Name = CN_CARDGRID
                        gridCard.Font = PR_ORIG_CONTROLCOMMON.sGRIDFONT
                        gridCard.EditMode = DataGridViewEditMode.EditOnEnter
                        gridCard.Height = CInt(PR_ORIG_CONTROLCOMMON.sCTLHEIGHT)
                        gridCard.Width = CInt(PR_ORIG_CONTROLCOMMON.sCTLWIDTH)
                        gridCard.Location = New Point(CInt(PR_ORIG_CONTROLCOMMON.sCTLLEFT), CInt(PR_ORIG_CONTROLCOMMON.sCTLTOP))
                        gridCard.TabIndex = PR_ORIG_CONTROLCOMMON.sTABINDEX
                        ' The grid is added to the form before its columns are built.
                        ActForm.Controls.Add(gridCard)

                        With gridCard
                            .BorderStyle = BorderStyle.None
                            .ScrollBars = ScrollBars.Both
                            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                            .AllowUserToAddRows = False
                            .AllowUserToDeleteRows = False
                            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
                            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
                            .ForeColor = PD_CARD_CONTROL(FieldNo).sFORECOLOR

                            '非表示列
                            colText = New DataGridViewTextBoxColumn
                            ' The hidden key columns are bound by DataPropertyName so a bound
                            ' table can supply them. W_No is left out under menu MS0401.
                            .Columns.Add(colText)
                            With .Columns(.Columns.Count - 1)
                                .Name = "AutoNo"
                                .DataPropertyName = "AutoNo"
                                .Visible = False
                            End With

                            If PD_SYORI.sMenuRet <> "MS0401" Then
                                colText = New DataGridViewTextBoxColumn
                                .Columns.Add(colText)
                                With .Columns(.Columns.Count - 1)
                                    .Name = "W_No"
                                    .DataPropertyName = "W_No"
                                    .Visible = False
                                End With
                            End If

                            colText = New DataGridViewTextBoxColumn
                            .Columns.Add(colText)
                            With .Columns(.Columns.Count - 1)
                                .Name = "D_No"
                                .DataPropertyName = "D_No"
                                .Visible = False
                            End With

                            colText = New DataGridViewTextBoxColumn
                            .Columns.Add(colText)
                            With .Columns(.Columns.Count - 1)
                                .Name = "L_No"
                                .DataPropertyName = "L_No"
                                .Visible = False
                            End With

                            '項目列
                            dtMaskDbl = PD_DATATABLE_MASKDBL
                            IEnd_i = dtMaskDbl.Rows.Count - 1
                            For I = 0 To IEnd_i
                                ' DirectCast does not convert types, so F_No must be stored as
                                ' Integer and F_Leng as Short. Otherwise the cast fails, and the
                                ' error handler skips the statement.
                                GridFieldNo = DirectCast(dtMaskDbl.Rows(I).Item("F_No"), Integer)
                                ' Each grid field is registered in the shared table as a used
                                ' field, with its own number and length, even though it has no
                                ' control of its own on the form.
                                PD_CARD_CONTROL(GridFieldNo).sUSE = True
                                PD_CARD_CONTROL(GridFieldNo).sDATANO = GridFieldNo
                                PD_CARD_CONTROL(GridFieldNo).sMAXDIGIT = DirectCast(dtMaskDbl.Rows(I).Item("F_Leng"), Short)

                                ' For grid fields, an unrecognized F_Ime value falls back to
                                ' ImeMode.Off, unlike text boxes and combos, which leave the IME
                                ' mode unchanged.
                                Select Case dtMaskDbl.Rows(I).Item("F_Ime").ToString
                                    Case "ひらがな"
                                        PD_CARD_CONTROL(GridFieldNo).sIntIMEMODE = ImeMode.Hiragana
                                    Case "全角ｶﾀｶﾅ"
                                        PD_CARD_CONTROL(GridFieldNo).sIntIMEMODE = ImeMode.Katakana
                                    Case "半角ｶﾀｶﾅ"
                                        PD_CARD_CONTROL(GridFieldNo).sIntIMEMODE = ImeMode.KatakanaHalf
                                    Case "全角英数"
                                        PD_CARD_CONTROL(GridFieldNo).sIntIMEMODE = ImeMode.AlphaFull
                                    Case "半角英数"
                                        PD_CARD_CONTROL(GridFieldNo).sIntIMEMODE = ImeMode.Alpha
                                    Case Else
                                        PD_CARD_CONTROL(GridFieldNo).sIntIMEMODE = ImeMode.Off
                                End Select

                                Setting_Buffer = dtMaskDbl.Rows(I).Item("F_Setting").ToString
                                ' In Visual Basic, comparing a string with Nothing treats Nothing
                                ' as an empty string, so both an empty and a missing setting go to
                                ' the F_Type branch.
                                If Nothing <> Setting_Buffer Then
                                    ' The 荷主番号 and 荷主ＣＤ words and full-width spaces are stripped
                                    ' first, so the two-character prefix test sees the code that
                                    ' follows them.
                                    If Setting_Buffer.Contains("荷主番号") Then
                                        Setting_Buffer = Setting_Buffer.Replace("荷主番号", "").Replace("　", "").Trim()
                                    End If
                                    If Setting_Buffer.Contains("荷主ＣＤ") Then
                                        Setting_Buffer = Setting_Buffer.Replace("荷主ＣＤ", "").Replace("　", "").Trim()
                                    End If

                                    '先頭２文字で判定
                                    Select Case Setting_Buffer.PadRight(2).Substring(0, 2)
                                        ' PadRight(2) lets a one-character setting reach the
                                        ' Select without Substring failing. Each grid column type
                                        ' is stored as 120 plus GridColType. For example, 選択 gives
                                        ' GridColType 2 and sTYPE 122.
                                        Case "選択"
                                            PD_CARD_CONTROL(GridFieldNo).sTYPE = 122
                                            GridColType = 2
                                        Case "参照"
                                            PD_CARD_CONTROL(GridFieldNo).sTYPE = 126
                                            GridColType = 6
                                        Case "荷参"
                                            PD_CARD_CONTROL(GridFieldNo).sTYPE = 127
                                            GridColType = 7
                                        Case "外参"
                                            PD_CARD_CONTROL(GridFieldNo).sTYPE = 128
                                            GridColType = 8
                                        Case Else
                                            ' 印刷ＰＦ can appear anywhere in the setting, not only at
                                            ' the start. It produces a combo of registered form
                                            ' names.
                                            If -1 < Setting_Buffer.IndexOf("印刷ＰＦ") Then
                                                PD_CARD_CONTROL(GridFieldNo).sTYPE = 123
                                                GridColType = 3
                                            Else
                                                PD_CARD_CONTROL(GridFieldNo).sTYPE = 121
                                                GridColType = 1
                                            End If
                                    End Select
                                Else
                                    ' With no setting, the column type comes from F_Type: メモ画像 or
                                    ' ﾒﾓ画像 gives 5, チェック gives 4, and anything else gives a plain
                                    ' text column.
                                    Select Case dtMaskDbl.Rows(I).Item("F_Type").ToString
                                        Case "メモ画像", "ﾒﾓ画像"
                                            PD_CARD_CONTROL(GridFieldNo).sTYPE = 125
                                            GridColType = 5
                                        Case "チェック"
                                            PD_CARD_CONTROL(GridFieldNo).sTYPE = 124
                                            GridColType = 4
                                        Case Else
                                            PD_CARD_CONTROL(GridFieldNo).sTYPE = 121
                                            GridColType = 1
                                    End Select
                                End If

                                ' Only GridColType 2 and 3 become combo columns and 4 becomes a
                                ' check-box column. Types 1, 5, 6, 7 and 8 all become text
                                ' columns.
                                Select Case GridColType
                                    Case 2, 3
                                        'コンボボックス列
                                        colCombo = New DataGridViewComboBoxColumn
                                        PD_SQLWORK = Nothing
                                        PD_DATATABLE_HOJYO = New DataTable

                                        Select Case GridColType
                                            Case 2
                                                PD_SQLWORK = Setting_Buffer.Substring(Setting_Buffer.IndexOf("選択"))
                                                PD_SQLWORK = "Select DropText From SHFDropList Where ListNo=" & CInt(PD_SQLWORK.Substring(2)) & " AND  Not -999999999 = DropNo ORDER BY DropNo"
                                                PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                                PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)

                                            Case 3
                                                PD_SQLWORK = "SELECT FormName as DropText FROM PPTable where Invisible = false ORDER BY FormNo"
                                                PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                                PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)

                                            Case 5
                                                PD_SQLWORK = "SELECT Format(Mem_No,'00000') & ':' & Mem_Text As DropText FROM SHFMemo WHERE Mem_File Is Not Null ORDER BY Mem_No"
                                                PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                                PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)

                                        End Select

                                        ' As in the form combo, slot 0 of the item list is a blank
                                        ' entry.
                                        ReDim SpaceData(PD_DATATABLE_HOJYO.Rows.Count)
                                        SpaceData(0) = ""
                                        IEnd_ii = PD_DATATABLE_HOJYO.Rows.Count
                                        For II = 0 To IEnd_ii - 1
                                            SpaceData(II + 1) = PD_DATATABLE_HOJYO.Rows(II).Item("DropText").ToString
                                        Next
                                        PD_DATATABLE_HOJYO.Dispose()

                                        Select Case GridColType
                                            Case 2, 5
                                                PDADAPTER_HOJYO.Dispose()
                                            Case 3
                                                PDADAPTER_DATA.Dispose()
                                        End Select
                                        colCombo.Items.AddRange(SpaceData)
                                        colCombo.FlatStyle = FlatStyle.Flat
                                        ' With DisplayStyle Nothing, the drop-down button is not
                                        ' drawn. The EditOnEnter mode set above opens the editor
                                        ' when a cell is entered.
                                        colCombo.DisplayStyle = DataGridViewComboBoxDisplayStyle.[Nothing]
                                        .Columns.Add(colCombo)

                                    Case 4
                                        'チェックボックス列
                                        colCheck = New DataGridViewCheckBoxColumn With {.FlatStyle = FlatStyle.Flat}
                                        .Columns.Add(colCheck)

                                    Case Else
                                        'テキスト列
                                        colText = New DataGridViewTextBoxColumn
                                        .Columns.Add(colText)
                                End Select

                                ' The column just added is always the last one. It is named and
                                ' bound as F plus the field number padded to three digits, so
                                ' field 7 maps to F007 in the bound data.
                                With .Columns(.Columns.Count - 1)
                                    .Name = "F" & GridFieldNo.ToString("000")
                                    .HeaderText = dtMaskDbl.Rows(I).Item("F_Name").ToString
                                    .DataPropertyName = "F" & GridFieldNo.ToString("000")
                                    ' The width is the character width times the field length. For
                                    ' example, 8 pixels times a length of 12 gives 96.
                                    ' Width_Buffer adds each width plus 1 pixel.
                                    .Width = CharWidth * DirectCast(dtMaskDbl.Rows(I).Item("F_Leng"), Short)
                                    Width_Buffer = Width_Buffer + .Width + 1

                                    Select Case dtMaskDbl.Rows(I).Item("F_Type").ToString
                                        Case "数値"
                                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                        Case "日付"
                                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        Case Else
                                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    End Select
                                    .SortMode = DataGridViewColumnSortMode.NotSortable

                                    ' The column's tag, and the header, name and width copied into
                                    ' the shared entry, let other code map between a grid column
                                    ' and its field number.
                                    .Tag = GridFieldNo
                                    PD_CARD_CONTROL(GridFieldNo).sTEXT = .HeaderText
                                    PD_CARD_CONTROL(GridFieldNo).sCONTROLNAME = .Name
                                    PD_CARD_CONTROL(GridFieldNo).sCTLWIDTH = .Width
                                End With
                                ' Grid fields take their font and colors from the grid itself, not
                                ' from a layout record.
                                PD_CARD_CONTROL(GridFieldNo).sFONT = .Font
                                PD_CARD_CONTROL(GridFieldNo).sGRIDFONT = .Font
                                PD_CARD_CONTROL(GridFieldNo).sREFERENCEFONT = .Font
                                PD_CARD_CONTROL(GridFieldNo).sFORECOLOR = .ForeColor
                                PD_CARD_CONTROL(GridFieldNo).sBACKCOLOR = .BackColor
                            Next

                            '管理列は非表示
                            IEnd_ii = .ColumnCount - 1
                            ' This pass hides the key columns by DataPropertyName again, covering
                            ' any column bound to those names.
                            For II = 0 To IEnd_ii
                                Select Case .Columns(II).DataPropertyName.ToString
                                    Case "AutoNo", "W_No", "D_No", "L_No"
                                        .Columns(II).Visible = False
                                End Select
                            Next

                            ' The header height follows the first row's height. Height_Buffer
                            ' counts every row's height plus 1 pixel per row, then adds the header
                            ' and a horizontal scroll bar.
                            .ColumnHeadersHeight = .Rows(0).Height
                            Height_Buffer = .Rows(0).Height * .Rows.Count + .Rows.Count
                            ' Width_Buffer, the column widths summed above, is extended by the row
                            ' header and a vertical scroll bar, giving the width needed to show
                            ' every column.
                            Width_Buffer = Width_Buffer + .RowHeadersWidth + SystemInformation.VerticalScrollBarWidth
                            Height_Buffer = Height_Buffer + .ColumnHeadersHeight + SystemInformation.HorizontalScrollBarHeight
                        End With

                End Select

            Next

            PD_CONTROLCOUNT = InsertCount

            'ワーク配列に格納し、UPZで許容文字数に設定
            If ActForm.Name = "FRCard" Then

                ' Only FRCard runs this pass. The loop covers mask rows 0 to basMask.Pb_MaskALLRow
                ' inclusive and writes into the entry for each row's F_No.
                For I = 0 To basMask.Pb_MaskALLRow
                    FieldNo = DirectCast(PD_DATATABLE_MASKALL.Rows(I).Item("F_No"), Integer)

                    Setting_Buffer = PD_DATATABLE_MASKALL.Rows(I).Item("F_Setting").ToString
                    With PD_CARD_CONTROL(FieldNo)
                        'ﾌｫｰﾑコントロールの初期設定
                        .sPRINTSET = 0          '印字設定
                        .sFURIKANASET = 0         'フリカナ連動モードkeypredcl.vbで使用する。
                        .sYUBINSET = ""         '郵便番号連動モード
                        .sINPUTSUPPORT = Nothing

                        If Setting_Buffer = Nothing Then
                            Continue For
                        Else

                            ' The four-character prefix is checked first. Any setting it does not
                            ' match falls through to the two-character prefixes under Case Else.
                            Select Case Setting_Buffer.PadRight(4).Substring(0, 4)

                                Case "印刷ＰＦ"
                                    .sPRINTSET = 1

                                Case "フリカナ"

                                    ' The rest of the setting must be numeric. For example, フリカナ5
                                    ' sets sFURIKANASET to 5, and a non-numeric rest leaves it at
                                    ' 0.
                                    strWork = Setting_Buffer.Replace("フリカナ", Nothing)
                                    If IsNumeric(strWork) = True Then
                                        .sFURIKANASET = CType(strWork, Integer)
                                    End If
                                Case "郵便番号"
                                    ' strWork is the setting from the fifth character on, and its
                                    ' first three characters must be numeric. For example, a
                                    ' 7-character setting 郵便番号123 gives sYUBINSET "0123".
                                    strWork = Setting_Buffer.PadRight(7).Substring(4)
                                    If IsNumeric(strWork.PadRight(3).Substring(0, 3)) = True Then
                                        If Setting_Buffer.Length = 7 Then   '7ケタ（〒あり）
                                            .sYUBINSET = "0" & strWork
                                        ElseIf Setting_Buffer.Length = 8 Then   '8ケタ（〒なし）
                                            .sYUBINSET = "1" & strWork.Substring(0, 3)
                                        Else
                                            Select Case Setting_Buffer.Length
                                                Case 10, 13, 16
                                                    'ｶｰﾄﾞ　コンボ有りﾀｲﾌﾟ
                                                    .sYUBINSET = "0" & strWork
                                                Case 11, 14, 17
                                                    'ｶｰﾄﾞ	コンボ無しﾀｲﾌﾟ
                                                    .sYUBINSET = "1" & strWork.Substring(0, 3) & strWork.Substring(4)
                                            End Select
                                        End If
                                    End If
                                    ' These two values are set for every 郵便番号 setting, even when
                                    ' the numeric check above fails.
                                    .sIMEMODE = "2"
                                    .sINPUTMASK = 4

                                Case "ｶｽﾀﾏ", "カスタマ"
                                    ' The code joins the F_No of PD_DATATABLE_MASKBAS row YbcdNo
                                    ' (still 0 here), padded to three digits, with the setting
                                    ' minus its ｶｽﾀﾏ/カスタマ word. For example, F_No 15 and ｶｽﾀﾏ3
                                    ' give "0153".
                                    PD_SYSTEM_SETTING.sYbCdCk = DirectCast(PD_DATATABLE_MASKBAS.Rows(YbcdNo).Item("F_No"), Integer).ToString("000") & Setting_Buffer.Replace("ｶｽﾀﾏ", Nothing).Replace("カスタマ", Nothing)

                                Case Else
                                    '先頭２文字で判定
                                    Select Case Setting_Buffer.PadRight(2).Substring(0, 2)
                                        Case "選択"
                                            .sINPUTSUPPORT = "1" & Setting_Buffer.Replace("選択", Nothing)
                                        Case "参照"
                                            .sINPUTSUPPORT = "2" & Setting_Buffer.Replace("参照", Nothing)
                                        Case "外参"
                                            strWork = Setting_Buffer.Replace("外参", Nothing)
                                            .sINPUTSUPPORT = "3" & strWork
                                        Case "荷参"
                                            strWork = Setting_Buffer.Replace("荷参", Nothing)
                                            .sINPUTSUPPORT = "4" & strWork
                                        Case "外部"
                                            strWork = Setting_Buffer.Replace("外部", Nothing)
                                            ' For 外部, the first three characters after the word
                                            ' are kept, then "I", then the field number padded to
                                            ' three digits. For example, 外部ABC on field 7 gives
                                            ' "5ABCI007".
                                            .sINPUTSUPPORT = "5" & strWork.Substring(0, 3) & "I" & .sDATANO.ToString("000")
                                        Case "住所"
                                            ' 住所 followed by a number sets the postal mode to "2"
                                            ' plus that number. A non-numeric rest leaves
                                            ' sYUBINSET empty.
                                            strWork = Setting_Buffer.Replace("住所", Nothing)
                                            If IsNumeric(strWork) = True Then
                                                .sYUBINSET = "2" & strWork
                                            End If

                                    End Select

                            End Select

                        End If
                    End With
                Next

            End If

        End With
        ' This is called once, after every control, including all combos, has been added to the
        ' form.
        PS_COMBOITEMHEIGHT(ActForm)

    End Function

End Module
