' Builds the columns of a DataGridView for the calling form, and records a settings entry for each
' column in the shared PD_CARD_CONTROL array, indexed by a field number. Control runs in a fixed
' order. First come the base grid properties. Then come leading columns chosen by the form's Name,
' then the D_No column, then one column per row of the mask table, then an optional W_No column
' and a hidden AutoNo column. Last, when sGridLayout is on, saved widths, visibility and order
' from SMGridLayout are applied. The work shares PD_SQLWORK, the adapters, the PD_DATATABLE_*
' tables and PD_SYSTEM_SETTING with the rest of the program.
Imports System.Data.OleDb


Partial Module BasForm
    ''' <summary>
    ''' Columns are only ever added, never removed, so the grid is expected to have no columns yet.
    ''' Fixed columns go into fixed PD_CARD_CONTROL slots: 501 to 505, 0 and 999. Each mask column
    ''' goes into the slot equal to its F_No.
    ''' </summary>
    Public Sub PS_GRIDLOAD(ByRef ActFrm As System.Windows.Forms.Form, ByRef ActGrd As CS_DATAGRIDVIEW, ByRef ActMsk As DataTable)
        Dim LT_MASKBAS As New DataTable
        Dim LW_MASKNO As Integer
        Dim LW_YBMENU1 As New ToolStripMenuItem
        Dim LW_YBMENU2 As ToolStripMenuItem
        Dim LW_CKWIDTH As Integer
        Dim LW_CONTROLSIZE As System.Drawing.Size
        Dim LW_TEXTWIDTH As Integer = 0
        Dim LW_HEIGTH As Integer = 0
        ' ReDim without Preserve throws away every entry from earlier calls and leaves slots 0 to
        ' 999. Every index used below, including each mask F_No, must fall in that range, or the
        ' indexing throws.
        ReDim PD_CARD_CONTROL(999)
        Dim CA_NEWTEXT As System.Windows.Forms.DataGridViewTextBoxColumn   'テキストボックス
        Dim CA_NEWCOMBO As System.Windows.Forms.DataGridViewComboBoxColumn '選択欄
        Dim CA_NEWCHECK As System.Windows.Forms.DataGridViewCheckBoxColumn 'チェックボックス
        Dim LW_CMBHEADER() As String
        Dim LW_ColumnNo As Integer = 0  '処理対象列
        Dim LW_YBVIEW As Integer
        Dim LW_ColumnDNo As Integer = 0 '処理対象列
        Dim LW_DisplayIndex As Integer = 0 '表示位置

        '--------------------------------------------------------------------------------------------------
        '　処理内容：データグリッドビュー作成
        '--------------------------------------------------------------------------------------------------
        ActGrd.EditMode = DataGridViewEditMode.EditOnEnter 'データグリッドの入力時にコントロールが入る
        ' Measures the check string in the list font so the width per character can be derived on
        ' the next line.
        LW_CONTROLSIZE = PF_FORMCONTROLSIZE(PD_FONT_LIST, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing) '項目の幅を求める
        ' Average width of one character, used as the unit for every column width below. The `/`
        ' gives a Double that is rounded into the Integer. For example, 125 px over 12 characters
        ' gives 10.42, which is stored as 10.
        LW_CKWIDTH = LW_CONTROLSIZE.Width / CN_CONTROLSIZE_CHECKSTRING.Length
        Dim LW_MSGTEXT As String = Nothing
        Dim LW_CTLNAME As String = Nothing
        Dim LW_CTLWIDTH As Single = 0
        Dim LW_MAXCELL As Integer = 0
        Dim LW_CTLTYPE As Integer = 0
        Dim LW_XRTYPE As Byte = 0
        Dim LW_BACKCOLOR As Color = Nothing
        Dim LW_FORECOLOR As Color = Nothing
        Dim LW_WORKNUMBER As String = Nothing
        '基本プロパティ設定

        With ActGrd

            .Enabled = True
            .ScrollBars = System.Windows.Forms.ScrollBars.Both
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing '高さ固定
            ' The header height is fixed at 1.2 times the text height; for example, a 15 px text
            ' gives 18 px.
            .ColumnHeadersHeight = PF_TEXTHEIGHT(PD_FONT_LIST) * 1.2 '2023.4.5　高さ1.2倍に変更
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.[False] '折り返しを行わない（必須）
            LW_HEIGTH = .ColumnHeadersHeight '2023.4.5　追記
            .AllowUserToAddRows = False '追加を行わない
            .AllowUserToDeleteRows = False '削除を行わない
            .AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
            .AutoGenerateColumns = False '列の自動生成を行わない
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None '行は自動調整しない（行の高さは少し下の一行にて指定）
            ' Rows are kept at the measured text height because AutoSizeRowsMode was set to None
            ' just above.
            .RowTemplate.Height = LW_CONTROLSIZE.Height '行の高さ
            ' Users may drag columns to reorder them. The saved layout applied at the end can also
            ' set DisplayIndex.
            .AllowUserToOrderColumns = True '列の入れ替えを許可。（表示を見やすくするため）
            ' The grid's own colours are captured once and copied into each PD_CARD_CONTROL entry
            ' filled in below, except slots 501 and 999. Those two slots take colours straight
            ' from ActGrd.
            LW_BACKCOLOR = .BackgroundColor
            LW_FORECOLOR = .ForeColor

            ' Keeps a reference to the mask table as it is at entry. The FRList branch further
            ' down assigns a new table to PD_DATATABLE_MASKBAS, but this loop still reads the
            ' table held here, so the reload only affects later users of the global.
            LT_MASKBAS = PD_DATATABLE_MASKBAS
            ' Both update forms get the date, memo and registration-date columns. Only fRUpdateSet
            ' also gets the leading check column.
            Select Case ActFrm.Name
                Case "fRUpdateSet", "dRUpdateRun" '指定更新条件設定
                    If ActFrm.Name = "fRUpdateSet" Then '指定更新条件設定の場合
                        ''フラグ項目の追加
                        CA_NEWCHECK = New System.Windows.Forms.DataGridViewCheckBoxColumn
                        ' Each block adds a column and then configures it as the last item in
                        ' Columns, which relies on Add appending at the end.
                        .Columns.Add(CA_NEWCHECK) 'コントロール追加
                        With .Columns(.Columns.Count - 1) 'フラグ項目の設定
                            .Name = "Update_Check"
                            .HeaderText = "処理"
                            ' LW_DisplayIndex counts visible positions from 0. It is advanced
                            ' after every added column so the columns appear in the order they are
                            ' created here.
                            .DisplayIndex = LW_DisplayIndex '表示順位置
                            .DataPropertyName = "Update_Check" '読込時は必ずこの名称の項目も読み込んでくる
                            ' Width is a multiple of the average character width. For example, a
                            ' 10 px unit gives 60 px here.
                            .Width = LW_CKWIDTH * 6 '幅
                            LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '中央の場所見出し
                            .SortMode = DataGridViewColumnSortMode.Automatic
                            ' The Tag holds the same number as the PD_CARD_CONTROL slot filled
                            ' next, which links the column to its settings entry.
                            .Tag = 505
                            '通常配列にコントロールの設定
                            LW_MSGTEXT = .HeaderText.ToString
                            LW_CTLNAME = .Name.ToString
                            LW_CTLWIDTH = .Width
                        End With
                        ' Fills slot 505 with the header text, name and width just read from the
                        ' column, plus font, colours and input limits.
                        With PD_CARD_CONTROL(505)
                            .sUSE = True
                            .sDATANO = 505
                            .sMAXDIGIT = 10 '項目の桁数
                            .sIMEMODE = "ｵﾌ"
                            .sTEXT = LW_MSGTEXT
                            .sCONTROLNAME = LW_CTLNAME
                            .sCTLWIDTH = LW_CTLWIDTH
                            .sFONT = PD_FONT_LIST
                            .sGRIDFONT = PD_FONT_LIST
                            .sREFERENCEFONT = PD_FONT_LIST
                            .sFORECOLOR = LW_FORECOLOR
                            .sBACKCOLOR = LW_BACKCOLOR
                        End With
                        ' Advanced only inside this If, so the date column below takes position 0
                        ' on dRUpdateRun and position 1 on fRUpdateSet.
                        LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
                    End If
                    '通常項目の追加
                    '指定更新日
                    CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                    ' Update_Date is stored in slot 502, with a 10-character limit and a 10-unit
                    ' width.
                    .Columns.Add(CA_NEWTEXT) 'コントロール追加
                    With .Columns(.Columns.Count - 1)
                        .Name = "Update_Date"
                        .HeaderText = "指定更新日"
                        .DisplayIndex = LW_DisplayIndex '表示順位置

                        .DataPropertyName = "Update_Date"
                        ' The width is sized for 10 characters to match the sMAXDIGIT of 10 set
                        ' below.
                        .Width = LW_CKWIDTH * 10 '幅
                        LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '中央の場所見出し
                        .SortMode = DataGridViewColumnSortMode.Automatic
                        ' Slots 502, 503 and 504 are fixed for these three columns whatever the
                        ' mask table holds. A mask field with the same F_No would overwrite them
                        ' later in the loop.
                        .Tag = 502
                        '通常配列にコントロールの設定
                        LW_MSGTEXT = .HeaderText.ToString
                        LW_CTLNAME = .Name.ToString
                        LW_CTLWIDTH = .Width
                    End With
                    ' The header text and width are copied from the column only after it has been
                    ' configured, so the slot always matches what is shown.
                    With PD_CARD_CONTROL(502)
                        .sUSE = True
                        .sDATANO = 502
                        .sMAXDIGIT = 10 '項目の桁数
                        .sIMEMODE = "ｵﾌ"
                        .sTEXT = LW_MSGTEXT
                        .sCONTROLNAME = LW_CTLNAME
                        .sCTLWIDTH = LW_CTLWIDTH
                        .sFONT = PD_FONT_LIST
                        .sGRIDFONT = PD_FONT_LIST
                        .sREFERENCEFONT = PD_FONT_LIST
                        .sFORECOLOR = LW_FORECOLOR
                        .sBACKCOLOR = LW_BACKCOLOR
                    End With
                    LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
                    'メモ項目
                    CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                    .Columns.Add(CA_NEWTEXT) 'コントロール追加
                    With .Columns(.Columns.Count - 1)
                        .Name = "Update_Text"
                        .HeaderText = "更新メモ"
                        .DisplayIndex = LW_DisplayIndex '表示順位置
                        .DataPropertyName = "Update_Text"
                        ' The memo column is three times as wide as the date columns, matching its
                        ' 30-digit limit.
                        .Width = LW_CKWIDTH * 30 '幅
                        LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .SortMode = DataGridViewColumnSortMode.Automatic
                        .Tag = 503
                        '通常配列にコントロールの設定
                        LW_MSGTEXT = .HeaderText.ToString
                        LW_CTLNAME = .Name.ToString
                        LW_CTLWIDTH = .Width
                    End With
                    With PD_CARD_CONTROL(503)
                        .sUSE = True
                        .sDATANO = 503
                        ' This is the only fixed column given a Japanese text IME mode. The other
                        ' fixed columns use the off setting.
                        .sMAXDIGIT = 30 '項目の桁数
                        .sIMEMODE = "ひらがな"
                        .sTEXT = LW_MSGTEXT
                        .sCONTROLNAME = LW_CTLNAME
                        .sCTLWIDTH = LW_CTLWIDTH
                        .sFONT = PD_FONT_LIST
                        .sGRIDFONT = PD_FONT_LIST
                        .sREFERENCEFONT = PD_FONT_LIST
                        .sFORECOLOR = LW_FORECOLOR
                        .sBACKCOLOR = LW_BACKCOLOR
                    End With
                    LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
                    '登録日
                    CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                    ' Set_Date is added last in the update-form group and takes slot 504.
                    .Columns.Add(CA_NEWTEXT) 'コントロール追加
                    With .Columns(.Columns.Count - 1)
                        .Name = "Set_Date"
                        .DisplayIndex = LW_DisplayIndex '表示順位置
                        .HeaderText = "登録日"
                        .DataPropertyName = "Set_Date"
                        .Width = LW_CKWIDTH * 10 '幅
                        LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '中央の場所見出し
                        .SortMode = DataGridViewColumnSortMode.Automatic
                        .Tag = 504
                        '通常配列にコントロールの設定
                        LW_MSGTEXT = .HeaderText.ToString
                        LW_CTLNAME = .Name.ToString
                        LW_CTLWIDTH = .Width
                    End With
                    With PD_CARD_CONTROL(504)
                        .sUSE = True
                        .sDATANO = 504
                        .sMAXDIGIT = 10 '項目の桁数
                        .sIMEMODE = "ｵﾌ"
                        .sTEXT = LW_MSGTEXT
                        .sCONTROLNAME = LW_CTLNAME
                        .sCTLWIDTH = LW_CTLWIDTH

                        .sFONT = PD_FONT_LIST
                        .sGRIDFONT = PD_FONT_LIST
                        .sREFERENCEFONT = PD_FONT_LIST
                        .sFORECOLOR = LW_FORECOLOR
                        .sBACKCOLOR = LW_BACKCOLOR
                    End With
                    LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
                Case Else
            End Select
            ' FRList gets a read-only "process" marker column at the current position. Its
            ' settings go into slot 0.
            If "FRList" = ActFrm.Name Then
                CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                .Columns.Add(CA_NEWTEXT) 'コントロール追加
                With .Columns(.Columns.Count - 1)
                    .Name = "PrintCheck"
                    .DisplayIndex = LW_DisplayIndex '表示順位置
                    .HeaderText = "処理"
                    .DataPropertyName = "PrintCheck"
                    .Width = LW_CKWIDTH * 5 '幅
                    LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '中央の場所見出し
                    ' Read-only, so users cannot type into the marker. Its value comes only from
                    ' the bound data.
                    .ReadOnly = True
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    ' LW_ColumnNo is still 0 here. PrintCheck, COM, RAKUSOPOST, RAKUSOFADR and
                    ' D_No all write slot 0, so each overwrites the previous one and D_No, written
                    ' last, is what remains there.
                    .Tag = LW_ColumnNo
                    '通常配列にコントロールの設定
                    LW_MSGTEXT = .HeaderText.ToString
                    LW_CTLNAME = .Name.ToString
                    LW_CTLWIDTH = .Width
                End With
                ' Slot 0 records a 2-digit limit and sDATANO 0 for this column, until D_No
                ' overwrites it below.
                With PD_CARD_CONTROL(LW_ColumnNo)
                    .sUSE = True
                    .sDATANO = 0
                    .sMAXDIGIT = 2 '項目の桁数
                    .sTEXT = LW_MSGTEXT
                    .sCONTROLNAME = LW_CTLNAME
                    .sCTLWIDTH = LW_CTLWIDTH
                    .sFONT = PD_FONT_LIST
                    .sGRIDFONT = PD_FONT_LIST
                    .sREFERENCEFONT = PD_FONT_LIST
                    .sFORECOLOR = LW_FORECOLOR
                    .sBACKCOLOR = LW_BACKCOLOR
                End With
                LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
            End If
            'データクリアの場合　郵便番号と住所が混在の場合に入力項目を追加する
            If "DrDataCleanResult" = ActFrm.Name Then
                'コンポーネント
                CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                ' The comment column on the data-clean result form is always added. Its header
                ' text is read from the run-message XML using the form name and the COMMENT key.
                .Columns.Add(CA_NEWTEXT) 'コントロール追加
                With .Columns(.Columns.Count - 1)
                    .Name = "COM"
                    .DisplayIndex = LW_DisplayIndex '表示順位置
                    ' Takes the InnerText of the node PF_GETXMLSELECTNODES returns, so a missing
                    ' message entry surfaces as an error here.
                    .HeaderText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", ActFrm.Name, "Form",
                                             "Text" & PF_XMLSTRING_INDEX("COMMENT"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                    .DataPropertyName = "COMMENT"
                    .Width = LW_CKWIDTH * 10 '幅
                    LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .ReadOnly = True
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .Tag = LW_ColumnNo
                    '通常配列にコントロールの設定
                    LW_MSGTEXT = .HeaderText.ToString
                    LW_CTLNAME = .Name.ToString
                    LW_CTLWIDTH = .Width
                End With
                With PD_CARD_CONTROL(LW_ColumnNo)
                    .sUSE = True
                    .sDATANO = 0
                    .sMAXDIGIT = 2 '項目の桁数
                    .sTEXT = LW_MSGTEXT
                    .sCONTROLNAME = LW_CTLNAME
                    .sCTLWIDTH = LW_CTLWIDTH
                    .sFONT = PD_FONT_LIST
                    .sGRIDFONT = PD_FONT_LIST
                    .sREFERENCEFONT = PD_FONT_LIST
                    .sFORECOLOR = LW_FORECOLOR
                    .sBACKCOLOR = LW_BACKCOLOR
                End With
                ' Counts the non-null values of RAKUSOPOST in the result table. The column is
                ' added only when at least one row has one.
                PD_SQLWORK = "Select Count(*) From DwDataDATACLEAN Where RAKUSOPOST Is not Null"
                ' The scalar result is parsed as text into a number, so any count above 0 adds the
                ' column.
                If 0 < Double.Parse(PF_EXECUTESCALAR(PD_SQLWORK, 1, False)) Then
                    CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                    .Columns.Add(CA_NEWTEXT) 'コントロール追加
                    With .Columns(.Columns.Count - 1)
                        ' Here the position is advanced before it is used, not after. With COM at
                        ' 0, RAKUSOPOST takes 1 and RAKUSOFADR takes 2, and the increment after
                        ' the End If then leaves 3 for D_No. With neither optional column, D_No
                        ' gets 1.
                        LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
                        .Name = "RAKUSOPOST"
                        .DisplayIndex = LW_DisplayIndex '表示順位置
                        .HeaderText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", ActFrm.Name, "Form",
                                             "Text" & PF_XMLSTRING_INDEX("RAKUSOPOST"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                        .DataPropertyName = "RAKUSOPOST"
                        .Width = LW_CKWIDTH * 15 '幅
                        LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .ReadOnly = True
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .Tag = LW_ColumnNo
                        '通常配列にコントロールの設定
                        LW_MSGTEXT = .HeaderText.ToString
                        LW_CTLNAME = .Name.ToString
                        LW_CTLWIDTH = .Width
                    End With
                    With PD_CARD_CONTROL(LW_ColumnNo)
                        .sUSE = True
                        .sDATANO = 0
                        .sMAXDIGIT = 2 '項目の桁数
                        .sTEXT = LW_MSGTEXT
                        .sCONTROLNAME = LW_CTLNAME
                        .sCTLWIDTH = LW_CTLWIDTH
                        .sFONT = PD_FONT_LIST
                        .sGRIDFONT = PD_FONT_LIST
                        .sREFERENCEFONT = PD_FONT_LIST
                        .sFORECOLOR = LW_FORECOLOR
                        .sBACKCOLOR = LW_BACKCOLOR
                    End With
                End If
                PD_SQLWORK = "Select Count(*) From DwDataDATACLEAN Where RAKUSOFADR Is not Null"
                ' Same test as above for RAKUSOFADR. Its column is placed after RAKUSOPOST when
                ' both exist.
                If 0 < Double.Parse(PF_EXECUTESCALAR(PD_SQLWORK, 1, False)) Then
                    CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                    .Columns.Add(CA_NEWTEXT) 'コントロール追加
                    With .Columns(.Columns.Count - 1)
                        LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
                        .Name = "RAKUSOFADR"
                        .DisplayIndex = LW_DisplayIndex '表示順位置
                        .HeaderText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", ActFrm.Name, "Form",
                                             "Text" & PF_XMLSTRING_INDEX("RAKUSOFADR"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                        .DataPropertyName = "RAKUSOFADR"
                        .Width = LW_CKWIDTH * 15 '幅
                        LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        .ReadOnly = True
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                        .Tag = LW_ColumnNo
                        '通常配列にコントロールの設定
                        LW_MSGTEXT = .HeaderText.ToString
                        LW_CTLNAME = .Name.ToString
                        LW_CTLWIDTH = .Width
                    End With
                    With PD_CARD_CONTROL(LW_ColumnNo)
                        .sUSE = True
                        .sDATANO = 0
                        .sMAXDIGIT = 2 '項目の桁数
                        .sTEXT = LW_MSGTEXT
                        .sCONTROLNAME = LW_CTLNAME
                        .sCTLWIDTH = LW_CTLWIDTH
                        .sFONT = PD_FONT_LIST
                        .sGRIDFONT = PD_FONT_LIST
                        .sREFERENCEFONT = PD_FONT_LIST
                        .sFORECOLOR = LW_FORECOLOR
                        .sBACKCOLOR = LW_BACKCOLOR
                    End With
                End If
                ' Moves past the last column added in this block, COM or one of the two optional
                ' columns, so D_No is placed after it.
                LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
            End If

            '登録番号(一覧画面用)
            CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
            ' The registration-number column D_No is common to every form. It is added only when
            ' no column of that name is present yet.
            If Not .Columns.Contains("D_No") Then
                .Columns.Add(CA_NEWTEXT) 'コントロール追加
            End If
            With .Columns(.Columns.Count - 1)
                .Name = "D_No"
                .DisplayIndex = LW_DisplayIndex '表示順位置
                .HeaderText = "登録番号"
                .DataPropertyName = "D_No"
                .Width = LW_CKWIDTH * 8 '幅
                LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '右よせ見出し
                .ReadOnly = True
                ' Read-only everywhere except FRList, where D_No can be edited.
                If "FRList" = ActFrm.Name Then
                    .ReadOnly = False
                End If
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .Tag = LW_ColumnNo
                '通常配列にコントロールの設定
                LW_MSGTEXT = .HeaderText.ToString
                LW_CTLNAME = .Name.ToString
                LW_CTLWIDTH = .Width
            End With
            ' Slot 0 ends up holding the D_No settings: an 8-digit limit and sDATANO 0.
            With PD_CARD_CONTROL(LW_ColumnNo)
                .sUSE = True
                .sDATANO = 0
                .sMAXDIGIT = 8 '項目の桁数
                .sTEXT = LW_MSGTEXT
                .sCONTROLNAME = LW_CTLNAME
                .sCTLWIDTH = LW_CTLWIDTH
                .sFONT = PD_FONT_LIST
                .sGRIDFONT = PD_FONT_LIST
                .sREFERENCEFONT = PD_FONT_LIST
                .sFORECOLOR = LW_FORECOLOR
                .sBACKCOLOR = LW_BACKCOLOR
            End With
            LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
            ' FRList reloads the global mask table, keeping only rows with F_DNP False, ordered by
            ' F_No. The loop below still uses the table captured at the start.
            If "FRList" = ActFrm.Name Then
                ' A new DataTable replaces the old reference, so a caller holding the previous
                ' table keeps its own copy of the rows.
                PD_DATATABLE_MASKBAS = New DataTable
                PD_SQLWORK = "Select * From SMMask Where F_DNP=False Order By F_No"
                PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                PDADAPTER_DATA.Fill(PD_DATATABLE_MASKBAS)
            End If
            '案件準備　マスク情報読込

            IEnd_i = LT_MASKBAS.Rows.Count - 1
            ' One grid column per mask row, in the table's row order. An empty mask table adds no
            ' field columns.
            For I = 0 To IEnd_i
                '行
                LW_MASKNO = LT_MASKBAS.Rows(I).Item("F_No")
                LW_MSGTEXT = LT_MASKBAS.Rows(I).Item("F_Name").ToString
                ' The column name and DataPropertyName are built from the field number padded to
                ' three digits. For example, field 7 becomes F007, so the bound data must use that
                ' column name.
                LW_CTLNAME = "F" & LW_MASKNO.ToString("000")
                ' F_Leng is the field's length in characters. It sets both the column width and
                ' sMAXDIGIT.
                LW_MAXCELL = LT_MASKBAS.Rows(I).Item("F_Leng")
                Dim LW_BIKOU As String = Nothing
                ' On FRGrid every field is shown as a plain text column and its F_Setting text is
                ' not read. Other forms choose the column kind from F_Setting and F_Type.
                Select Case ActFrm.Name
                    ' LW_BIKOU stays Nothing here, so the setting-based options after the column
                    ' is created are skipped for FRGrid.
                    Case "FRGrid"    'グリッド設定
                        LW_YBVIEW = 1
                    Case Else

                        '非表示項目はここに調整で処理不可
                        LW_BIKOU = LT_MASKBAS.Rows(I).Item("F_Setting").ToString
                        ' In VB, comparing a String to Nothing with = also matches the empty
                        ' string. DBNull.ToString gives an empty string, so a null F_Setting takes
                        ' this branch too.
                        If Nothing = LW_BIKOU Then
                            Dim LW_WORK As String
                            ' With no setting, only F_Type decides the column. A memo-image type
                            ' gives a combo column (kind 5), a check type gives a checkbox column
                            ' (kind 4), and anything else gives text (kind 1).
                            LW_WORK = LT_MASKBAS.Rows(I).Item("F_Type").ToString
                            Select Case LW_WORK
                                Case "メモ画像", "ﾒﾓ画像"
                                    LW_CTLTYPE = 125
                                    LW_YBVIEW = 5
                                Case "チェック"
                                    LW_CTLTYPE = 124
                                    LW_YBVIEW = 4
                                Case Else
                                    LW_CTLTYPE = 121
                                    LW_YBVIEW = 1
                            End Select
                        Else
                            '表示対象項目の設定
                            If LW_BIKOU.Contains("荷主番号") Then
                                ' Removes the keyword and any full-width spaces before the keyword
                                ' prefix is read. A setting that held only these words becomes
                                ' empty and falls through to plain text.
                                LW_BIKOU = LW_BIKOU.Replace("荷主番号", "").Replace("　", "").Trim
                            End If
                            ' Same stripping for the second keyword. The stripped text is also
                            ' what the later option parsing reads.
                            If LW_BIKOU.Contains("荷主ＣＤ") Then
                                LW_BIKOU = LW_BIKOU.Replace("荷主ＣＤ", "").Replace("　", "").Trim
                            End If

                            ' PadRight(2) keeps Substring(0, 2) from throwing when the setting is
                            ' shorter than two characters. For example, "選択12" gives the prefix
                            ' "選択".
                            Dim LW_BINAINF As String = LW_BIKOU.PadRight(2).Substring(0, 2)
                            '選択項目（リスト）
                            Select Case LW_BINAINF
                                ' A list selection shows a combo column (kind 2), filled from the
                                ' drop list whose number follows the prefix.
                                Case "選択"
                                    LW_CTLTYPE = 122
                                    LW_YBVIEW = 2
                                ' The three reference kinds (6, 7 and 8) show plain text columns.
                                ' Each builds a menu item named "Reference" plus the field number,
                                ' for example Reference7 for field 7, captioned with the field
                                ' name.
                                Case "参照"
                                    LW_CTLTYPE = 126
                                    LW_YBVIEW = 6
                                    ' Only the most recent reference item is kept in LW_YBMENU1.
                                    ' Nothing in this method adds these items to a menu.
                                    LW_YBMENU2 = New ToolStripMenuItem
                                    LW_YBMENU2.Name = "Reference" & LW_MASKNO.ToString
                                    LW_YBMENU2.Tag = "Reference" & LW_MASKNO.ToString
                                    LW_YBMENU2.Text = "参照設定" & "(" & LW_MSGTEXT & ")"
                                    LW_YBMENU1 = LW_YBMENU2
                                Case "外参"
                                    LW_CTLTYPE = 127
                                    LW_YBVIEW = 7
                                    LW_YBMENU2 = New ToolStripMenuItem
                                    LW_YBMENU2.Name = "Reference" & LW_MASKNO.ToString
                                    LW_YBMENU2.Tag = "Reference" & LW_MASKNO.ToString
                                    LW_YBMENU2.Text = "外参設定" & "(" & LW_MSGTEXT & ")"
                                    LW_YBMENU1 = LW_YBMENU2
                                Case "荷参"
                                    LW_CTLTYPE = 128
                                    LW_YBVIEW = 8
                                    LW_YBMENU2 = New ToolStripMenuItem
                                    LW_YBMENU2.Name = "Reference" & LW_MASKNO.ToString
                                    LW_YBMENU2.Tag = "Reference" & LW_MASKNO.ToString
                                    LW_YBMENU2.Text = "荷参設定" & "(" & LW_MSGTEXT & ")"
                                    LW_YBMENU1 = LW_YBMENU2
                                Case Else
                                    ' The print keyword is searched anywhere in the setting here.
                                    ' The sPRINTSET check further down matches it only as the
                                    ' first four characters.
                                    If 0 <= LW_BIKOU.IndexOf("印刷ＰＦ") Then
                                        LW_CTLTYPE = 123
                                        LW_YBVIEW = 3
                                    Else
                                        LW_CTLTYPE = 121
                                        LW_YBVIEW = 1
                                    End If
                            End Select

                        End If
                End Select
                '見出し：フィールド名称
                Select Case LW_YBVIEW
                    ' Kinds 2, 3 and 5 become combo columns. Their items are the DropText values
                    ' loaded by the query for that kind.
                    Case 2, 3, 5 'リスト,印刷項目
                        CA_NEWCOMBO = New System.Windows.Forms.DataGridViewComboBoxColumn
                        PD_SQLWORK = Nothing
                        ' A fresh table is made for each combo field and is disposed once its
                        ' values have been copied out.
                        PD_DATATABLE_HOJYO = New DataTable
                        Select Case LW_YBVIEW
                            Case 2 'リスト,印刷項目
                                ' Cuts the setting from the selection keyword onward. The text
                                ' after the two keyword characters must convert with CInt, or an
                                ' exception is thrown.
                                PD_SQLWORK = LW_BIKOU.Substring(LW_BIKOU.IndexOf("選択"))
                                ' For example, "選択12" gives ListNo=12. Rows whose DropNo equals
                                ' -999999999 are left out, and the rest are ordered by DropNo.
                                PD_SQLWORK = "Select DropText From SHFDropList Where ListNo=" & CInt(PD_SQLWORK.Substring(2)) & " AND  Not -999999999 = DropNo ORDER BY DropNo"
                                PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                            Case 3 '印刷項目
                                PD_SQLWORK = "SELECT FormName as DropText FROM PPTable ORDER BY FormNo"
                                PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                            Case 5 'メモ画像
                                ' Lists only memos that have a file. Each item joins the 5-digit
                                ' memo number and its text, so memo 12 with text abc becomes
                                ' "00012:abc".
                                PD_SQLWORK = "SELECT Format(Mem_No,'00000') & ':' & Mem_Text As DropText FROM SHFMemo WHERE Mem_File Is Not Null ORDER BY Mem_No"
                                PDADAPTER_HOJYO = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
                                PDADAPTER_HOJYO.Fill(PD_DATATABLE_HOJYO)
                        End Select
                        ' ReDim to Rows.Count gives Rows.Count + 1 elements. Slot 0 holds an empty
                        ' choice and the values follow from slot 1. For example, 3 rows give 4
                        ' items.
                        ReDim LW_CMBHEADER(PD_DATATABLE_HOJYO.Rows.Count)
                        LW_CMBHEADER(0) = ""
                        ' With no rows, IEnd_ii is -1, the loop does not run, and the combo holds
                        ' only the empty item.
                        IEnd_ii = PD_DATATABLE_HOJYO.Rows.Count - 1
                        For II = 0 To IEnd_ii
                            LW_CMBHEADER(II + 1) = PD_DATATABLE_HOJYO.Rows(II).Item("DropText").ToString
                        Next II
                        ' The values are already copied into LW_CMBHEADER, so the table can be
                        ' disposed before the items are added.
                        PD_DATATABLE_HOJYO.Dispose()
                        Select Case LW_YBVIEW
                            Case 2, 5
                                PDADAPTER_HOJYO.Dispose()
                            Case 3
                                PDADAPTER_HOJYO.Dispose()
                        End Select
                        ' The empty first item lets a cell be set back to blank from the list.
                        CA_NEWCOMBO.Items.AddRange(LW_CMBHEADER)
                        CA_NEWCOMBO.FlatStyle = FlatStyle.Flat
                        ' DisplayStyle Nothing draws the cells without a drop-down button. With
                        ' EditOnEnter set above, the list appears once a cell is entered.
                        CA_NEWCOMBO.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                        .Columns.Add(CA_NEWCOMBO)
                    Case 4
                        ' Check fields use a standard-style checkbox column, and no alignment is
                        ' set for them below.
                        CA_NEWCHECK = New System.Windows.Forms.DataGridViewCheckBoxColumn
                        CA_NEWCHECK.FlatStyle = FlatStyle.Standard
                        .Columns.Add(CA_NEWCHECK) 'コントロール追加
                    ' Every other kind, including the three reference kinds, is a text box column.
                    Case Else
                        CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                        .Columns.Add(CA_NEWTEXT) 'コントロール追加
                End Select
                ' Whichever column type was just added, it is configured here as the last column
                ' in the collection.
                With .Columns(.Columns.Count - 1)
                    .Name = LW_CTLNAME
                    .DisplayIndex = LW_DisplayIndex '表示順位置
                    .HeaderText = LW_MSGTEXT
                    .DataPropertyName = LW_CTLNAME
                    ' Two extra characters are added to the field length. For example, F_Leng 8
                    ' with a 10 px unit gives 100 px.
                    .Width = LW_CKWIDTH * (LW_MAXCELL + 2)  '幅指定（2は表示の為の加算）
                    LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                    ' Cells wrap their text, unlike the headers, which are set not to wrap.
                    .DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    ' F_Type sets both the cell alignment and the data type code stored in
                    ' sDATATYPE: 0 for text, 1 for number, 2 for date, 3 for check and 4 for
                    ' date-time.
                    Select Case LT_MASKBAS.Rows(I).Item("F_Type").ToString
                        Case "数値"
                            LW_XRTYPE = 1 'numeric
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case "日付"
                            LW_XRTYPE = 2 'Date
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '中央の場所見出し
                        Case "チェック"
                            LW_XRTYPE = 3 'CHECKBOX
                        Case "日時"
                            LW_XRTYPE = 4 'DATELONG
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '中央の場所見出し
                        Case Else '英数カナ文字
                            LW_XRTYPE = 0 'TEXT
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End Select
                    ' Mask columns cannot be sorted by clicking the header. Only the fixed
                    ' update-form columns allow that.
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    ' The Tag is the field number, the same as the PD_CARD_CONTROL slot filled
                    ' next.
                    .Tag = LW_MASKNO
                    '通常配列にコントロールの設定
                    LW_CTLWIDTH = .Width
                End With
                ' The print, reading and postal options are reset to their defaults for every
                ' field before the setting text may change them.
                With PD_CARD_CONTROL(LW_MASKNO)
                    .sUSE = True
                    .sDATANO = LW_MASKNO
                    .sDATATYPE = LW_XRTYPE
                    .sMAXDIGIT = LW_MAXCELL '項目の桁数
                    .sTYPE = LW_CTLTYPE
                    .sTEXT = LW_MSGTEXT
                    .sCONTROLNAME = LW_CTLNAME
                    .sCTLWIDTH = LW_CTLWIDTH
                    .sFONT = PD_FONT_LIST
                    .sGRIDFONT = PD_FONT_LIST
                    .sREFERENCEFONT = PD_FONT_LIST
                    .sFORECOLOR = LW_FORECOLOR
                    .sBACKCOLOR = LW_BACKCOLOR
                    ' The IME mode is taken as-is from the mask row's F_Ime text.
                    .sIMEMODE = LT_MASKBAS.Rows(I).Item("F_Ime").ToString
                    .sPRINTSET = 0
                    .sFURIKANASET = 0
                    .sYUBINSET = ""
                    .sINPUTSUPPORT = Nothing
                    ' Only non-empty settings are parsed. The options are chosen from the first
                    ' four characters, or for some keywords from the first two.
                    If Nothing <> LW_BIKOU Then
                        Dim LW_WORK As String
                        ' PadRight(4) lets short settings be cut to four characters without
                        ' throwing.
                        LW_WORK = LW_BIKOU.PadRight(4).Substring(0, 4)
                        Select Case LW_WORK
                            ' A setting starting with the print keyword only sets sPRINTSET to 1.
                            Case "印刷ＰＦ"
                                .sPRINTSET = 1
                            ' After the reading keyword, the rest must be numeric. For example,
                            ' "フリカナ5" gives sFURIKANASET 5, and non-numeric text leaves it at 0.
                            Case "フリカナ"
                                LW_WORKNUMBER = LW_BIKOU.Replace("フリカナ", Nothing)
                                If IsNumeric(LW_WORKNUMBER) Then
                                    .sFURIKANASET = Integer.Parse(LW_WORKNUMBER)
                                End If
                            ' For postal settings, the text after the four-character keyword is
                            ' coded into sYUBINSET with a leading flag, chosen by the setting's
                            ' total length.
                            Case "郵便番号"
                                ' PadRight(7) keeps Substring(4) valid for short settings. It
                                ' yields the text from the fifth character on, for example "123"
                                ' from a 7-character setting.
                                LW_WORKNUMBER = LW_BIKOU.PadRight(7).Substring(4)
                                ' Coding happens only when the first three characters after the
                                ' keyword are numeric. sYUBINSET stays empty for any length not
                                ' listed below.
                                If IsNumeric(LW_WORKNUMBER.PadRight(3).Substring(0, 3)) Then
                                    '郵便設定変更（前に0を追加⇒２桁以下の場合）
                                    Select Case LW_BIKOU.Length
                                        ' For a total length of 7, sYUBINSET is "0" plus the three
                                        ' characters. For example, 123 gives "0123".
                                        Case 7 '郵便番号のみ
                                            .sYUBINSET = "0" & LW_WORKNUMBER '7──>WORKNO=8 郵便前０:6718
                                        ' For a length of 8, the flag is "1" plus the first three
                                        ' of the four characters. For example, 1234 gives "1123".
                                        Case 8 '郵便番号＋前0
                                            .sYUBINSET = "1" & LW_WORKNUMBER.Substring(0, 3) '8──>WORKNO=8 ９桁郵便選択:671　8………
                                        Case Else
                                            Select Case LW_BIKOU.Length
                                                ' For these lengths the whole remainder follows flag
                                                ' "0".
                                                Case 10, 13, 16 '郵便番号のみ
                                                    .sYUBINSET = "0" & LW_WORKNUMBER  '10─>WORKNO=11:郵便前０：403-0048,13─>WORKNO=14:郵便前０:0000-403-0048
                                                ' For these lengths the flag is "1" plus the
                                                ' remainder with its fourth character dropped. For
                                                ' example, a remainder of 1234567 gives "1123567".
                                                Case 11, 14, 17 '郵便番号＋前0
                                                    .sYUBINSET = "1" & LW_WORKNUMBER.Substring(0, 3) & LW_WORKNUMBER.Substring(4) '11─>WORKNO=11:９桁郵便選択:403-　0048,14─>WORKNO=14:９桁郵便選択:000-403-　0048
                                            End Select
                                    End Select
                                End If
                                ' Every postal field gets input mask 4, whether or not sYUBINSET
                                ' was coded.
                                .sINPUTMASK = 4 '入力制御有
                            ' Both the half-width and the full-width forms of the customer keyword
                            ' are accepted.
                            Case "ｶｽﾀﾏ", "カスタマ"
                                ' Stores a system-wide value: the field number as at least two
                                ' digits plus the rest of the setting. For example, field 5 with
                                ' "カスタマ12" gives "0512". If several fields carry this keyword, the
                                ' last one wins.
                                PD_SYSTEM_SETTING.sYbCdCk = LW_MASKNO.ToString("00") & LW_BIKOU.Replace("ｶｽﾀﾏ", Nothing).Replace("カスタマ", Nothing)
                            ' Settings not matched by four characters are checked again by their
                            ' first two characters.
                            Case Else
                                Dim LW_WORKSET As String
                                ' PadRight(2) guards the two-character cut, as it does earlier in
                                ' the loop.
                                LW_WORKSET = LW_BIKOU.PadRight(2).Substring(0, 2)
                                Select Case LW_WORKSET
                                    Case "住所"
                                        '通常の郵便番号の場合
                                        LW_WORKNUMBER = LW_BIKOU.PadRight(5).Substring(2, 3)
                                        If IsNumeric(LW_WORKNUMBER) Then
                                            .sYUBINSET = "2" & LW_WORKNUMBER
                                        End If
                                    ' The input-support code is a kind digit followed by the
                                    ' setting with its keyword removed. The digit is 1 for
                                    ' selection, 2 for reference, 3 for external reference and 4
                                    ' for shipper reference. For example, "参照3" gives "23".
                                    Case "選択"
                                        ' Replace removes every occurrence of the keyword, not
                                        ' just the prefix.
                                        .sINPUTSUPPORT = "1" & LW_BIKOU.Replace("選択", Nothing)
                                    Case "参照"
                                        .sINPUTSUPPORT = "2" & LW_BIKOU.Replace("参照", Nothing)
                                    Case "外参"
                                        .sINPUTSUPPORT = "3" & LW_BIKOU.Replace("外参", Nothing)
                                    Case "荷参"
                                        .sINPUTSUPPORT = "4" & LW_BIKOU.Replace("荷参", Nothing)
                                End Select
                        End Select
                    End If

                End With
                LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
            Next I
            'ここで作業連番を追加
            If "FRReserve" = ActFrm.Name Then
                ' The work number W_No uses fixed slot 501 and is placed after all the mask
                ' columns.
                LW_ColumnNo = 501
                ' The number, limit and header go into slot 501. Font and colours are then taken
                ' from ActGrd itself rather than from the list font.
                PD_CARD_CONTROL(LW_ColumnNo).sUSE = True
                PD_CARD_CONTROL(LW_ColumnNo).sDATANO = 501
                PD_CARD_CONTROL(LW_ColumnNo).sMAXDIGIT = 8 '項目の桁数
                CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                .Columns.Add(CA_NEWTEXT) 'コントロール追加
                With .Columns(.Columns.Count - 1)
                    .Name = "W_No"
                    .DisplayIndex = LW_DisplayIndex '表示順位置
                    .HeaderText = "作業連番"
                    .DataPropertyName = "W_No"
                    .Width = LW_CKWIDTH * 8 '幅
                    LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '右よせ見出し
                    .ReadOnly = True
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .Tag = LW_ColumnNo
                    PD_CARD_CONTROL(LW_ColumnNo).sTEXT = .HeaderText
                    PD_CARD_CONTROL(LW_ColumnNo).sCONTROLNAME = .Name
                    PD_CARD_CONTROL(LW_ColumnNo).sCTLWIDTH = .Width
                End With
                ' Unlike the mask columns, slots 501 and 999 take their font and colours from the
                ' grid's current properties.
                PD_CARD_CONTROL(LW_ColumnNo).sFONT = ActGrd.Font  '2024.5.1
                PD_CARD_CONTROL(LW_ColumnNo).sGRIDFONT = ActGrd.Font  '2024.5.1
                PD_CARD_CONTROL(LW_ColumnNo).sREFERENCEFONT = ActGrd.Font  '2024.5.1
                PD_CARD_CONTROL(LW_ColumnNo).sFORECOLOR = ActGrd.ForeColor  '2024.5.1
                PD_CARD_CONTROL(LW_ColumnNo).sBACKCOLOR = ActGrd.BackColor  '2024.5.1
                LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
            Else
                ' Besides FRReserve, W_No is added only when the current menu code is one of these
                ' three values.
                Select Case PD_SYORI.sMenuRet
                    Case "MS0201", "MS0301", "MS0601"      '発注データ差し替えと予約変更
                        LW_ColumnNo = 501
                        PD_CARD_CONTROL(LW_ColumnNo).sUSE = True
                        PD_CARD_CONTROL(LW_ColumnNo).sDATANO = 501
                        PD_CARD_CONTROL(LW_ColumnNo).sMAXDIGIT = 8 '項目の桁数
                        CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
                        .Columns.Add(CA_NEWTEXT) 'コントロール追加
                        With .Columns(.Columns.Count - 1)
                            .Name = "W_No"
                            .DisplayIndex = LW_DisplayIndex '表示順位置
                            .HeaderText = "作業連番"
                            .DataPropertyName = "W_No"
                            .Width = LW_CKWIDTH * 8 '幅
                            LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '右よせ見出し
                            .ReadOnly = True
                            .SortMode = DataGridViewColumnSortMode.NotSortable
                            .Tag = LW_ColumnNo
                            PD_CARD_CONTROL(LW_ColumnNo).sTEXT = .HeaderText
                            PD_CARD_CONTROL(LW_ColumnNo).sCONTROLNAME = .Name
                            PD_CARD_CONTROL(LW_ColumnNo).sCTLWIDTH = .Width
                        End With
                        PD_CARD_CONTROL(LW_ColumnNo).sFONT = ActGrd.Font  '2024.5.1
                        PD_CARD_CONTROL(LW_ColumnNo).sGRIDFONT = ActGrd.Font  '2024.5.1
                        PD_CARD_CONTROL(LW_ColumnNo).sREFERENCEFONT = ActGrd.Font  '2024.5.1
                        PD_CARD_CONTROL(LW_ColumnNo).sFORECOLOR = ActGrd.ForeColor  '2024.5.1
                        PD_CARD_CONTROL(LW_ColumnNo).sBACKCOLOR = ActGrd.BackColor  '2024.5.1
                        LW_DisplayIndex = LW_DisplayIndex + 1 '表示位置を進める
                    Case Else
                End Select
            End If

            '問い合わせ項目の追加
            LW_ColumnNo = 999
            ' Every form gets the AutoNo column in slot 999, the highest index the array allows.
            PD_CARD_CONTROL(LW_ColumnNo).sUSE = True
            PD_CARD_CONTROL(LW_ColumnNo).sDATANO = 999
            PD_CARD_CONTROL(LW_ColumnNo).sMAXDIGIT = 8 '項目の桁数
            CA_NEWTEXT = New System.Windows.Forms.DataGridViewTextBoxColumn
            .Columns.Add(CA_NEWTEXT) 'コントロール追加
            With .Columns(.Columns.Count - 1)
                .Name = "AutoNo"
                .DisplayIndex = LW_DisplayIndex '表示順位置
                .HeaderText = "AutoNo"
                .DataPropertyName = "AutoNo"
                ' Its width is measured from 8 characters of the list font, not from the character
                ' unit used by the other columns.
                .Width = PF_FORM_STRINGSIZE(ActFrm, PD_FONT_LIST, 8, Nothing).Width '幅
                LW_TEXTWIDTH = LW_TEXTWIDTH + .Width
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight '右よせ見出し
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .Tag = LW_ColumnNo
                ' AutoNo is hidden but still bound, so its value stays readable from each row.
                .Visible = False
                PD_CARD_CONTROL(LW_ColumnNo).sTEXT = .HeaderText
                PD_CARD_CONTROL(LW_ColumnNo).sCONTROLNAME = .Name
                PD_CARD_CONTROL(LW_ColumnNo).sCTLWIDTH = .Width
            End With
            PD_CARD_CONTROL(LW_ColumnNo).sFONT = ActGrd.Font  '2024.5.1
            PD_CARD_CONTROL(LW_ColumnNo).sGRIDFONT = ActGrd.Font  '2024.5.1
            PD_CARD_CONTROL(LW_ColumnNo).sREFERENCEFONT = ActGrd.Font  '2024.5.1
            PD_CARD_CONTROL(LW_ColumnNo).sFORECOLOR = ActGrd.ForeColor  '2024.5.1
            PD_CARD_CONTROL(LW_ColumnNo).sBACKCOLOR = ActGrd.BackColor  '2024.5.1
        End With
        ' The saved layout is applied only when the grid-layout setting is on, and only for rows
        ' stored under the current menu code.
        If PD_SYSTEM_SETTING.sGridLayout Then
            Dim LT_DATAGRIDLAYOUT As New DataTable
            ' The ? placeholder is positional in OleDb, so the parameter name given below does not
            ' matter. Only the order of parameters counts.
            PD_SQLWORK = "SELECT * FROM SMGridLayout Where MenuRet=? Order By ColumnID"
            Dim LA_ADAPTER As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            ' A missing menu code is sent as an empty string.
            LA_ADAPTER.SelectCommand.Parameters.AddWithValue("@MenuRet", If(PD_SYORI.sMenuRet, ""))
            LA_ADAPTER.Fill(LT_DATAGRIDLAYOUT)
            ' With no saved rows, the columns keep the widths and order built above.
            If 0 < LT_DATAGRIDLAYOUT.Rows.Count Then
                Dim LW_columnid As Integer
                Dim LW_columnname As String = ""
                ' Whether the table has a DspID column is checked on the first row. DisplayIndex
                ' is restored only when it exists.
                Dim LW_DspIDView As Boolean = PF_FIELDEXISTS(LT_DATAGRIDLAYOUT.Rows(0), "DspID")
                Try
                    IEnd_i = LT_DATAGRIDLAYOUT.Rows.Count - 1
                    ' Rows are applied from the last to the first, so the highest ColumnID is
                    ' handled first.
                    For I = IEnd_i To 0 Step -1
                        LW_columnid = LT_DATAGRIDLAYOUT.Rows(I)("ColumnID")
                        LW_columnname = LT_DATAGRIDLAYOUT.Rows(I)("ColumnName").ToString
                        Select Case LW_columnid
                            ' Rows with ColumnID -1 are skipped, and nothing is applied from them
                            ' here.
                            Case -1 'ヘッダー色
                            ' ColumnID 0 rows are applied without the W_No exception made in the
                            ' branch below.
                            Case 0 '幅、自動幅、表示非表示、順序
                                ActGrd.Columns(LW_columnname).Width = LT_DATAGRIDLAYOUT.Rows(I)("ColumnWidth")
                                ActGrd.Columns(LW_columnname).Visible = LT_DATAGRIDLAYOUT.Rows(I)("ColumnVew")
                                If (LW_DspIDView) Then ActGrd.Columns(LW_columnname).DisplayIndex = LT_DATAGRIDLAYOUT.Rows(I)("DspID")
                            Case Else
                                ' For menu MS0101, saved width, visibility and order are not
                                ' applied to W_No.
                                If PD_SYORI.sMenuRet = "MS0101" AndAlso LW_columnname = "W_No" Then
                                Else
                                    ActGrd.Columns(LW_columnname).Width = LT_DATAGRIDLAYOUT.Rows(I)("ColumnWidth")
                                    ActGrd.Columns(LW_columnname).Visible = LT_DATAGRIDLAYOUT.Rows(I)("ColumnVew")
                                    If (LW_DspIDView) Then ActGrd.Columns(LW_columnname).DisplayIndex = LT_DATAGRIDLAYOUT.Rows(I)("DspID")
                                End If
                        End Select
                    Next I
                Catch ex As Exception
                    ' Any failure, such as a saved name with no matching column, shows the layout
                    ' error message. Rows already applied stay in effect.
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("GridLayoutErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    ' Drops the whole SMGridLayout table after the failure, so saved layouts for
                    ' every menu are lost.
                    PD_SQLWORK = "Drop Table SMGridLayout"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                End Try
                ' AutoNo is hidden again in case a saved row made it visible.
                ActGrd.Columns("AutoNo").Visible = False
            End If
            ' The table and adapter are local to this block and are disposed whether or not saved
            ' rows were found.
            LT_DATAGRIDLAYOUT.Dispose()
            LA_ADAPTER.Dispose()
        End If
    End Sub

End Module
