' Builds the entry controls of a card-style form at run time from the field definition table
' BasConst.PD_DATATABLE_MASKBAS, and fills the shared PD_CARD_CONTROL array with one settings slot
' per field number. A fixed registration-number label and box go first. Then each definition row
' gets a control kind (Sintype) from F_Type and F_Setting, becomes a text box or combo box with
' its own label, and is stacked below the previous row. Combo lists are read through the data and
' auxiliary connections, so both are opened before the loop. After the loop a menu code decides
' whether a work-number box is added and whether the registration-number box is enabled; False is
' returned on an empty definition table or any exception.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Partial Module BasForm

    ''' <summary>フォーム項目の追加処理</summary>
    Function PF_FORMDEFAULT_LOAD(ByRef ActFrm As System.Windows.Forms.Form, ByRef prmDataCk As Boolean) As Boolean

        'コントロール定義追加　プロシージャ

        'フォーム項目の追加処理　を行う

        PF_FORMDEFAULT_LOAD = True

        'sybkcd

        BasConst.PD_SYSTEM_SETTING.sYbCdCk = Nothing

        ' Starts as an empty table but is replaced further down by the shared mask definition
        ' table, so every row read in the loop comes from that shared instance.
        Dim ADtb As DataTable
        ADtb = New DataTable
        Dim sql_str As String
        sql_str = Nothing
        Dim sqlWork_str As String
        sqlWork_str = Nothing
        Dim F_Setting As String
        F_Setting = Nothing
        Dim F_Simp As String
        F_Simp = Nothing
        Dim connection_str As String
        connection_str = Nothing
        ' Sintype picks the control per row: 4 gives a read-only, centred, two-character text box;
        ' 0 and 11 to 14 give a normal text box; 1, 2, 3 and any other value give a drop-down
        ' combo box.
        Dim Sintype, sInputMask_Flg As Integer
        Dim iT_Top As Integer
        Dim iT_Index As Integer
        Dim strFILESAVEPASS As String
        ' The running Y position of the next row; each field row adds its control height plus one
        ' pixel, so a start of 10 and a registration box 20 high put the first field at 30.
        Dim iT_Top_Start As Integer = 10
        Dim iT_TOP_KEEP As Integer
        Dim iT_Left_NAME As Integer
        Dim strYubin As String
        Dim iT_Top_Start_1 As Integer
        Dim sImeMode As Integer
        Dim sImeMode_TXT As String
        sImeMode_TXT = Nothing
        Dim str As String
        str = Nothing
        Dim C_NAMELO As String
        C_NAMELO = Nothing

        Dim sizControl As Size
        Try
            '2018.07.12 ADD 高精細対応   タブインデックスの設定。
            Dim iTabIndex As Integer '現在コントロールに設定するTabIndex
            Dim dtF_Type As String '種類

            ' The form name drives later branches: "FRFind" forces plain types, the three
            ' card/dialog forms get formats, and "FRCard"/"FRCardSimp" also get setting decoding
            ' and the work-number box.
            Dim strNAME As String = ActFrm.Name

            'マスク基本を読込
            'SELECT MBas.F_No, MBas.F_Name, MBas.F_Type, MBas.F_Setting, MBas.F_InputMask, MBas.F_Ime, MBas.F_Simplicity FROM MBAS
            ADtb = BasConst.PD_DATATABLE_MASKBAS
            ' An empty definition table stops the load before any control is added or any
            ' connection is opened, and the caller gets False.
            If ADtb.Rows.Count = 0 Then
                MsgBox("現在選択されているデータにマスクテーブルが存在しません。" & vbCrLf & "他のデータを選択するか、項目設定をしてください")
                Return False
            End If

            ' Both connections are opened before the loop because combo boxes fill their lists
            ' from them; only the auxiliary connection is closed again at the end.
            If BasConst.PD_connection_DATA.State = ConnectionState.Closed Then
                BasConst.PD_connection_DATA.Open()
            End If
            If BasConst.PDCONNECTION_HOJYO.State = ConnectionState.Closed Then
                BasConst.PDCONNECTION_HOJYO.Open()
            End If

            'PDCONTROLCOUNTを０に
            BasConst.PD_CONTROLCOUNT = 0
            ' ReDim without Preserve clears every slot to its defaults, giving indexes 0 to 999:
            ' slot 0 is the registration number, slot 501 the work number, and every other slot is
            ' addressed by F_No, so an F_No above 999 raises an exception that ends in the Catch.
            ReDim BasConst.PD_CARD_CONTROL(999)

            'コントロールの幅・高さの設定
            Dim iCtlHeight As Integer
            Dim iCharWidth As Integer

            ' The measured size of the check string in the card font gives the common row height,
            ' and its width divided by the string length gives an average character width; for
            ' example, 240 pixels over 20 characters gives 12 pixels per character.
            sizControl = PF_FORMCONTROLSIZE(BasConst.PD_FONT_CARD, BasConst.CN_CONTROLSIZE_CHECKSTRING, 0, Nothing)
            iCtlHeight = sizControl.Height
            ' Convert.ToInt32 rounds a .5 quotient to the nearest even number, so 12.5 becomes 12.
            iCharWidth = Convert.ToInt32(sizControl.Width / BasConst.CN_CONTROLSIZE_CHECKSTRING.Length)

            'フォント設定
            ActFrm.Font = BasConst.PD_FONT_CARD
            ' The form font is set before controls are added so new controls without their own
            ' font take the card font.
            PS_DSPFONTSIZE(ActFrm)

            BasConst.PSetId = 0

            Dim LabelField As System.Windows.Forms.Label
            Dim CardTextBox As CS_MaxByteTextBox
            Dim FieldComboBox As System.Windows.Forms.ComboBox

            Dim ctlTextBox As System.Windows.Forms.TextBox
            Dim ctlViewCheckBox As System.Windows.Forms.CheckBox

            '*********************************************************************************************************************
            'ラベル登録番号設定
            LabelField = New System.Windows.Forms.Label
            ' The label width is the character width times IME_CMODE_ROMAN; that size is saved in
            ' sizControl and reused for every field label so all labels share one width.
            With LabelField
                .Name = "labelField0"
                .Text = "登録番号"
                .AutoSize = False
                .Location = New System.Drawing.Point(10, iT_Top_Start + 3)
                .Size = New System.Drawing.Size(iCharWidth * IME_CMODE_ROMAN, iCtlHeight)
                sizControl = .Size
            End With

            ActFrm.Controls.Add(LabelField)

            '*********************************************************************************************************************
            CardTextBox = New CS_MaxByteTextBox
            ' The registration-number box is always created, with Tag 0, and fills slot 0 as an
            ' 8-digit numeric field with input mask 1.
            With CardTextBox
                .Name = "textD_No"
                .TabIndex = 0
                ' Placed 6 pixels right of the label; its Left becomes iT_Left_NAME, the X
                ' position every later field control uses.
                .Location = New System.Drawing.Point(LabelField.Right + 6, iT_Top_Start)
                iT_Left_NAME = .Left
                iT_Top_Start_1 = .Top
                .Size = New System.Drawing.Size(iCharWidth * 8, iCtlHeight)
                .TextAlign = HorizontalAlignment.Right
                .Tag = 0
                .ImeMode = System.Windows.Forms.ImeMode.Off
                PD_CARD_CONTROL(0).sCONTROLNAME = .Name

                With PD_CARD_CONTROL(0)
                    .sUSE = True
                    .sDATANO = 0
                    .sDATANAME = "D_No"
                    .sTYPE = 1
                    .sDATATYPE = 0
                    .sTABINDEX = 0
                    .sMAXDIGIT = 8
                    .sINPUTMASK = 1
                End With

            End With
            ActFrm.Controls.Add(CardTextBox)
            PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1

            ' Only the box height is added here, without the one-pixel gap that field rows add.
            iT_Top = CardTextBox.Height
            iT_Top_Start = iT_Top_Start + iT_Top

            'Maskbasを基本にフォームに項目を追加するループの開始
            F_Simp = ""

            Dim iFieldNo As Integer

            ' The loop runs to basMask.Pb_MaskBasRow, so that value must not exceed
            ' ADtb.Rows.Count - 1 or Rows(I) throws.
            IEnd_i = basMask.Pb_MaskBasRow + 1
            For I = 0 To basMask.Pb_MaskBasRow

                F_Setting = ADtb.Rows(I).Item("F_Setting").ToString
                ' DirectCast needs F_No to hold a boxed Int32; any other numeric type throws
                ' InvalidCastException and aborts the whole load through the Catch.
                iFieldNo = DirectCast(ADtb.Rows(I).Item("F_No"), Integer)
                F_Simp = ADtb.Rows(I).Item("F_Simplicity").ToString()

                '2018.07.03 ADD 高細精対応
                If BasConst.PD_SYSTEM_SETTING.sSyskbn = 3 Then
                    ' When sSyskbn is 3, rows whose F_Simplicity is neither "表示" nor "編集" are
                    ' skipped entirely: no control, label, slot or count is produced.
                    If F_Simp <> "表示" And F_Simp <> "編集" Then
                        Continue For
                    End If
                End If

                'コントロールの作成

                If strNAME = "FRFind" Then
                    ' On the search form only check fields keep their kind; every other field
                    ' becomes a plain text box, so selection and reference settings are ignored
                    ' there.
                    If ADtb.Rows(I).Item("F_Type").ToString = "チェック" Then
                        Sintype = 4
                    Else
                        Sintype = 0
                    End If
                Else
                    ' Case Nothing also matches an empty setting, because VB string comparison
                    ' treats Nothing and "" as equal, and ToString of a DBNull column gives "".
                    Select Case F_Setting
                        Case Nothing
                            '2018.07.06 MOD 高精細

                            Select Case ADtb.Rows(I).Item("F_Type").ToString
                                Case "チェック"
                                    Sintype = 4
                                Case "メモ画像", "ﾒﾓ画像"
                                    Sintype = 3
                                Case Else
                                    Sintype = 0
                            End Select
                        Case Else
                            If F_Setting.Contains("荷主番号") Then F_Setting = F_Setting.Replace("荷主番号", "").Replace("　", "").Trim

                            If F_Setting.Contains("荷主ＣＤ") Then F_Setting = F_Setting.Replace("荷主ＣＤ", "").Replace("　", "").Trim

                            'F_Settingの参照識別-【　】
                            Select Case F_Setting.PadRight(2).Substring(0, 2)

                                ' The two-character prefix is taken after PadRight(2), so a
                                ' one-character setting still reaches Case Else instead of making
                                ' Substring throw.
                                Case "選択"
                                    Sintype = 1
                                Case "参照"
                                    Sintype = 11
                                Case "外参"
                                    Sintype = 12
                                Case "荷参"
                                    Sintype = 13
                                Case "外部"
                                    Sintype = 14
                                Case Else
                                    ' A setting without a known prefix becomes combo type 2 if
                                    ' "印刷ＰＦ" appears anywhere in it, otherwise a plain text box.
                                    If F_Setting.IndexOf("印刷ＰＦ") > -1 Then
                                        Sintype = 2
                                    Else
                                        Sintype = 0
                                    End If
                            End Select
                    End Select

                End If

                ' Each branch creates one control, fills its PD_CARD_CONTROL slot and sets iT_Top
                ' to the control height used to advance the row.
                Select Case Sintype

                    Case 4

                        ' The check kind is shown as a read-only text box two characters wide
                        ' rather than a CheckBox, and no TabIndex is assigned to it.
                        CardTextBox = New CS_MaxByteTextBox
                        With CardTextBox
                            PD_CARD_CONTROL(iFieldNo).sUSE = True
                            PD_CARD_CONTROL(iFieldNo).sDATANO = iFieldNo
                            PD_CARD_CONTROL(iFieldNo).sDATANAME = ADtb.Rows(I).Item("F_Name").ToString
                            .Name = "checkField" & iFieldNo
                            PD_CARD_CONTROL(iFieldNo).sCONTROLNAME = .Name
                            .Font = PD_FONT_CARD
                            .ForeColor = Color.Black
                            .BackColor = Color.White
                            .ImeMode = System.Windows.Forms.ImeMode.Off
                            .TextAlign = System.Windows.Forms.HorizontalAlignment.Center
                            .ReadOnly = True
                            .Size = New System.Drawing.Size(iCharWidth * 2, iCtlHeight)

                            iT_Top = .Height
                            .Location = New System.Drawing.Point(iT_Left_NAME, iT_Top_Start + 1)

                            ' Tag holds the field number, the same index used for the
                            ' PD_CARD_CONTROL slot.
                            .Tag = iFieldNo
                            '2018.07.03 ADD　高細精対応
                            If BasConst.PD_SYSTEM_SETTING.sSyskbn = 3 Then
                                If strNAME <> "FRFind" Then
                                    If F_Simp = "表示" Then
                                        .Enabled = False
                                    End If
                                End If
                            End If
                        End With

                        ActFrm.Controls.Add(CardTextBox)


                    Case 0, 11, 12, 13, 14
                        CardTextBox = New CS_MaxByteTextBox
                        With CardTextBox
                            PD_CARD_CONTROL(iFieldNo).sUSE = True
                            PD_CARD_CONTROL(iFieldNo).sDATANO = iFieldNo
                            PD_CARD_CONTROL(iFieldNo).sDATANAME = ADtb.Rows(I).Item("F_Name").ToString
                            .Name = "textField" & iFieldNo
                            PD_CARD_CONTROL(iFieldNo).sCONTROLNAME = .Name
                            .Tag = iFieldNo
                            .AutoSize = False
                            .TabIndex = iT_Index
                            ' DirectCast needs F_Leng stored as Int16; any other type throws and
                            ' ends the load in the Catch.
                            .MaxByteLength = DirectCast(ADtb.Rows(I).Item("F_Leng"), Short)
                            .Location = New System.Drawing.Point(iT_Left_NAME, iT_Top_Start + 1)
                            ' Width is the character width times the byte length plus two; for
                            ' example, F_Leng 20 with 8-pixel characters gives 176 pixels.
                            .Size = New System.Drawing.Size(iCharWidth * (.MaxByteLength + 2), iCtlHeight)
                            '2018.07.03 ADD　高細精対応
                            If BasConst.PD_SYSTEM_SETTING.sSyskbn = 3 Then
                                If strNAME <> "FRFind" Then
                                    If F_Simp = "表示" Then
                                        .Enabled = False
                                    End If
                                End If
                            End If

                            ' A box that would pass the main form width is cut to end 20 pixels
                            ' before that width and made 1.5 times taller and multiline; for
                            ' example, Left 100 on a 900-pixel form gives width 780, and height 20
                            ' becomes 30.
                            If .Right > PD_SIZE_MAINFORM.Width Then
                                .Width = PD_SIZE_MAINFORM.Width - .Left - 20
                                .Height = Convert.ToInt32(.Height * 1.5)
                                .Multiline = True
                            End If

                            iT_Top = .Height
                            ' Records the text box's MaxLength as the slot's digit limit.
                            PD_CARD_CONTROL(iFieldNo).sMAXDIGIT = .MaxLength


                            '-------------------------------------------------------------------------------------------------
                            'フォーマット関連設定開始

                            '指定入力フィールドの書式を設定する
                            If (strNAME = "FRCard") Or (strNAME = "DialogNifSet") Or strNAME = "FRCardSimp" Then

                                'フォーマットマスク取得
                                strYubin = ADtb.Rows(I).Item("F_InputMask").ToString

                                ' Only FRCard, DialogNifSet and FRCardSimp reach this; on other
                                ' forms sDATATYPE and sFORMATSTRING keep the defaults from the
                                ' ReDim.
                                Select Case ADtb.Rows(I).Item("F_Type").ToString
                                    Case "数値"
                                        PD_CARD_CONTROL(iFieldNo).sDATATYPE = 1
                                        PD_CARD_CONTROL(iFieldNo).sINPUTMASK = 2

                                        .TextAlign = HorizontalAlignment.Right
                                    Case "日付"
                                        PD_CARD_CONTROL(iFieldNo).sDATATYPE = 2
                                        PD_CARD_CONTROL(iFieldNo).sINPUTMASK = 3
                                        .TextAlign = HorizontalAlignment.Center
                                        ' An empty mask on a date or date-time field falls back to
                                        ' a default format, while for other types any mask in the
                                        ' table is discarded.
                                        If strYubin = Nothing Then strYubin = "yyyy/MM/dd"

                                    Case "日時"
                                        PD_CARD_CONTROL(iFieldNo).sDATATYPE = 4
                                        PD_CARD_CONTROL(iFieldNo).sINPUTMASK = 3
                                        .TextAlign = HorizontalAlignment.Center
                                        If strYubin = Nothing Then strYubin = "yyyy/MM/dd HH:mm:ss"

                                    Case Else
                                        PD_CARD_CONTROL(iFieldNo).sDATATYPE = 0

                                        .TextAlign = HorizontalAlignment.Left
                                        strYubin = Nothing
                                End Select
                                .DataType = ADtb.Rows(I).Item("F_Type").ToString

                                .Format = strYubin
                                PD_CARD_CONTROL(iFieldNo).sFORMATSTRING = strYubin

                            End If

                            'TEXTボックスのImemodeを設定
                            Select Case ADtb.Rows(I).Item("F_Type").ToString
                                ' This runs for every form and sets the input mask again, so forms
                                ' that skipped the block above still get 2 for numbers, 3 for
                                ' dates and 0 otherwise.
                                Case "数値"
                                    PD_CARD_CONTROL(iFieldNo).sINPUTMASK = 2
                                Case "日付"
                                    PD_CARD_CONTROL(iFieldNo).sINPUTMASK = 3
                                Case "日時"
                                    PD_CARD_CONTROL(iFieldNo).sINPUTMASK = 3

                                Case Else
                                    PD_CARD_CONTROL(iFieldNo).sINPUTMASK = 0
                            End Select

                            ' InStr returns the match position, which Option Strict Off treats as
                            ' True when non-zero, so a setting containing "郵便番号" anywhere gets
                            ' mask 4.
                            If InStr(F_Setting, "郵便番号") Then PD_CARD_CONTROL(iFieldNo).sINPUTMASK = 4
                            sImeMode_TXT = ADtb.Rows(I).Item("F_Ime").ToString
                            ' F_Ime accepts either a digit code or the mode name; an empty or
                            ' unknown value turns the IME off. The combo branch repeats this
                            ' mapping, so both must change together.
                            Select Case sImeMode_TXT

                                Case "2", "ひらがな"
                                    .ImeMode = System.Windows.Forms.ImeMode.Hiragana
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.Hiragana
                                Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                                    .ImeMode = System.Windows.Forms.ImeMode.Katakana
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.Katakana

                                Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                                    .ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.KatakanaHalf

                                Case "5", "全角英数"
                                    .ImeMode = System.Windows.Forms.ImeMode.AlphaFull
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.AlphaFull

                                Case "6", "半角英数"
                                    .ImeMode = System.Windows.Forms.ImeMode.Alpha
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.Alpha

                                Case Else
                                    .ImeMode = System.Windows.Forms.ImeMode.Off
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.Off

                            End Select
                        End With
                        ActFrm.Controls.Add(CardTextBox)


                    Case Else

                        ' Kinds 1, 2, 3 and any unlisted value become editable drop-down combos.
                        FieldComboBox = New System.Windows.Forms.ComboBox

                        With FieldComboBox
                            PD_CARD_CONTROL(iFieldNo).sUSE = True
                            PD_CARD_CONTROL(iFieldNo).sDATANO = iFieldNo
                            PD_CARD_CONTROL(iFieldNo).sDATANAME = ADtb.Rows(I).Item("F_Name").ToString
                            .Name = "comboField" & iFieldNo
                            PD_CARD_CONTROL(iFieldNo).sCONTROLNAME = .Name
                            .Tag = iFieldNo
                            .DropDownStyle = ComboBoxStyle.DropDown
                            .MaxLength = DirectCast(ADtb.Rows(I).Item("F_Leng"), Short)
                            ' Width is the character width times MaxLength plus four; for example,
                            ' F_Leng 10 with 8-pixel characters gives 112 pixels.
                            .Size = New System.Drawing.Size(iCharWidth * (.MaxLength + 4), iCtlHeight)
                            iT_Top = .Height
                            .Location = New System.Drawing.Point(iT_Left_NAME, iT_Top_Start + 1)
                            str = ADtb.Rows(I).Item("F_Ime").ToString
                            Select Case str

                                Case "2", "ひらがな"
                                    .ImeMode = System.Windows.Forms.ImeMode.Hiragana
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.Hiragana
                                Case "3", "全角カタカナ", "全角ｶﾀｶﾅ"
                                    .ImeMode = System.Windows.Forms.ImeMode.Katakana
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.Katakana
                                Case "4", "半角カタカナ", "半角ｶﾀｶﾅ"
                                    .ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.KatakanaHalf
                                Case "5", "全角英数"
                                    .ImeMode = System.Windows.Forms.ImeMode.AlphaFull
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.AlphaFull
                                Case "6", "半角英数"
                                    .ImeMode = System.Windows.Forms.ImeMode.Alpha
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.Alpha
                                Case Else
                                    .ImeMode = System.Windows.Forms.ImeMode.Off
                                    PD_CARD_CONTROL(iFieldNo).sIntIMEMODE = System.Windows.Forms.ImeMode.Off
                            End Select

                            ' The query text and result table are shared module state, reset for
                            ' each combo so a kind with no query gets a list holding only the
                            ' empty entry.
                            PD_SQLWORK = Nothing

                            PD_DATATABLE_HOJYO = New DataTable

                            Select Case Sintype
                                Case 1
                                    ' Keeps the text from "選択" onward and reads the list number
                                    ' from its third character on; "選択7" queries ListNo=7, and a
                                    ' non-numeric remainder makes CInt throw.
                                    PD_SQLWORK = Mid(F_Setting, InStr(F_Setting, "選択"))

                                    PD_SQLWORK = "Select DropText From SHFDropList Where ListNo=" & CInt(Mid(PD_SQLWORK, 3)) _
                                            & " AND " & " Not -999999999 = DropNo" & " ORDER BY DropNo"

                                    '補助マスタ読込み
                                    PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                    ' The drop-list rows come from the auxiliary connection opened
                                    ' before the loop.
                                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)

                                Case 2
                                    ' Type 2 lists form names from the data connection instead of
                                    ' the auxiliary one.
                                    PD_SQLWORK = "SELECT FormName as DropText FROM PPTable ORDER BY FormNo"
                                    PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                    PDADAPTER_DATA.Fill(PD_DATATABLE_HOJYO)

                                Case 3

                                    ' Type 3 lists only memos that have a file, as the number
                                    ' padded to five digits, a colon and the text; Mem_No 12 with
                                    ' text "abc" becomes "00012:abc".
                                    PD_SQLWORK = "SELECT Format(Mem_No,'00000') & ':' & Mem_Text As DropText FROM SHFMemo WHERE Mem_File Is Not Null ORDER BY Mem_No"
                                    PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)

                            End Select

                            Dim sCombo() As String
                            ' The array is one longer than the row count and index 0 is empty, so
                            ' every list starts with an empty entry followed by the query rows in
                            ' order.
                            ReDim sCombo(PD_DATATABLE_HOJYO.Rows.Count)
                            sCombo(0) = ""

                            IEnd_ii = PD_DATATABLE_HOJYO.Rows.Count - 1
                            For II = 0 To IEnd_ii
                                sCombo(II + 1) = PD_DATATABLE_HOJYO.Rows(II).Item("DropText").ToString
                            Next

                            ' The table and the adapter created for this kind are disposed once
                            ' their text has been copied into sCombo.
                            PD_DATATABLE_HOJYO.Dispose()
                            Select Case Sintype
                                Case 1, 3
                                    PDADAPTER_HOJYO.Dispose()
                                Case 2
                                    PDADAPTER_DATA.Dispose()
                            End Select

                            .Items.AddRange(sCombo)

                            .TabIndex = iT_Index
                            .TabStop = True

                            '2018.07.03 ADD　高細精対応
                            If BasConst.PD_SYSTEM_SETTING.sSyskbn = 3 Then
                                If strNAME <> "FRFind" Then
                                    If F_Simp = "表示" Then
                                        .Enabled = False
                                    End If
                                End If
                            End If

                        End With
                        ActFrm.Controls.Add(FieldComboBox)
                        iT_Top = FieldComboBox.Height

                End Select

                '*********************************************************************************************************************
                'ラベル設定
                LabelField = New System.Windows.Forms.Label
                ' Each field label reuses the saved label size and sits 4 pixels below the row
                ' top; its Tag joins Sintype and the three-digit field number, so Sintype 11 with
                ' F_No 7 gives "11007".
                With LabelField
                    .Name = "labelField" & iFieldNo
                    .Size = sizControl
                    .Location = New System.Drawing.Point(10, iT_Top_Start + 4)
                    ' Reads the caption from PD_DATATABLE_MASKBAS, the same table assigned to
                    ' ADtb.
                    .Text = PD_DATATABLE_MASKBAS.Rows(I).Item("F_Name").ToString
                    .Tag = Sintype.ToString & iFieldNo.ToString("000")
                End With

                ActFrm.Controls.Add(LabelField)

                'フォームの名前がFrCardの時のみ設定内容を把握しPD_CARD_CONTROLに保存
                If strNAME = "FRCard" Or strNAME = "FRCardSimp" Then
                    ' On the two card forms the print, reading, postal and input-support values
                    ' are cleared and then decoded from F_Setting.
                    With PD_CARD_CONTROL(iFieldNo)
                        .sPRINTSET = 0
                        .sFURIKANASET = 0
                        .sYUBINSET = ""
                        .sINPUTSUPPORT = Nothing

                        If F_Setting <> Nothing Then
                            ' The first four characters pick print, reading, postal or customer
                            ' settings; anything else falls through to the two-character keywords.
                            Select Case F_Setting.PadRight(4).Substring(0, 4)
                                Case "印刷ＰＦ"
                                    .sPRINTSET = 1
                                Case "フリカナ"
                                    ' The digits after "フリカナ" become sFURIKANASET, so "フリカナ12"
                                    ' stores 12 and a non-numeric remainder leaves 0.
                                    C_NAMELO = F_Setting.Replace("フリカナ", Nothing)

                                    If IsNumeric(C_NAMELO) Then .sFURIKANASET = Int32.Parse(C_NAMELO)
                                Case "郵便番号"

                                    ' The postal value depends on the setting length: 7 gives "0"
                                    ' plus the three-character remainder, 8 gives "1" plus its
                                    ' first three, 10/13/16 give "0" plus the whole remainder, and
                                    ' 11/14/17 give "1" plus the first three and the text after
                                    ' the fourth; so "郵便番号012" gives "0012" and "郵便番号0123" gives
                                    ' "1012".
                                    C_NAMELO = F_Setting.Substring(4)
                                    If IsNumeric(C_NAMELO.PadRight(3).Substring(0, 3)) Then
                                        If F_Setting.Length = 7 Then
                                            .sYUBINSET = "0" & C_NAMELO
                                        ElseIf F_Setting.Length = 8 Then
                                            .sYUBINSET = "1" & C_NAMELO.Substring(0, 3)
                                        Else
                                            Select Case F_Setting.Length
                                                Case 10, 13, 16
                                                    .sYUBINSET = "0" & C_NAMELO
                                                Case 11, 14, 17
                                                    .sYUBINSET = "1" & C_NAMELO.Substring(0, 3) & C_NAMELO.Substring(4)

                                            End Select
                                        End If

                                    End If
                                    ' These two are set for every postal setting, even when the
                                    ' digit check fails and sYUBINSET stays empty.
                                    .sIMEMODE = "2"
                                    .sINPUTMASK = 4
                                Case "ｶｽﾀﾏ", "カスタマ"
                                    ' Stores the field number as three digits plus the setting
                                    ' without its prefix in the shared system settings, so F_No 5
                                    ' with "カスタマ010" gives "005010"; a later row of this kind
                                    ' overwrites an earlier one.
                                    PD_SYSTEM_SETTING.sYbCdCk = DirectCast(PD_DATATABLE_MASKBAS.Rows(I).Item("F_No"), Integer).ToString("000") & F_Setting.Replace("ｶｽﾀﾏ", Nothing).Replace("カスタマ", Nothing)
                                Case Else

                                    Select Case F_Setting.PadRight(2).Substring(0, 2)

                                        Case "住所"
                                            ' "住所" followed by three digits becomes "2" plus those
                                            ' digits, so "住所015" gives "2015"; a non-numeric
                                            ' remainder leaves sYUBINSET empty.
                                            C_NAMELO = F_Setting.Replace("住所", Nothing).PadRight(3).Substring(0, 3)
                                            If IsNumeric(C_NAMELO) Then
                                                .sYUBINSET = "2" & C_NAMELO
                                            End If
                                        Case "選択"
                                            ' sINPUTSUPPORT starts with a kind digit from 1 to 5
                                            ' followed by the rest of the setting, so "参照012"
                                            ' gives "2012".
                                            .sINPUTSUPPORT = "1" & F_Setting.Replace("選択", Nothing)
                                        Case "参照"
                                            .sINPUTSUPPORT = "2" & F_Setting.Replace("参照", Nothing)
                                        Case "外参"
                                            C_NAMELO = F_Setting.Replace("外参", Nothing)
                                            .sINPUTSUPPORT = "3" & C_NAMELO
                                        Case "荷参"
                                            C_NAMELO = F_Setting.Replace("荷参", Nothing)
                                            .sINPUTSUPPORT = "4" & C_NAMELO
                                        Case "外部"
                                            C_NAMELO = F_Setting.Replace("外部", Nothing)
                                            ' The external kind keeps only three characters of the
                                            ' remainder, then "I" and the data number as three
                                            ' digits; "外部045" on field 8 gives "5045I008", and a
                                            ' remainder shorter than three characters throws.
                                            .sINPUTSUPPORT = "5" & C_NAMELO.Substring(0, 3) & "I" & .sDATANO.ToString("000")
                                    End Select

                            End Select

                            If F_Setting.IndexOf("カーソル") > -1 Then
                            End If
                        End If

                    End With

                End If

                ' Advances by the height of the control just placed plus a one-pixel gap.
                iT_Top_Start = iT_Top_Start + iT_Top + 1 '行間を１）
                ' Counts the registration box plus every field that got a control; rows skipped by
                ' the sSyskbn filter are not counted.
                PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1

            Next

            '*********************************************************************************************************************
            iFieldNo = iFieldNo + 1

            'メニューによる処理分岐
            Select Case PD_SYORI.sMenuRet

                ' For these menu codes the card forms get a disabled work-number box and a locked
                ' registration box, while other forms get the registration box enabled and in the
                ' tab order.
                Case "MS0101", "MS0201", "MS0301"
                    If strNAME = "FRCard" Or strNAME = "FRCardSimp" Then
                        ' ws作業連番
                        CardTextBox = New CS_MaxByteTextBox
                        With CardTextBox

                            ' Slot 501 is filled here for W_No regardless of the definition rows.
                            PD_CARD_CONTROL(501).sUSE = True
                            PD_CARD_CONTROL(501).sDATANO = 501
                            PD_CARD_CONTROL(501).sDATANAME = "W_No"
                            .Name = "textW_No"
                            .Tag = 501
                            .Size = New System.Drawing.Size(iCharWidth * 8, iCtlHeight)
                            .Location = New System.Drawing.Point(iT_Left_NAME, iT_Top_Start + 1)

                            .TextAlign = HorizontalAlignment.Right
                            .ImeMode = System.Windows.Forms.ImeMode.Off

                            strYubin = Nothing
                            .TabStop = False
                            .Enabled = False
                        End With

                        ActFrm.Controls.Add(CardTextBox)
                        PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1

                        '*********************************************************************************************************************
                        'ラベル設定
                        LabelField = New System.Windows.Forms.Label
                        With LabelField
                            ' The label name uses iFieldNo after the loop, which is one more than
                            ' the F_No of the last row processed.
                            .Name = "labelField" & iFieldNo
                            .Size = sizControl
                            .Location = New System.Drawing.Point(10, iT_Top_Start + 4)
                            .Text = "作業連番"
                        End With

                        ActFrm.Controls.Add(LabelField)


                        ' The row advance uses iT_Top left from the last field control, not the
                        ' height of the work-number box.
                        iT_Top_Start = iT_Top_Start + iT_Top
                        iT_Index = iT_Index + 1
                        iT_Top_Start_1 = iT_Top_Start_1 + iT_TOP_KEEP

                        With ActFrm.Controls("textD_No")
                            .TabStop = False
                            .Enabled = False
                        End With
                    Else

                        With DirectCast(ActFrm.Controls("textD_No"), TextBox)
                            .TabStop = True
                            .Enabled = True
                        End With
                    End If


                ' This menu code locks the registration box on every form.
                Case "MS0401"
                    With ActFrm.Controls("textD_No")
                        .TabStop = False
                        .Enabled = False
                    End With

                Case Else

            End Select

            PS_COMBOITEMHEIGHT(ActFrm)
            PF_FORMDEFAULT_LOAD = True
            ' Only the auxiliary connection is closed here; the data connection stays as it is.
            If PDCONNECTION_HOJYO.State = ConnectionState.Open Then PDCONNECTION_HOJYO.Close()

        Catch ex As Exception
            ' Any failure, such as a bad cast, a missing column or a database error, shows
            ' Err.Description titled with the function name and returns False; controls already
            ' added stay on the form.
            MsgBox(Err.Description, , "PF_FORMDEFAULT_LOAD")
            If PDCONNECTION_HOJYO.State = ConnectionState.Open Then PDCONNECTION_HOJYO.Close()
            PF_FORMDEFAULT_LOAD = False
            Exit Function
        End Try
    End Function

End Module
