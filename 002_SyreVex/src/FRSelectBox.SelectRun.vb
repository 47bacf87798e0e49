' Builds a filter expression from up to ten field, operator and value rows on the form, then runs
' it and shows the result in the grid. The filter may replace the previous one or be joined to it.
' Each filter is recorded in the WSELECTSTRING work table, then SDATASELECT runs and the grid is
' rebound to PD_DATATABLE_DATA, and the status bar shows the row count and filter count. The
' grid's event handlers are detached for the whole run and reattached on every exit path. A second
' routine loads the detail lines for the grid's current row into PD_DATATABLE_LINES, choosing the
' table by the menu code.
Imports System.Data.OleDb
Imports System.Globalization

Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    ' DataGridView(データグリッドビュー)

    '**********************************************************************
    ' 機能　 : SELECT実行処理
    ' 機能説明:
    '　SELECT文+Griddビュー更新
    ' 備考:
    '
    '**********************************************************************
    Private Sub RET_SELECT()

        ' Accumulates the whole filter as parenthesised terms joined by SKEIJI, for example
        ' "([F001] = 'A') And ([F002] >= 5)".
        Dim SSELECTSTRING As String
        Dim SFIELDSYMBOL As String      'SELECT項目記号(数値型 or 文字・日付型)
        Dim SFIELDTYPE As String        'SELECT項目型
        Dim SFIELDNAME As String
        Dim IL As Integer
        Dim SKEIJI As String

        Dim CBOWHERE As ComboBox
        Dim TXTWHERE As TextBox
        Dim SSETNAME As String
        'DB書込み用
        Dim SIDMAX As Integer

        '**************************************************
        'グリッドビュー　非表示中にセット
        '**************************************************
        '最大行高さセットエラー回避
        Dim CDGV_DGV As CS_DATAGRIDVIEW = Controls.Item(CDGV)
        ' The handlers are detached so that rebinding and resizing the grid does not fire
        ' validation or painting code mid-update; every way out of this method must reattach them,
        ' either through RESTORE_GRIDHANDLERS on an early exit or through the block at the end.
        RemoveHandler CDGV_DGV.DataError, AddressOf GridView_DataError
        RemoveHandler CDGV_DGV.CellPainting, AddressOf DgvSelect_CellPainting
        RemoveHandler CDGV_DGV.CellEnter, AddressOf DgvSelect_CellEnter
        RemoveHandler CDGV_DGV.CellValueChanged, AddressOf GridView_CellValueChanged
        RemoveHandler CDGV_DGV.CellValidated, AddressOf GridView_CellValidated
        RemoveHandler CDGV_DGV.CellValidating, AddressOf GridView_CellValidating
        RemoveHandler CDGV_DGV.EditingControlShowing, AddressOf GridView_EditingControlShowing
        RemoveHandler CDGV_DGV.RowValidating, AddressOf GridView_RowValidating
        CDGV_DGV = Nothing

        '***** SELECT文作成処理３(検索文字列作成部分---<START>---)
        SSELECTSTRING = ""
        SFIELDSYMBOL = ""
        SFIELDTYPE = ""
        IL = 0
        SFIELDNAME = ""
        SKEIJI = ""
        CBOWHERE = Nothing
        TXTWHERE = Nothing
        SSETNAME = Nothing

        '@演算記号
        If CType(Controls.Item("ComboANDOR"), ComboBox).Text = "すべての条件を満たす" Then
            SKEIJI = " And "
        Else
            SKEIJI = " Or "
        End If

        '条件が指定されていた場合
        Dim comboField As ComboBox
        ' Condition rows are found by name, comboFieldN, comboWhereN and textWhereN for N from 1
        ' to 10; a row whose field is "指定なし" or empty is skipped entirely.
        For IL = 1 To 10
            comboField = Controls.Item("comboField" + CStr(IL))
            If comboField.Text = "指定なし" Or comboField.Text = "" Then '条件指定無し ;
            Else

                'フィールドタイプ設定
                CBOWHERE = Controls.Item("comboWhere" + CStr(IL))
                TXTWHERE = Controls.Item("textWhere" + CStr(IL))

                ' Every operator except "空白" needs both an operator and a value; in VB an empty
                ' string compares equal to Nothing, so empty text counts as missing. On failure
                ' the message is shown and the method leaves without touching
                ' PD_SYORI.sSelectString.
                If Not CBOWHERE.Text = "空白" Then
                    If CBOWHERE.Text = Nothing OrElse TXTWHERE.Text = Nothing Then
                        '条件指定の値が無い
                        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control",
                                                                 "Item" & PF_XMLSTRING_INDEX("buttonRun"),
                                                                 "MsgBox" & PF_XMLSTRING_INDEX("Err"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        RESTORE_GRIDHANDLERS()
                        Exit Sub
                    End If
                End If

                ' After the check above, this holds for "空白" or for any row with both an operator
                ' and a value.
                If CBOWHERE.Text = "空白" Or (TXTWHERE.Text <> "" AndAlso CBOWHERE.Text <> "") Then '条件が設定されている項目についてSELECT文字列を作成

                    ' The separator goes in only before the second and later terms, so the
                    ' expression never starts with And or Or.
                    If SSELECTSTRING <> "" Then
                        SSELECTSTRING = SSELECTSTRING & SKEIJI
                    End If

                    SFIELDSYMBOL = ""

                    ' The value box's Tag carries the field's data type ("Date", "String", "Check"
                    ' or a numeric type); it decides both the literal delimiter and the value
                    ' check.
                    SFIELDTYPE = TXTWHERE.Tag.ToString

                    '@SELECT文字列SSELECTSTRINGへの追加
                    Select Case SFIELDTYPE
                        ' Dates are written as #...# literals and strings as '...'; numeric and
                        ' "Check" values get no delimiter.
                        Case "Date"
                            SFIELDSYMBOL = "#"
                        Case "String"
                            SFIELDSYMBOL = "'"
                        Case Else
                            SFIELDSYMBOL = ""
                    End Select

                    Select Case CType(Controls.Item("comboField" + CStr(IL)), ComboBox).Text
                        Case "登録番号"
                            ' The table holding "登録番号" depends on the menu: DHData under "MS0301",
                            ' DMData otherwise.
                            If "MS0301" = PD_SYORI.sMenuRet Then
                                SFIELDNAME = "DHData].[D_No"
                            Else
                                SFIELDNAME = "DMData].[D_No"
                            End If
                        Case "作業連番"
                            SFIELDNAME = "DHData].[W_No"
                        Case "区分番号"
                            SFIELDNAME = "MailData].[KuwakeNo"
                        Case "印刷順番"
                            SFIELDNAME = "MailData].[PrintNo"
                        Case "区分分類"
                            SFIELDNAME = "MailData].[KuwakeKubun"
                        Case "着店/仕分CD"
                            SFIELDNAME = "MailData].[YamatoCode"
                        Case Else
                            'FT_SALFWORK検索
                            For idx = 0 To PD_DATATABLE_MASKALL.Rows.Count - 1
                                If PD_DATATABLE_MASKALL.Rows(idx)("F_Name").ToString =
                                            CType(Controls.Item("comboField" + CStr(IL)), ComboBox).Text Then
                                    SFIELDNAME = "F" & DirectCast(PD_DATATABLE_MASKALL.Rows(idx)("F_No"), Integer).ToString("000")
                                    Exit For
                                End If
                            Next
                    End Select
                    SFIELDNAME = "[" & SFIELDNAME & "]"


                    ' The value is trimmed. For string fields each single quote is doubled so that
                    ' it stays inside the '...' literal, so O'Neil becomes 'O''Neil'.
                    SSETNAME = TXTWHERE.Text.Trim
                    If SFIELDSYMBOL = "'" Then SSETNAME = SSETNAME.Replace("'", "''")

                    ' 数値・日付・年月日指定の値確認
                    If Not CHK_WHEREVALUE(CBOWHERE.Text, SFIELDTYPE, SFIELDSYMBOL, SSETNAME) Then
                        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control",
                                                                 "Item" & PF_XMLSTRING_INDEX("buttonRun"),
                                                                 "MsgBox" & PF_XMLSTRING_INDEX("Err"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        RESTORE_GRIDHANDLERS()
                        Exit Sub
                    End If

                    ' 文字列の検索制約・数値制約追加
                    Select Case CBOWHERE.Text
                        Case "一致"
                            ' For a check-box field "チェックなし" selects False, and any other value
                            ' selects True.
                            If CType(TXTWHERE.Tag, String) = "Check" Then
                                If SSETNAME = "チェックなし" Then
                                    SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " = False)"
                                Else
                                    SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " = True)"
                                End If
                            Else
                                SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " = " & SFIELDSYMBOL & SSETNAME & SFIELDSYMBOL & ")"
                            End If
                        Case "不一致"
                            ' Negative matches add "Or ... Is Null" so rows with an empty field
                            ' are kept, because a comparison with Null is never true. "以下" and
                            ' "未満" do the same, but "以上" and "超過" leave Null rows out.
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " <> " & SFIELDSYMBOL & SSETNAME & SFIELDSYMBOL & " Or " & SFIELDNAME & " Is Null)"
                        Case "先頭一致"
                            ' Pattern matches use % as the wildcard. "先頭一致" with ABC on a string
                            ' field gives ([F001] Like 'ABC%'), "後方一致" gives '%ABC' and "含む" gives
                            ' '%ABC%'.
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " Like " & SFIELDSYMBOL & SSETNAME & "%" & SFIELDSYMBOL & ")"
                        Case "先頭不一致"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " Not Like " & SFIELDSYMBOL & SSETNAME & "%" & SFIELDSYMBOL & " Or " & SFIELDNAME & " Is Null)"
                        Case "後方一致"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " Like " & SFIELDSYMBOL & "%" & SSETNAME & SFIELDSYMBOL & ")"
                        Case "後方不一致"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " Not Like " & SFIELDSYMBOL & "%" & SSETNAME & SFIELDSYMBOL & " Or " & SFIELDNAME & " Is Null)"
                        Case "含む"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " Like " & SFIELDSYMBOL & "%" & SSETNAME & "%" & SFIELDSYMBOL & ")"
                        Case "含まない"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " Not Like " & SFIELDSYMBOL & "%" & SSETNAME & "%" & SFIELDSYMBOL & " Or " & SFIELDNAME & " Is Null)"
                        Case "以上"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " >= " & SFIELDSYMBOL & SSETNAME & SFIELDSYMBOL & ")"
                        Case "以下"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " <= " & SFIELDSYMBOL & SSETNAME & SFIELDSYMBOL & " Or " & SFIELDNAME & " Is Null)"
                        Case "超過"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " > " & SFIELDSYMBOL & SSETNAME & SFIELDSYMBOL & ")"
                        Case "未満"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " < " & SFIELDSYMBOL & SSETNAME & SFIELDSYMBOL & " Or " & SFIELDNAME & " Is Null)"
                        Case "空白"
                            SSELECTSTRING = SSELECTSTRING & "(" & SFIELDNAME & " Is Null)"
                        Case "年で選択"
                            ' Year, month and day are compared as integers. CHK_WHEREVALUE has
                            ' already reduced the value to a plain integer, so "05" arrives here
                            ' as 5.
                            SSELECTSTRING = SSELECTSTRING & "(Year(" & SFIELDNAME & ") = Cint(" & SSETNAME & "))"
                        Case "月で選択"        '左辺にカッコ
                            SSELECTSTRING = SSELECTSTRING & "(Month(" & SFIELDNAME & ") = Cint(" & SSETNAME & "))"
                        Case "日で選択"        '左辺にカッコ
                            SSELECTSTRING = SSELECTSTRING & "(Day(" & SFIELDNAME & ") = Cint(" & SSETNAME & "))"
                        Case Else
                    End Select
                End If

                comboField = Nothing
            End If
        Next

        '***** SELECT文作成処理３(検索文字列作成部分---<END>---)

        '****************************************
        'In SELECT文に対応
        '****************************************
        If PD_SYORI.sSelectOperator = "" Then
            PD_SYORI.sSelectString = SSELECTSTRING
        Else
            '既存のWHERE文にAND追加か判断
            If PD_SYORI.sSelectString <> "" Then
                PD_SYORI.sSelectString = "(" & PD_SYORI.sSelectString & ")"
            End If
            ' An empty new filter compares equal to Nothing, so the previous filter (already
            ' bracketed) is kept unchanged.
            If Nothing <> SSELECTSTRING Then
                If Nothing <> PD_SYORI.sSelectString Then
                    PD_SYORI.sSelectString = PD_SYORI.sSelectString & " " & PD_SYORI.sSelectOperator & " " & SSELECTSTRING
                Else
                    PD_SYORI.sSelectString = SSELECTSTRING
                End If
            End If
        End If

        'WORK DB 接続確認
        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

        'インデックス採番
        SIDMAX = 0
        ' The ID is the current maximum SELECT_ID, or 1 when the result does not parse as an
        ' integer, such as on an empty table. A joined filter takes the next ID. A replacing
        ' filter reuses the maximum: with max 3, no operator deletes row 3 and inserts it again as
        ' 3, while an operator inserts row 4.
        PD_SQLWORK = "Select Max(SELECT_ID) From WSELECTSTRING"
        If Not Integer.TryParse(PF_EXECUTESCALAR(PD_SQLWORK, 1, True), SIDMAX) Then
            SIDMAX = 1
        Else
            'In 条件のSELECT時にはSELECT_IDをインクリメント
            If PD_SYORI.sSelectOperator <> "" Then
                SIDMAX = SIDMAX + 1
            End If
        End If
        If PD_SYORI.sSelectOperator = "" Then
            PD_SQLWORK = "Delete From WSELECTSTRING Where SELECT_ID=" & SIDMAX
            PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)
        End If

        'SELECT条件をWORK DBに書き込む
        PD_SQLWORK = "INSERT INTO WSELECTSTRING (SELECT_ID,SELECT_STRING) "
        ' The filter is stored as a double-quoted literal, so any double quote inside it is
        ' doubled.
        PD_SQLWORK = PD_SQLWORK & "Values(" & SIDMAX & ",""" & PD_SYORI.sSelectString.Replace("""", """""") & """)"

        PF_EXECUTENONQUERY(PD_SQLWORK, 1, True)

        If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()

        '処理中表示
        Cursor = Cursors.WaitCursor

        ' The grid is bound to PD_DATATABLE_DATA right after this call, so the query has to leave
        ' its result there.
        SDATASELECT()

        'データグリッドビュー表示
        Dim FBOX_DGV As CS_DATAGRIDVIEW = Controls.Item(CDGV)
        'データグリッドビュー更新
        FBOX_DGV.DataSource = PD_DATATABLE_DATA
        ' Any column bound to Print_Date is hidden after each rebind, because rebinding can bring
        ' it back.
        For IL = 0 To FBOX_DGV.ColumnCount - 1
            If "Print_Date" = FBOX_DGV.Columns(IL).DataPropertyName Then
                FBOX_DGV.Columns(IL).Visible = False
            End If
        Next
        ' 行数表示幅調整
        Select Case PD_DATATABLE_DATA.Rows.Count
            Case Is < 100
                FBOX_DGV.RowHeadersWidth = PF_STRINGWIDTH(FBOX_DGV.Font, "", 4)
            Case Is < 1000
                FBOX_DGV.RowHeadersWidth = PF_STRINGWIDTH(FBOX_DGV.Font, "", 5)
            Case Is < 10000
                FBOX_DGV.RowHeadersWidth = PF_STRINGWIDTH(FBOX_DGV.Font, "", 6)
            Case Else
        End Select

        'スクロールバーの表示
        FBOX_DGV.ScrollBars = ScrollBars.Both
        FBOX_DGV = Nothing

        '処理中表示解除
        Cursor = Cursors.Default

        '***** ステータスバー表示
        PD_SQLWORK = "Select Max([SELECT_ID]) As IDMAX From WSELECTSTRING"
        ' The filter count for the status bar is read again from the table, falling back to 1, and
        ' is one less when SSECTIONCHECK is set.
        If Not Integer.TryParse(PF_EXECUTESCALAR(PD_SQLWORK, 1, False), SIDMAX) Then SIDMAX = 1
        If SSECTIONCHECK Then SIDMAX = SIDMAX - 1

        ' SSTATUSTEXT must contain the placeholders _ROWCOUNT_ and _SELECTCOUNT_, and they are
        ' replaced with the row count and the filter count.
        PS_SETSTATUS(0, SSTATUSTEXT.Replace("_ROWCOUNT_", PD_DATATABLE_DATA.Rows.Count.ToString) _
                                   .Replace("_SELECTCOUNT_", SIDMAX.ToString))

        '***** ファンクションキー状態設定(グリッド表示中は各機能キーは使用できない)  
        PD_SYORI.sSelectOperator = ""

        'ファンクションキーセット
        SFuncEnabled()

        ' Each handler is removed before it is added, so it ends up attached exactly once even if
        ' it was already attached.
        CDGV_DGV = Controls.Item(CDGV)
        RemoveHandler CDGV_DGV.DataError, AddressOf GridView_DataError
        AddHandler CDGV_DGV.DataError, AddressOf GridView_DataError
        RemoveHandler CDGV_DGV.CellPainting, AddressOf DgvSelect_CellPainting
        AddHandler CDGV_DGV.CellPainting, AddressOf DgvSelect_CellPainting
        RemoveHandler CDGV_DGV.CellEnter, AddressOf DgvSelect_CellEnter
        AddHandler CDGV_DGV.CellEnter, AddressOf DgvSelect_CellEnter
        RemoveHandler CDGV_DGV.CellValueChanged, AddressOf GridView_CellValueChanged
        AddHandler CDGV_DGV.CellValueChanged, AddressOf GridView_CellValueChanged
        RemoveHandler CDGV_DGV.CellValidated, AddressOf GridView_CellValidated
        AddHandler CDGV_DGV.CellValidated, AddressOf GridView_CellValidated
        RemoveHandler CDGV_DGV.CellValidating, AddressOf GridView_CellValidating
        AddHandler CDGV_DGV.CellValidating, AddressOf GridView_CellValidating
        RemoveHandler CDGV_DGV.EditingControlShowing, AddressOf GridView_EditingControlShowing
        AddHandler CDGV_DGV.EditingControlShowing, AddressOf GridView_EditingControlShowing
        RemoveHandler CDGV_DGV.RowValidating, AddressOf GridView_RowValidating
        AddHandler CDGV_DGV.RowValidating, AddressOf GridView_RowValidating
        CDGV_DGV = Nothing

    End Sub

    '**********************************************************************
    ' 機能　 : グリッドビューのイベントハンドラ再設定
    '**********************************************************************
    Private Sub RESTORE_GRIDHANDLERS()
        ' Does the same remove-then-add for all eight grid events. It is used on early exits from
        ' RET_SELECT so the grid is never left without its handlers.
        Dim DGV As CS_DATAGRIDVIEW = Controls.Item(CDGV)
        RemoveHandler DGV.DataError, AddressOf GridView_DataError
        AddHandler DGV.DataError, AddressOf GridView_DataError
        RemoveHandler DGV.CellPainting, AddressOf DgvSelect_CellPainting
        AddHandler DGV.CellPainting, AddressOf DgvSelect_CellPainting
        RemoveHandler DGV.CellEnter, AddressOf DgvSelect_CellEnter
        AddHandler DGV.CellEnter, AddressOf DgvSelect_CellEnter
        RemoveHandler DGV.CellValueChanged, AddressOf GridView_CellValueChanged
        AddHandler DGV.CellValueChanged, AddressOf GridView_CellValueChanged
        RemoveHandler DGV.CellValidated, AddressOf GridView_CellValidated
        AddHandler DGV.CellValidated, AddressOf GridView_CellValidated
        RemoveHandler DGV.CellValidating, AddressOf GridView_CellValidating
        AddHandler DGV.CellValidating, AddressOf GridView_CellValidating
        RemoveHandler DGV.EditingControlShowing, AddressOf GridView_EditingControlShowing
        AddHandler DGV.EditingControlShowing, AddressOf GridView_EditingControlShowing
        RemoveHandler DGV.RowValidating, AddressOf GridView_RowValidating
        AddHandler DGV.RowValidating, AddressOf GridView_RowValidating
    End Sub

    '**********************************************************************
    ' 機能　 : 条件値の確認(数値・日付・年月日指定)
    '**********************************************************************
    Private Shared Function CHK_WHEREVALUE(ByVal sWhere As String, ByVal sFieldType As String,
                                           ByVal sFieldSymbol As String, ByRef sValue As String) As Boolean
        ' Returns False to reject the value; on success sValue may be replaced with its normalised
        ' text.
        Select Case sWhere
            ' "空白" becomes an Is Null test and needs no value.
            Case "空白"
                Return True
            Case "年で選択", "月で選択", "日で選択"
                Dim iValue As Integer
                ' The value must be an integer in invariant format and is written back without
                ' padding, so "05" becomes "5" and "5.0" is rejected.
                If Not Integer.TryParse(sValue, NumberStyles.Integer, CultureInfo.InvariantCulture, iValue) Then Return False
                sValue = iValue.ToString(CultureInfo.InvariantCulture)
                Return True
        End Select
        ' A check-box field tested for equality accepts any text, because RET_SELECT only tells
        ' "チェックなし" apart from everything else.
        If sFieldType = "Check" AndAlso sWhere = "一致" Then Return True
        Select Case sFieldSymbol
            ' Strings are accepted as they are; their quotes were doubled before this call.
            Case "'"
                Return True
            Case "#"
                ' A date is written back in the invariant form the #...# literal reads. A value
                ' containing # is rejected, because # would end the #...# date literal early.
                Dim dtValue As Date
                ' The parse uses the current culture. Text that does not parse is not rejected
                ' here and passes through unchanged unless it contains #.
                If Date.TryParse(sValue, dtValue) Then sValue = dtValue.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture)
                Return Not sValue.Contains("#")
            Case Else
                Dim dValue As Decimal
                ' Numbers are parsed in invariant format with NumberStyles.Float, so "-2.5" and
                ' "1e3" pass but "1,000" fails because thousands separators are not allowed.
                If Not Decimal.TryParse(sValue, NumberStyles.Float, CultureInfo.InvariantCulture, dValue) Then Return False
                sValue = dValue.ToString(CultureInfo.InvariantCulture)
                Return True
        End Select
    End Function

    '**********************************************************************
    ' 機能　 : 明細原紙PRINT処理
    '　           呼出元に応じて国際・国内便claas生成
    ' 引数　 : 
    ' 機能説明:
    '　
    ' 備考:
    '**********************************************************************
    Private Sub RET_LINETABLEPRINT()
        '国内でデータグリッドビュー行未選択時(見出し行選択)は処理無し
        'セットを次頁に
        If PD_SYSTEM_SETTING.sLinesCheck Then

            'データ明細テーブル参照キー
            Dim LDNO As Long = 0
            ' Any exception in this block ends the routine with nothing loaded and no message, for
            ' example when the grid has no current row.
            Try
                ' The current grid row is mapped back to its DataRow and then to its index in
                ' PD_DATATABLE_DATA, so the right record is found even when the grid is sorted.
                Dim IROW As Integer = PD_DATATABLE_DATA.Rows.IndexOf(CType(CType(Controls.Item(CDGV), CS_DATAGRIDVIEW).CurrentRow.DataBoundItem, DataRowView).Row)
                Dim ICOL As Integer = 0
                ' The menu code picks the detail table, the key column and PintSubCol. A code
                ' other than the three below loads nothing.
                Select Case PD_SYORI.sMenuRet
                    Case "MS0401"
                        '国内便

                        LDNO = DirectCast(PD_DATATABLE_DATA.Rows(IROW)("D_No"), Integer)

                        ' The domestic case keys on D_No and reads DMDataLines through the data
                        ' connection.
                        PD_SQLWORK = "Select * From DMDataLines Where D_No=" & LDNO.ToString
                        '作業データ削除処理
                        PD_DATATABLE_LINES = New DataTable
                        ' データアダプター
                        PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        ' A new DataTable is created before each fill, so lines from an earlier
                        ' record are never mixed in.
                        PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                        ' The column value is 3 here, against 4 for the other two cases.
                        PintSubCol = 3

                    Case "MS0301"
                        '国際便

                        LDNO = DirectCast(PD_DATATABLE_DATA.Rows(IROW)("W_No"), Integer)

                        ' The international case keys on W_No and reads DHDataLines through the
                        ' data connection.
                        PD_SQLWORK = "Select * From DHDataLines Where W_No=" & LDNO.ToString
                        '作業データ削除処理
                        PD_DATATABLE_LINES = New DataTable
                        ' データアダプター
                        PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                        PintSubCol = 4

                    Case "MS0201"
                        '再入力

                        LDNO = DirectCast(PD_DATATABLE_DATA.Rows(IROW)("W_No"), Integer)

                        ' The re-entry case reads DWDataLines from the work connection rather than
                        ' the data connection.
                        PD_SQLWORK = "Select * From DWDataLines Where W_No=" & LDNO.ToString
                        '作業データ削除処理
                        PD_DATATABLE_LINES = New DataTable
                        ' データアダプター
                        PDADAPTER_LINES = New OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                        ' Like the international case, this sets PintSubCol to 4.
                        PintSubCol = 4

                End Select

            Catch ex As Exception

            End Try

        End If

    End Sub

End Class
