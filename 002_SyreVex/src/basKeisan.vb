Imports System.Data.OleDb

''' <summary>
''' 計算処理
''' </summary>
''' <remarks></remarks>
Module basKeisan
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   計算式実行
    ''' </summary>
    ''' <param name="prmSiki"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Function PF_EVAL(ByVal prmSiki As String) As String
        ' Evaluates a formula string and returns its value as text. In VB, = against Nothing is
        ' also True for an empty string, so both an empty and a missing expression return Nothing
        ' before any database work.
        If prmSiki = Nothing Then Return Nothing
        Try
            ' The work connection is opened on demand and is not closed here, so repeated
            ' evaluations during one calculation pass reuse it.
            If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
            ' The database does the arithmetic: the formula becomes the only column of a SELECT
            ' with no table, e.g. "1+2*3" is sent as " Select 1+2*3 As A1" and the scalar comes
            ' back as this function's String. The formula text is inserted as is, so text values
            ' inside it must already be quoted literals (see PF_QUOTETEXT).
            Return basOledb.PF_EXECUTESCALAR(" Select " & prmSiki & " As A1", 1, True)
        Catch ex As Exception
            ' The failure is only written to the console; the caller sees it solely through the
            ' return value.
            Console.WriteLine(Err.Number & ":" & Err.Description)
            ' Error number 5 yields Nothing, which the calculation routines turn into "" or "0".
            ' Every other failure falls through to returning the unevaluated formula, so a caller
            ' can receive the formula text itself as the value.
            Select Case Err.Number
                Case 5 ' 計算式のフォーマットが合わないか？　== 代入結果が無い
                    Return Nothing
            End Select
            Return prmSiki
        End Try
    End Function
    ''' <summary>
    ''' Turns arbitrary text into one double-quoted literal for an evaluated formula, doubling any
    ''' embedded quote so it cannot end the literal early: ab"c becomes "ab""c".
    ''' </summary>
    Private Function PF_QUOTETEXT(ByVal prmText As String) As String
        Return Chr(34) & prmText.Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34)
    End Function
    '''　-----------------------------------------------------------------------------
    '''    <summary>
    ''' 文字列の指定位置の指定バイト数を切り出し
    '''    </summary>
    '''    <param name="CutTxt">切出し対象文字列</param>
    '''    <param name="CutStr">開始位置</param>
    '''    <param name="CutLen">切り出しバイト数</param>
    '''    <returns>切り出された文字列</returns>
    ''' <history>
    '''    2011.09.22: 半角カナ文字を含んでいた場合、正常に動作しない不具合を修正
    ''' </history>
    '''　-----------------------------------------------------------------------------
    Public Function PF_STRINGMID(ByVal CutTxt As String, ByVal CutStr As Integer, ByVal CutLen As Integer) As String

        ' 未登録項目の為、未作成
        If Nothing = CutTxt Then Return Nothing
        ' 開始位置は num - 1 を指定
        Dim num As Integer = CutStr - 1
        ' Shift-JIS用
        Dim oEncoding As System.Text.Encoding
        ' 文字列をオブジェクトに変換
        Dim array As Byte()
        ' Cuts CutLen bytes starting at 1-based byte position CutStr. Offsets and lengths are
        ' Shift_JIS byte counts, not characters: full-width characters take two bytes and
        ' half-width ones one, so "aあ" is 3 bytes and byte position 2 is the first byte of "あ".
        oEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ' 文字列をバイト配列に変換する
        array = oEncoding.GetBytes(CutTxt)
        ' バイト数を取得
        Dim iBiteLen As Integer = oEncoding.GetByteCount(CutTxt)

        ' Out-of-range requests return "" rather than failing: a start before byte 1, a zero or
        ' negative length, or a start past the last byte.
        If (num < 0) Or (CutLen <= 0) Or (num > iBiteLen) Then Return ""

        ' Decoding only the bytes before the start shows whether the start falls inside a two-byte
        ' character.
        Dim sStr As String = oEncoding.GetString(array, 0, num)

        ' A prefix ending in NUL or "・" is taken as a cut through a two-byte character; the start
        ' then moves one byte forward, past the second half of that character.
        If num > 0 And (sStr.EndsWith(vbNullChar) Or sStr.EndsWith("・")) Then
            num += 1
        End If

        ' The length is clamped to the bytes remaining, e.g. 6 bytes of text with start byte 5
        ' (num 4) and length 10 gives length 2.
        If (num + CutLen) > iBiteLen Then
            CutLen = iBiteLen - num
        End If

        sStr = oEncoding.GetString(array, num, CutLen)

        ' The same test on the end of the slice: if the last decoded character is NUL or "・", one
        ' more byte is taken so a character split at the end is kept whole, making the result up
        ' to one byte longer than CutLen.
        If (sStr.EndsWith(vbNullChar) Or sStr.EndsWith("・")) Then
            CutLen += 1
        End If

        ' The slice is decoded again with the adjusted bounds; the earlier decodes only drive the
        ' adjustments.
        Return oEncoding.GetString(array, num, CutLen)

    End Function
    '''　-----------------------------------------------------------------------------
    '''    <summary>
    ''' 文字列の指定位置の指定バイト数を切り出し（基本的にPF_STRINGMIDと同じ）
    '''    </summary>
    '''    <param name="CutTxt">切出し対象文字列</param>
    '''    <param name="CutStr">開始位置</param>
    '''    <param name="CutLen">切り出しバイト数</param>
    '''    <returns>切り出された文字列</returns>
    ''' <history>
    '''    2011.09.22: 半角カナ文字を含んでいた場合、正常に動作しない不具合を修正
    ''' </history>
    '''　-----------------------------------------------------------------------------
    Public Function PF_STRINGMID2(ByVal CutTxt As String, ByVal CutStr As Integer, ByVal CutLen As Integer) As String

        ' 未登録項目の為、未作成
        If Nothing = CutTxt Then Return Nothing
        ' 開始位置は num - 1 を指定
        Dim num As Integer = CutStr - 1
        ' Shift-JIS用
        Dim oEncoding As System.Text.Encoding
        ' 文字列をオブジェクトに変換
        Dim array As Byte()
        ' Same byte slicing as PF_STRINGMID, but split characters are resolved the other way: the
        ' start moves back one byte to take in the whole first character, and the length drops by
        ' one to leave out a split last character, so the result stays within CutLen bytes.
        oEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ' 文字列をバイト配列に変換する
        Dim sStr As String = oEncoding.GetString(oEncoding.GetBytes(CutTxt))
        array = oEncoding.GetBytes(CutTxt)
        ' バイト数を取得
        Dim iBiteLen As Integer = oEncoding.GetByteCount(CutTxt)

        ' Out-of-range requests return "", exactly as in PF_STRINGMID.
        If (num < 0) Or (CutLen <= 0) Or (num > iBiteLen) Then Return ""

        sStr = oEncoding.GetString(array, 0, num)

        ' A prefix ending in NUL or "・" is taken as a start inside a two-byte character; stepping
        ' back one byte puts the start on that character's first byte.
        If num > 0 And (sStr.EndsWith(vbNullChar) Or sStr.EndsWith("・")) Then
            num -= 1
        End If

        ' The length is clamped to the bytes left after the (possibly moved) start.
        If (num + CutLen) > iBiteLen Then
            CutLen = iBiteLen - num
        End If

        sStr = oEncoding.GetString(array, num, CutLen)

        ' If the slice ends in NUL or "・", the trailing byte is dropped, shortening the result by
        ' one byte instead of extending it.
        If (sStr.EndsWith(vbNullChar) Or sStr.EndsWith("・")) Then
            CutLen -= 1
        End If

        Return oEncoding.GetString(array, num, CutLen)

    End Function
    ''' <summary>
    ''' Leftmost CutLen Shift_JIS bytes, with PF_STRINGMID's rule of taking one extra byte rather
    ''' than splitting a two-byte character at the end.
    ''' </summary>
    Public Function PF_STRINGLEFT(ByVal CutTxt As String, ByVal CutLen As Integer) As String

        Return PF_STRINGMID(CutTxt, 1, CutLen)

    End Function
    '''　-----------------------------------------------------------------------------
    '''    <summary>
    ''' 連結用　文字列指定位置の指定バイト数を切り出し
    '''    </summary>
    '''    <param name="CutTxt">切出し対象文字列</param>
    '''    <param name="CutLen">切り出しバイト数</param>
    '''    <returns>切り出された文字列</returns>
    '''    <remarks></remarks>
    Public Function PF_LINKAGECUT(ByVal CutTxt As String, ByVal CutLen As Integer) As String
        ' Produces a field of CutLen Shift_JIS bytes for fixed-width concatenation: longer text is
        ' cut and shorter text is padded with spaces, e.g. ("abc", 5) gives "abc" plus 2 spaces.
        Dim oEncoding As System.Text.Encoding
        oEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim rtn As String = PF_STRINGMID(CutTxt, 1, CutLen)
        Dim len As Integer = CutLen

        ' Null or empty input leaves rtn Nothing, so the whole width becomes padding: (Nothing, 4)
        ' gives four spaces.
        If Nothing <> rtn Then
            len -= oEncoding.GetByteCount(rtn)
        End If

        ' Padding is added only when short; if PF_STRINGMID took an extra byte to keep a character
        ' whole, len is negative and the result is one byte over the width.
        Select Case len
            Case Is > 0
                rtn = rtn & Space(len)
        End Select

        Return rtn
    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 郵便バーコード作成データチェック
    ''' </summary>
    ''' <param name="sSet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Function PF_POSTALBARCHECK(sSet As String) As Boolean

        ' Validates data for a postal barcode: the first 7 characters must be digits, later ones
        ' digits, "-" or letters (either case, through ToUpper), and the total weight must not
        ' exceed 20, where a letter weighs 2 and any other character 1.
        Dim cKiso As String = "0123456789"
        Dim cHPost As String = "0123456789-ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        ' Null or empty input fails here and anything shorter than 7 characters on the next line.
        If Nothing = sSet Then Return False
        If 7 > sSet.Length Then Return False

        Dim i As Integer, j As Integer = 0, m As Integer

        For i = 0 To sSet.Length - 1

            ' Positions 0 to 6 are checked against digits only; from position 7 on, the wider set
            ' applies.
            If 7 > i Then
                m = cKiso.IndexOf(sSet.Substring(i, 1).ToUpper())
            Else
                m = cHPost.IndexOf(sSet.Substring(i, 1).ToUpper())
            End If

            If -1 = m Then Return False

            ' An index above 10 in cHPost is a letter (0 to 9 are digits, 10 is "-") and counts
            ' two units; in the first seven positions m is at most 9, so they count one each.
            ' Example "1234567-1A": 7+1+1+2 = 11 units, accepted.
            If 10 < m Then
                j += 2
            Else
                j += 1
            End If

            ' Stops as soon as the running weight passes 20, e.g. 7 digits followed by 7 letters
            ' reach 21 on the last letter.
            If j > 20 Then Return False

        Next

        If j > 20 Then Return False

        Return True

    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   計算項目チェック
    ''' </summary>
    ''' <param name="prmFNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Function PF_CALCUCHECK(ByVal prmFNo As Integer, Optional ByVal BolEnter As Boolean = False) As Boolean
        ' Reports whether any calculation row refers to field prmFNo. References are written
        ' "[NNN]" with a three-digit number, so field 7 is searched as "007]" in Keka (the result
        ' target, when BolEnter is True) or in Siki (the formula, otherwise) through a
        ' DataTable.Select LIKE filter.
        Dim i As Integer

        Dim sSQL As String
        Dim dRow() As DataRow

        If BolEnter Then
            sSQL = "Keka Like '%" & prmFNo.ToString("000") & "]%'"
        Else
            sSQL = "Siki Like '%" & prmFNo.ToString("000") & "]%'"
        End If

        ' Only the rows already held in the shared PD_DATATABLE_CALCU are searched; one match or
        ' more gives True.
        dRow = PD_DATATABLE_CALCU.Select(sSQL)
        i = dRow.Length
        If i > 0 Then
            Return True
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Prepares a formula and evaluates it through PF_EVAL. With bytType 0 the text is first
    ''' checked for parentheses and, if it has none or they do not pair up in number, it is wrapped
    ''' in double quotes so it evaluates as a literal string. "~CRLF~" markers become a
    ''' concatenation with a carriage return and line feed. Any runtime error jumps to EndExit,
    ''' which returns the text as prepared so far.
    ''' </summary>
    Function PF_ORIGINALKANSU(ByVal strInpSiki As String, Optional ByVal bytType As Byte = 1) As String
        On Error GoTo EndExit
        Dim sItem As String
        sItem = strInpSiki

        Dim OpenCnt As Integer
        Dim CloseCnt As Integer
        Dim StrFlag As Boolean
        Dim ChrCnt As Integer


        ' The quoting check runs only for bytType 0; the default 1 goes straight to the "~CRLF~"
        ' handling.
        If bytType = 0 Then

            OpenCnt = 0
            CloseCnt = 0
            StrFlag = False

            ' Parentheses are counted only outside double-quoted runs; StrFlag toggles on each
            ' quote character, so a "(" inside a quoted literal is ignored.
            For ChrCnt = 0 To sItem.Length - 1

                If StrFlag = True Then
                    If Chr(34) = sItem.Substring(ChrCnt, 1) Then
                        StrFlag = False
                    End If
                Else
                    If Chr(34) = sItem.Substring(ChrCnt, 1) Then
                        StrFlag = True
                    End If

                    If "(" = sItem.Substring(ChrCnt, 1) Then
                        OpenCnt += 1
                    End If
                    If ")" = sItem.Substring(ChrCnt, 1) Then
                        CloseCnt += 1
                    End If
                End If
            Next

            ' ｶｯｺの数をチェック
            If OpenCnt * CloseCnt = 0 OrElse OpenCnt <> CloseCnt Then
                ' Text with no parentheses at all, or unequal counts, gets a leading and a
                ' trailing quote unless already present: abc becomes "abc", while (1+2)*3 is left
                ' as it is.
                If Not sItem.Substring(0, 1) = Chr(34) Then
                    sItem = Chr(34) & sItem
                End If
                If Not sItem.Substring(sItem.Length - 1, 1) = Chr(34) Then
                    sItem = sItem & Chr(34)
                End If
            End If
        End If

        ' Each "~CRLF~" splits the text and the pieces are rejoined with " & Chr(13) & Chr(10) &
        ' ", so "A"~CRLF~"B" becomes "A" & Chr(13) & Chr(10) & "B". An empty piece becomes "" so
        ' the operator still has an operand.
        If sItem.Contains("~CRLF~") Then
            Dim aStrList() As String = sItem.Split(New String() {"~CRLF~"}, System.StringSplitOptions.None)
            sItem = aStrList(0)
            For i As Integer = 1 To aStrList.Length - 1
                sItem = sItem & " & Chr(13) & Chr(10) & " & IIf(aStrList(i) = "", Chr(34) & Chr(34), aStrList(i)).ToString
            Next
        End If

        Return PF_EVAL(sItem)

' Reached only on an error; returns the partly prepared text rather than a value, e.g. Nothing
' when strInpSiki is Nothing.
EndExit:
        Return sItem

    End Function
    ''' <summary>
    ''' Runs the calculation formulas in PD_DATATABLE_CALCU against the current record and writes
    ''' each result to its target field. The record row comes from a shared table chosen by
    ''' PD_SYORI.sMenuRet and the current row index; header fields are read from that row or, on the
    ''' form named "FRCard", from its controls, and line fields from a lines table. intLine selects
    ''' the line row used for line fields; -1 means none, so line fields read as 0 and line targets
    ''' are skipped, except in Sum formulas, which go over every line row. Formulas run in table
    ''' order, so a later formula can read a value an earlier one wrote.
    ''' </summary>
    Public Sub PF_FORM_CALCUl(Optional ByRef setForm As Form = Nothing, Optional ByVal intLine As Integer = -1,
                              Optional ByVal wRecCk As Boolean = False, Optional ByRef sGrid As DataGridView = Nothing)

        Dim i As Integer
        Dim hCard_Source As String ' ソースカード項目
        Dim hCard_Dist As String ' 代入するカード項目名
        Dim MaskNoStr(1) As String ' マスク番号文字列
        Dim hAmountStr As String ' 式に使われている値をすべて連結した文字列
        Dim hKakoStr As String ' 計算式

        Dim ConvType(1) As Integer ' 計算の型 1:数値
        Dim colIndex(1) As Integer

        Dim FormConrol As Form = setForm
        Dim YusuuDigit As Byte '有数桁
        Dim iTypeMask As Byte
        Dim hKeka As String ' 計算項目

        Dim bolLineCk As Boolean
        Dim bolMoji As Boolean

        Dim MaskNo As Integer
        Dim dRow2() As DataRow

        ' Rows with RecCk False form the default set; wRecCk True runs every formula row.
        If wRecCk = False Then
            dRow2 = PD_DATATABLE_CALCU.Select("RecCk=False")
        Else
            dRow2 = PD_DATATABLE_CALCU.Select()
        End If


        If dRow2.Length = 0 Then Exit Sub

        Dim bolCardForm As Boolean = True

        ' bolCardForm is True only for the form named "FRCard"; there header values are read from
        ' and written to the controls named in PD_CARD_CONTROL instead of the data row.
        Select Case setForm.Name
            Case "FRCard"
            Case Else
                bolCardForm = False
        End Select

        ' Whether the lines table exists decides whether line rows are loaded at all; the table
        ' checked depends on the form name or the menu code.
        If setForm.Name = "dRSelectAllInput" Then
            bolLineCk = basOledb.PF_TABLEEXISTS("DADataLines", 1, Nothing, False)
        Else
            Select Case PD_SYORI.sMenuRet
                Case "MS0301"
                    bolLineCk = basOledb.PF_TABLEEXISTS("DHDataLines", 0, Nothing, False)
                Case "MS0401"
                    bolLineCk = basOledb.PF_TABLEEXISTS("DMDataLines", 0, Nothing, False)
                Case "MS0601"
                    bolLineCk = basOledb.PF_TABLEEXISTS("DSDataLines", 1, Nothing, False)
                Case Else
                    bolLineCk = basOledb.PF_TABLEEXISTS("DWDataLines", 1, Nothing, False)
            End Select
        End If

        ' WorkRec becomes the current row of one of the shared data tables, so assignments to it
        ' below change that shared table directly.
        Dim WorkRec As DataRow = Nothing

        ' dTable holds the line rows: with intLine -1 they are read fresh from the database,
        ' otherwise dTable becomes the shared PD_DATATABLE_LINES itself, so line results written
        ' later land in that shared table.
        Dim adpLine As New OleDb.OleDbDataAdapter
        Dim dTable As New DataTable


        Try
            ConvType(0) = 0
            ConvType(1) = 0

            ' Each menu code picks the record table, the lines table and the key column, e.g.
            ' MS0401 uses D_No against DMDataLines, MS0301 uses W_No against DHDataLines and
            ' MS6701 uses Update_No. PD_SQLWORK is a shared variable overwritten by each query.
            Select Case PD_SYORI.sMenuRet
                Case "MS0401"
                    ' 入金取込
                    WorkRec = PD_DATATABLE_DATA.Rows(PD_SYORI.sCurrentRow)
                    MaskNo = CInt(WorkRec.Item("D_No").ToString)
                    If bolLineCk Then
                        If -1 = intLine Then
                            PD_SQLWORK = "Select * From DMDataLines Where D_No = " & MaskNo
                            adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                            adpLine.Fill(dTable)
                        Else
                            dTable = PD_DATATABLE_LINES
                        End If
                        adpLine.Dispose()
                    End If

                Case "MS6701"
                    ' 変更履歴参照
                    WorkRec = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
                    MaskNo = CInt(WorkRec.Item("Update_No").ToString)
                    If bolLineCk Then
                        If -1 = intLine Then
                            PD_SQLWORK = "Select * From DYDataLines Where Update_No = " & MaskNo
                            adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                            adpLine.Fill(dTable)
                        Else
                            dTable = PD_DATATABLE_LINES
                        End If
                        adpLine.Dispose()
                    End If

                Case "MS0301"
                    ' 発送伝票登録
                    WorkRec = PD_DATATABLE_DATA.Rows(PD_SYORI.sCurrentRow)
                    MaskNo = CInt(WorkRec.Item("D_No").ToString)
                    If bolLineCk Then
                        If -1 = intLine Then
                            PD_SQLWORK = "Select * From DHDataLines Where W_No = " & CInt(WorkRec.Item("W_No").ToString)
                            adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                            adpLine.Fill(dTable)
                        Else
                            dTable = PD_DATATABLE_LINES
                        End If
                        adpLine.Dispose()
                    End If

                ' For MS0201 on the form named "dRSelectAllInput", every row of DADataLines is
                ' loaded without a key filter, whether or not intLine is given.
                Case "MS0201"
                    If setForm.Name = "dRSelectAllInput" Then
                        ' 一括入力登録
                        WorkRec = PD_DATATABLE_ALLINPUT.Rows(PD_SYORI.sCurrentRow)
                        MaskNo = CInt(WorkRec.Item("D_No").ToString)
                        If bolLineCk Then
                            PD_SQLWORK = "Select * From DADataLines"
                            adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                            adpLine.Fill(dTable)
                        End If
                        adpLine.Dispose()

                    Else
                        ' 購入帳票登録
                        WorkRec = PD_DATATABLE_DATA.Rows(PD_SYORI.sCurrentRow)
                        MaskNo = CInt(WorkRec.Item("D_No").ToString)
                        If bolLineCk Then
                            ' An empty W_No makes the lines come from DMDataLines by D_No on the
                            ' data connection; otherwise from DWDataLines by W_No on the work
                            ' connection, or from the shared lines table when intLine is given.
                            If "" = WorkRec.Item("W_No").ToString Then
                                PD_SQLWORK = "Select * From DMDataLines Where D_No = " & MaskNo
                                adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                adpLine.Fill(dTable)
                            Else
                                If -1 = intLine Then
                                    PD_SQLWORK = "Select * From DWDataLines Where W_No = " & CInt(WorkRec.Item("W_No").ToString)
                                    adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                                    adpLine.Fill(dTable)
                                Else
                                    dTable = PD_DATATABLE_LINES
                                End If
                            End If
                            adpLine.Dispose()
                        End If
                    End If
                ' MS0601 reads the record from PD_DATATABLE_LIST and its lines by W_No from
                ' DSDataLines.
                Case "MS0601"
                    ' 臨時履歴帳票
                    WorkRec = PD_DATATABLE_LIST.Rows(PD_SYORI.sCurrentRow)
                    If bolLineCk Then
                        If -1 = intLine Then
                            PD_SQLWORK = "Select * From DSDataLines Where W_No = " & CInt(WorkRec.Item("W_No").ToString)
                            adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                            adpLine.Fill(dTable)
                        Else
                            dTable = PD_DATATABLE_LINES
                        End If
                        adpLine.Dispose()
                    End If

                ' Any other menu code: the form named "FRReserve" reads from PD_DATATABLE_RESERVE
                ' with DRDataLines, any other form from PD_DATATABLE_WORK with DWDataLines, both
                ' falling back to DMDataLines by D_No when W_No is empty.
                Case Else
                    ' 解除履歴
                    If "FRReserve" = FormConrol.Name Then
                        ' 発送予約
                        WorkRec = PD_DATATABLE_RESERVE.Rows(PD_SYORI.sCurrentRow)
                        MaskNo = CInt(WorkRec.Item("D_No").ToString)
                        If bolLineCk Then
                            If "" = WorkRec.Item("W_No").ToString Then
                                PD_SQLWORK = "Select * From DMDataLines Where D_No = " & MaskNo
                                adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                adpLine.Fill(dTable)
                            Else
                                If -1 = intLine Then
                                    PD_SQLWORK = "Select * From DRDataLines Where W_No = " & CInt(WorkRec.Item("W_No").ToString)
                                    adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                                    adpLine.Fill(dTable)
                                Else
                                    dTable = PD_DATATABLE_LINES
                                End If
                            End If
                            adpLine.Dispose()
                        End If
                    Else
                        ' Failures in this branch are swallowed, so WorkRec can stay Nothing and
                        ' dTable empty; a formula that then reads the record raises an error that
                        ' the calculation loop reports.
                        Try
                            WorkRec = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)
                            MaskNo = CInt(WorkRec.Item("D_No").ToString)
                            If bolLineCk Then
                                If "" = WorkRec.Item("W_No").ToString Then
                                    PD_SQLWORK = "Select * From DMDataLines Where D_No = " & MaskNo
                                    adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                    adpLine.Fill(dTable)
                                Else
                                    If -1 = intLine Then
                                        PD_SQLWORK = "Select * From DWDataLines Where W_No = " & CInt(WorkRec.Item("W_No").ToString)
                                        adpLine = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                                        adpLine.Fill(dTable)
                                    Else
                                        dTable = PD_DATATABLE_LINES
                                    End If
                                End If
                                adpLine.Dispose()
                            End If
                        Catch ex As Exception

                        End Try
                    End If

            End Select

        Catch ex As Exception

            ' A failure while loading shows a message box and no formula is run.
            MsgBox(Err.Description, vbCritical, "計算データ取得エラー")
            Exit Sub

        End Try

        Dim bolCalc As Boolean
        Dim bolTyou As Boolean

        Try

            '計算項目必要分回して式を行う
            For k = 0 To dRow2.Length - 1

                bolCalc = False
                bolTyou = False

                '通常文字・数字型の設定
                hKakoStr = dRow2(k).Item("Siki").ToString


                ' An empty Siki, equal to Nothing under VB string comparison, is skipped.
                If Nothing = hKakoStr Then Continue For

                ' A leading "文" marks a text formula: field values are inserted raw, text is not
                ' quoted, and the built string is stored as the result without evaluation. The
                ' marker is stripped before parsing.
                If hKakoStr.Substring(0, 1) = "文" Then
                    bolTyou = True
                    hKakoStr = hKakoStr.Substring(1)
                End If

                Dim hLineAmount As String

                hLineAmount = Nothing

                '式を作成
                If hKakoStr.PadRight(4).Substring(0, 3) = "Sum" Then

                    ' A formula starting "Sum" (PadRight keeps the Substring above safe for texts
                    ' shorter than three characters) is built once per line row and the results
                    ' added; with no line rows the result is "0".
                    If dTable.Rows.Count = 0 Then
                        hLineAmount = "0"
                    Else

                        ' Each row's term is built from the text after "Sum": for Sum([010]*[011])
                        ' and rows (2,3) and (4,5) the terms are (2*3) and (4*5), evaluated to 6
                        ' and 20, joined as "6+20" and evaluated to 26. Field values here are
                        ' inserted unquoted.
                        For i2 As Integer = 0 To dTable.Rows.Count - 1

                            hAmountStr = ""
                            ' Sum以降を書式文抽出

                            '計算式の各項目で一文字ずつループしていって計算式を構築
                            For i = 3 To hKakoStr.Length - 1
                                Select Case hKakoStr.Substring(i, 1)
                                    Case "["

                                        '抽出した項目番号を構築
                                        MaskNoStr(0) = "F" & hKakoStr.Substring(i + 1, 3)
                                        ' A token is "[" plus exactly three digits plus "]";
                                        ' MaskNo indexes PD_CARD_CONTROL when a card control
                                        ' supplies the value.
                                        MaskNo = CInt(hKakoStr.Substring(i + 1, 3))


                                        'マスク番号がクライアントのマスク一覧（全明細）にあればtrue
                                        If -1 < PD_MASKLIST_CARD.IndexOf(MaskNoStr(0)) Then
                                            '帳票カードからは自動計算しない
                                            If bolCardForm = False Then
                                                '計算している項目のコントロールが存在する場合　計算を実行
                                                If Nothing = WorkRec.Item(MaskNoStr(0)).ToString Then
                                                    hAmountStr = hAmountStr + "0"
                                                Else
                                                    hAmountStr = hAmountStr + WorkRec.Item(MaskNoStr(0)).ToString
                                                End If
                                            Else

                                                ' On the card form the header value is the control's
                                                ' text; an empty value becomes 0 so the term still
                                                ' parses.
                                                If Nothing = FormConrol.Controls(PD_CARD_CONTROL(MaskNo).sCONTROLNAME).Text Then
                                                    hAmountStr = hAmountStr + "0"
                                                Else
                                                    hAmountStr = hAmountStr + FormConrol.Controls(PD_CARD_CONTROL(MaskNo).sCONTROLNAME).Text
                                                End If
                                            End If

                                        ElseIf -1 < PD_MASKLIST_LINE.IndexOf(MaskNoStr(0)) Then

                                            ' Line fields come from row i2 of dTable, so each term
                                            ' uses one line's values.
                                            If Nothing = dTable.Rows(i2).Item(MaskNoStr(0)).ToString Then
                                                hAmountStr = hAmountStr + "0"
                                            Else
                                                hAmountStr = hAmountStr + dTable.Rows(i2).Item(MaskNoStr(0)).ToString
                                            End If
                                        End If

                                        ' i moves onto the "]" and the loop's own increment steps
                                        ' past it, so the five-character token is consumed.
                                        i = i + 4
                                        Continue For

                                End Select
                                ' 括弧開始と括弧終了の間に文字列を設定する
                                hAmountStr = hAmountStr & hKakoStr.Substring(i, 1)
                            Next

                            ' hLineAmount starts as Nothing, which equals "" under VB comparison,
                            ' so the first term gets no leading "+".
                            If Not Nothing = hLineAmount Then
                                hLineAmount = hLineAmount & "+"
                            End If

                            ' Each term is evaluated on its own before joining; a term that fails
                            ' to evaluate enters the sum as its formula text.
                            hLineAmount = hLineAmount & PF_EVAL(hAmountStr)

                        Next
                        hLineAmount = PF_EVAL(hLineAmount)

                    End If


                Else

                    ''計算式の各項目で一文字ずつループしていって計算式を構築
                    YusuuDigit = 1
                    ' Other formulas are built character by character, replacing each [NNN] token
                    ' with a value from the record, a card control or line row intLine, and
                    ' copying every other character unchanged.
                    For i = 0 To hKakoStr.Length - 1

                        Select Case hKakoStr.Substring(i, 1)


                            Case "["

                                '抽出した項目番号を構築
                                MaskNo = CInt(hKakoStr.Substring(i + 1, 3))
                                MaskNoStr(0) = "F" & hKakoStr.Substring(i + 1, 3)

                                'マスク番号がクライアントのマスク一覧（全明細）にあればtrue

                                iTypeMask = 1
                                ' The field's type in PD_DATATABLE_MASKALL decides quoting: types
                                ' 数値, 日付, 日時 and チェック (iTypeMask 1) are inserted raw, while any
                                ' other type, or a field not found, counts as text and is quoted.
                                Dim dRowMask() As DataRow = PD_DATATABLE_MASKALL.Select("F_No=" & MaskNo)
                                If dRowMask.Length = 0 Then
                                    '' 文字は項目名はそのまま
                                    iTypeMask = 0
                                Else


                                    Select Case dRowMask(0).Item("F_Type").ToString
                                        Case "数値", "日付", "日時", "チェック"
                                        Case Else
                                            ' 文字は項目名はそのまま
                                            iTypeMask = 0
                                    End Select

                                End If

                                'マスク番号がクライアントのマスク一覧（ヘッダー）にあればtrue(カードのとき)
                                If -1 < PD_MASKLIST_CARD.IndexOf(MaskNoStr(0)) Then
                                    '帳票カードからは自動計算しない
                                    If bolCardForm = False Then
                                        '項目名を自動計算式の自動数字に追加
                                        If bolTyou = True Then
                                            '文を使用した時

                                            hLineAmount = hLineAmount + WorkRec.Item(MaskNoStr(0)).ToString

                                        ElseIf Nothing = WorkRec.Item(MaskNoStr(0)).ToString Then
                                            ' An empty value becomes "" for text fields and 0 for
                                            ' others so the formula stays well-formed, e.g.
                                            ' [005]+1 with F005 empty gives 0+1.
                                            If 0 = iTypeMask Then
                                                hLineAmount = hLineAmount + Chr(34) & Chr(34)
                                            Else
                                                hLineAmount = hLineAmount + "0"
                                            End If
                                        Else
                                            If 0 = iTypeMask Then
                                                ' Non-empty text is quoted with PF_QUOTETEXT; values
                                                ' of the other types are inserted as stored.
                                                hLineAmount = hLineAmount + PF_QUOTETEXT(WorkRec.Item(MaskNoStr(0)).ToString)
                                            Else
                                                hLineAmount = hLineAmount + WorkRec.Item(MaskNoStr(0)).ToString

                                            End If

                                        End If
                                    Else

                                        '項目名を自動計算式の自動数字に追加
                                        hCard_Source = PD_CARD_CONTROL(MaskNo).sCONTROLNAME

                                        ' In text-formula mode the control's text is inserted raw,
                                        ' or "" when the form has no such control.
                                        If bolTyou = True Then
                                            '文を使用した時
                                            If FormConrol.Controls.ContainsKey(hCard_Source) Then
                                                hLineAmount = hLineAmount + FormConrol.Controls(hCard_Source).Text
                                            Else
                                                hLineAmount = hLineAmount + Chr(34) & Chr(34)
                                            End If
                                        Else
                                            ' A missing control is treated like an empty value.
                                            If FormConrol.Controls.ContainsKey(hCard_Source) Then
                                                If Nothing = FormConrol.Controls(hCard_Source).Text Then
                                                    If 0 = iTypeMask Then
                                                        hLineAmount = hLineAmount + Chr(34) & Chr(34)
                                                    Else
                                                        hLineAmount = hLineAmount + "0"
                                                    End If

                                                Else
                                                    If 0 = iTypeMask Then
                                                        hLineAmount = hLineAmount + PF_QUOTETEXT(FormConrol.Controls(hCard_Source).Text)
                                                    Else
                                                        ' Commas are removed from numeric control text, so
                                                        ' "1,234" enters the formula as 1234.
                                                        hLineAmount = hLineAmount + FormConrol.Controls(hCard_Source).Text.Replace(",", Nothing)
                                                    End If
                                                End If
                                            Else
                                                If 0 = iTypeMask Then
                                                    hLineAmount = hLineAmount + Chr(34) & Chr(34)
                                                Else
                                                    hLineAmount = hLineAmount + "0"
                                                End If
                                            End If

                                        End If
                                    End If


                                ElseIf -1 < PD_MASKLIST_LINE.IndexOf(MaskNoStr(0)) Then


                                    ' With no line selected (intLine -1) a line field adds nothing
                                    ' in text mode and 0 otherwise.
                                    If intLine = -1 Then
                                        If bolTyou = True Then
                                            ' 文を使用した時
                                            hLineAmount = hLineAmount & ""

                                        Else

                                            '項目名を自動計算式の自動数字に追加
                                            hLineAmount = hLineAmount + "0"

                                        End If

                                    Else
                                        If bolTyou = True Then
                                            ' 文を使用した時
                                            hLineAmount = hLineAmount + dTable.Rows(intLine).Item(MaskNoStr(0)).ToString

                                        Else
                                            If Nothing = dTable.Rows(intLine).Item(MaskNoStr(0)).ToString Then
                                                If 0 = iTypeMask Then
                                                    hLineAmount = hLineAmount + Chr(34) & Chr(34)
                                                Else
                                                    hLineAmount = hLineAmount + "0"
                                                End If
                                            Else
                                                If 0 = iTypeMask Then
                                                    hLineAmount = hLineAmount + PF_QUOTETEXT(dTable.Rows(intLine).Item(MaskNoStr(0)).ToString)

                                                Else
                                                    hLineAmount = hLineAmount + dTable.Rows(intLine).Item(MaskNoStr(0)).ToString
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' Consumes the rest of the five-character token as in the Sum
                                ' branch.
                                i = i + 4
                                bolMoji = False
                                Continue For

                            Case "/"
                                bolMoji = True
                            Case Else
                                bolMoji = False

                        End Select

                        ' 演算式の文字列を格納
                        hLineAmount = hLineAmount & hKakoStr.Substring(i, 1)

                    Next

                End If

                ' Barcode markers: each "{M07" or "{M10" in the built text is handed to
                ' PF_BARCODECHECK7 or PF_BARCODECHECK10 together with the 0-based index of its
                ' "{", and the text is replaced by what they return.
                If (hLineAmount Like "*M07*") Or (hLineAmount Like "*M10*") Then
                    If (hLineAmount Like "*{M07*") Or (hLineAmount Like "*{M10*") Or
                        (hLineAmount Like "*{M10*") Or (hLineAmount Like "{M10*") Then
                        For i = 0 To hLineAmount.Length - 1
                            If hLineAmount.Substring(i, 1) = "{" Then
                                Select Case hLineAmount.Substring(i, 4)
                                    Case "{M07"
                                        hLineAmount = PF_BARCODECHECK7(hLineAmount, i)
                                    Case "{M10"
                                        hLineAmount = PF_BARCODECHECK10(hLineAmount, i)
                                End Select
                            End If
                        Next
                    End If
                End If

                ' Keka names the target field as [NNN] and may start with "<", ">" or "=" to
                ' choose rounding; an empty Keka leaves the formula's result unused.
                hKeka = dRow2(k).Item("Keka").ToString 'ＤＢから取得した計算項目
                Dim hBackStr As String

                If Not hKeka = Nothing Then
                    If bolTyou = True Then
                        ' Text formulas store the built string without evaluation.
                        hBackStr = hLineAmount
                    Else
                        ' YusuuDigit is passed as bytType: it is set to 1 when a non-Sum formula
                        ' is built and otherwise keeps its previous value, starting at 0.
                        hLineAmount = PF_ORIGINALKANSU(hLineAmount, YusuuDigit)

                        If Nothing = hLineAmount Then
                            ' No value: text targets get "" and numeric ones "0", judged by
                            ' iTypeMask, which still holds the type of the last field token read.
                            If 0 = iTypeMask Then
                                hBackStr = ""
                            Else
                                hBackStr = "0"
                            End If
                        Else

                            If bolCalc = False Then
                                If 0 = iTypeMask Then
                                    hBackStr = hLineAmount
                                Else
                                    ' A value in exponent form is rewritten as a plain decimal,
                                    ' reading only the final character as the exponent: "1.5E-05"
                                    ' gives 4 zeros followed by the digits 15, i.e. "0.000015",
                                    ' cut to at most 14 digits after "0.".
                                    If hLineAmount.IndexOf("E") > -1 Then
                                        If hLineAmount.Substring(0, 1) = "-" Then
                                            hLineAmount = "-0." & Left(String.Empty.PadLeft(CInt(hLineAmount.Substring(hLineAmount.Length - 1)) - 1, "0"c) & Replace(Mid(hLineAmount, 2, InStr(hLineAmount, "E") - 1), ".", ""), 13)
                                        Else
                                            hLineAmount = "0." & Left(String.Empty.PadLeft(CInt(hLineAmount.Substring(hLineAmount.Length - 1)) - 1, "0"c) & Replace(Left(hLineAmount, InStr(hLineAmount, "E") - 1), ".", ""), 14)
                                        End If
                                    End If

                                    ' The first character of Keka picks rounding to a whole
                                    ' number: "<" floor, ">" ceiling, "=" half away from zero, so
                                    ' 2.5 gives 2, 3 and 3. Any other start keeps the value as
                                    ' evaluated.
                                    Select Case hKeka.Substring(0, 1)
                                        Case "<"
                                            hBackStr = PF_FLOOR(CDbl(hLineAmount), 0).ToString

                                        Case ">"
                                            hBackStr = PF_CEIL(CDbl(hLineAmount), 0).ToString

                                        Case "="
                                            hBackStr = PF_ROUND(CDbl(hLineAmount), 0).ToString

                                        Case Else
                                            hBackStr = hLineAmount
                                    End Select
                                End If

                            Else
                                hBackStr = "0"
                            End If
                        End If
                    End If

                    ' ソースカード項目
                    If -1 < hKeka.IndexOf("[") Then
                        ' The target number is the three characters after "["; a Keka without "["
                        ' is used whole, so it must then be the bare number for the CInt below.
                        hKeka = hKeka.Substring(hKeka.IndexOf("[") + 1, 3)
                    End If

                    hCard_Dist = "F" & hKeka
                    MaskNo = CInt(hKeka)

                    'マスク番号がクライアントのマスク一覧にあればtrue
                    MaskNoStr(0) = hCard_Dist

                    ' Header targets go to the record row (DBNull when there is no value) or, on
                    ' the card form, to the control's text; a control with a format string gets
                    ' numeric results formatted with it, e.g. "#,##0" turns 1234 into "1,234".
                    If -1 < PD_MASKLIST_CARD.IndexOf(hCard_Dist) Then
                        '帳票カードからは自動計算しない
                        If bolCardForm = False Then
                            If IsNothing(hBackStr) Then
                                WorkRec.Item(hCard_Dist) = DBNull.Value
                            Else
                                WorkRec.Item(hCard_Dist) = hBackStr
                            End If
                        Else
                            If PD_CARD_CONTROL(MaskNo).sFORMATSTRING = Nothing Then
                                If FormConrol.Controls.ContainsKey(PD_CARD_CONTROL(MaskNo).sCONTROLNAME) Then
                                    CType(FormConrol.Controls(PD_CARD_CONTROL(MaskNo).sCONTROLNAME), CS_MaxByteTextBox).Text = hBackStr
                                End If

                            Else ''フォーマット文字列に違いはあるか
                                If FormConrol.Controls.ContainsKey(PD_CARD_CONTROL(MaskNo).sCONTROLNAME) Then
                                    If IsNumeric(hBackStr) Then
                                        CType(FormConrol.Controls(PD_CARD_CONTROL(MaskNo).sCONTROLNAME), CS_MaxByteTextBox).Text = CDbl(hBackStr).ToString(PD_CARD_CONTROL(MaskNo).sFORMATSTRING)
                                    Else
                                        CType(FormConrol.Controls(PD_CARD_CONTROL(MaskNo).sCONTROLNAME), CS_MaxByteTextBox).Text = hBackStr
                                    End If
                                End If
                            End If

                        End If


                    ElseIf -1 < PD_MASKLIST_LINE.IndexOf(hCard_Dist) Then

                        ' Line targets are written only when a line is selected: into dTable's row
                        ' intLine or, when a grid is passed, into that grid row's cell named like
                        ' the field.
                        If Not intLine = -1 Then

                            If sGrid Is Nothing Then
                                If IsNothing(hBackStr) Then
                                    dTable.Rows(intLine).Item(MaskNoStr(0)) = DBNull.Value
                                Else
                                    dTable.Rows(intLine).Item(MaskNoStr(0)) = hBackStr
                                End If
                            Else

                                sGrid.Rows(intLine).Cells(MaskNoStr(0)).Value = hBackStr

                            End If

                        End If
                    End If
                End If

            Next k
        Catch ex As Exception
            ' An error stops the remaining formulas; results already written stay in place.
            MsgBox(Err.Description, vbCritical, "計算式実行時エラー")
            Exit Sub
        End Try

        Try
            ' Releases the working references; errors during this cleanup are ignored.
            WorkRec = Nothing
            dTable.Dispose()
            dRow2 = Nothing
        Catch ex As Exception

        End Try



    End Sub
    ''' <summary>
    ''' Variant of PF_FORM_CALCUl for callers that pass the record row, the lines table and the
    ''' card-control list directly. Formulas are read fresh from table SMKeisan on the data
    ''' connection in SumID order, so a formula can read a field written by an earlier one.
    ''' bolCardCheck stays True, so header fields are read from and written to setForm's controls
    ''' named in CARDCTL.
    ''' </summary>
    Public Sub PF_ALLINPUTFORM_CALCUl(Optional ByRef setForm As Form = Nothing, Optional ByVal intLine As Integer = -1, Optional wRecCk As Boolean = False,
                                      Optional ByRef ROWDATA As DataRow = Nothing, Optional ByRef TBLLINE As DataTable = Nothing, Optional ByVal CARDCTL As PC_FORMCONTROL_CONTEXT() = Nothing)

        Dim OpenCnt As Integer = 0
        Dim CloseCnt As Integer = 0
        Dim hRecCnt As Integer
        Dim ChrCnt As Integer
        Dim i As Integer
        Dim hCard_Source As String = "" ' ソースカード項目
        Dim hCard_Dist As String ' 代入するカード項目名
        Dim MaskNoStr(1) As String ' マスク番号文字列
        Dim hKakoStr As String ' 計算式
        Dim ConvType(1) As Integer ' 計算の型 1:数値
        Dim colIndex(1) As Integer
        Dim FormConrol As Form = setForm
        Dim hStr As String
        Dim YusuuDigit As Byte '有数桁
        Dim iTypeMask As Byte
        Dim hKeka As String ' 計算項目
        Dim MaskNo As Integer = 0
        Dim hShosaiStr As String ' 式に使われている値をすべて連結した文字列
        Dim bolCardCheck As Boolean = True
        Dim bolLineCk As Boolean = True

        If IsNothing(TBLLINE) Then
            bolLineCk = False
        End If

        ' RecCk filtering matches PF_FORM_CALCUl: only rows with RecCk False unless wRecCk is
        ' True. PD_SQLWORK is the shared query variable and is overwritten.
        PD_SQLWORK = "SELECT * FROM SMKeisan"

        If wRecCk = False Then
            PD_SQLWORK = PD_SQLWORK & " WHERE RecCk=False"
        End If
        PD_SQLWORK = PD_SQLWORK & " Order By SumID"


        Dim adpCalcu As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim dtCalcu As New DataTable

        adpCalcu.Fill(dtCalcu)
        ' With no formulas the table and adapter are released and nothing changes.
        If dtCalcu.Rows.Count = 0 Then
            dtCalcu.Dispose()
            adpCalcu.Dispose()
            Exit Sub
        End If

        With dtCalcu
            Dim bolCalc As Boolean
            Dim bolTyou As Boolean

            ConvType(0) = 0
            ConvType(1) = 0

            '計算項目必要分回して式を行う
            For k = 0 To .Rows.Count - 1

                bolCalc = False
                bolTyou = False

                '通常文字・数字型の設定
                hKakoStr = .Rows(k).Item("siki").ToString

                ' Empty formulas are skipped.
                If "" = hKakoStr Then Continue For

                ' A leading "文" marks a text formula whose built string is stored without
                ' evaluation; the marker is stripped first.
                If hKakoStr.Substring(0, 1) = "文" Then
                    bolTyou = True
                    hKakoStr = hKakoStr.Substring(1)
                End If

                hShosaiStr = Nothing

                '式を作成
                If hKakoStr.Substring(0, 3) = "Sum" Then
                    ' Sum formulas: one evaluated term per row of TBLLINE, joined with "+" and
                    ' evaluated again, as in PF_FORM_CALCUl; TBLLINE must be supplied for them.
                    For i2 As Integer = 0 To TBLLINE.Rows.Count - 1

                        hStr = ""

                        ' Sum以降を書式文抽出

                        '計算式の各項目で一文字ずつループしていって計算式を構築
                        For i = 3 To hKakoStr.Length - 1
                            Select Case hKakoStr.Substring(i, 1)
                                Case "["

                                    '抽出した項目番号を構築
                                    MaskNoStr(0) = "F" & hKakoStr.Substring(i + 1, 3)
                                    MaskNo = CInt(hKakoStr.Substring(i + 1, 3))

                                    'マスク番号がクライアントのマスク一覧（全明細）にあればtrue
                                    If InStr(PD_MASKLIST_CARD, MaskNoStr(0)) > 0 Then
                                        ' bolCardCheck is True, so a header value comes from the
                                        ' form control named in CARDCTL; empty text becomes 0.
                                        If bolCardCheck = False Then
                                            '計算している項目のコントロールが存在する場合　計算を実行
                                            If "" = ROWDATA.Item(MaskNoStr(0)).ToString Then
                                                hStr = hStr + "0"
                                            Else
                                                hStr = hStr + ROWDATA.Item(MaskNoStr(0)).ToString
                                            End If
                                        Else
                                            If "" = setForm.Controls(CARDCTL(MaskNo).sCONTROLNAME).Text Then
                                                hStr = hStr + "0"
                                            Else
                                                hStr = hStr + setForm.Controls(CARDCTL(MaskNo).sCONTROLNAME).Text
                                            End If
                                        End If

                                    ElseIf -1 < PD_MASKLIST_LINE.IndexOf(MaskNoStr(0)) Then

                                        ' Line values come from row i2 of TBLLINE; empty ones
                                        ' become 0.
                                        If "" = TBLLINE.Rows(i2).Item(MaskNoStr(0)).ToString Then
                                            hStr = hStr + "0"
                                        Else
                                            hStr = hStr + TBLLINE.Rows(i2).Item(MaskNoStr(0)).ToString
                                        End If

                                    End If

                                    ' Moves onto the "]" so the loop increment steps past the
                                    ' whole token.
                                    i = i + 4
                                    Continue For

                            End Select
                            ' 1 文字ずつ追加 (括弧開始と括弧終了の間に文字列を設定する)
                            hStr = hStr & hKakoStr.Substring(i, 1)
                        Next

                        ' hShosaiStr starts as Nothing, which equals "" here, so the first term
                        ' has no "+" before it.
                        If Not "" = hShosaiStr Then
                            hShosaiStr = hShosaiStr & "+"
                        End If

                        hShosaiStr = hShosaiStr & PF_EVAL(hStr)

                    Next
                    hShosaiStr = PF_EVAL(hShosaiStr)


                Else

                    ' Non-Sum formulas use 1-based Mid positions, so i runs from 1 to the length
                    ' and a token starting at i spans i to i+4.
                    hRecCnt = hKakoStr.Length

                    '計算式の各項目で一文字ずつループしていって計算式を構築
                    YusuuDigit = 1
                    For i = 1 To hRecCnt

                        Select Case Mid(hKakoStr, i, 1)

                            Case "["

                                MaskNo = CInt(Mid(hKakoStr, i + 1, 3))

                                '抽出した項目番号を構築
                                MaskNoStr(0) = "F" & Mid(hKakoStr, i + 1, 3)
                                iTypeMask = 1
                                ' Linear search of PD_DATATABLE_MASKALL for the field's type; text
                                ' types clear iTypeMask so values are quoted. Unlike
                                ' PF_FORM_CALCUl, a field not found keeps iTypeMask 1 and its
                                ' value is inserted raw.
                                For ChrCnt = 0 To PD_DATATABLE_MASKALL.Rows.Count - 1

                                    If MaskNo = CInt(PD_DATATABLE_MASKALL.Rows(ChrCnt).Item("F_No").ToString) Then
                                        Select Case PD_DATATABLE_MASKALL.Rows(ChrCnt).Item("F_Type").ToString
                                            Case "数値", "日付", "日時", "チェック"
                                                ''数値型はそのまま
                                            Case Else
                                                ''文字型はダブルクオーテーションを付ける
                                                iTypeMask = 0
                                        End Select
                                        Exit For
                                    End If
                                Next

                                'マスク番号がクライアントのマスク一覧（ヘッダー）にあればtrue(カードのとき)
                                If InStr(PD_MASKLIST_CARD, MaskNoStr(0)) > 0 Then
                                    ' With bolCardCheck True the card-control branch below
                                    ' supplies header values.
                                    If bolCardCheck = False Then
                                        '項目名を自動計算式の自動数字に追加
                                        If bolTyou = True Then
                                            '文を使用した時
                                            hShosaiStr = hShosaiStr & ROWDATA.Item(MaskNoStr(0)).ToString
                                        Else

                                            If "" = ROWDATA.Item(MaskNoStr(0)).ToString Then
                                                If iTypeMask = 0 Then
                                                    hShosaiStr = hShosaiStr & Chr(34) & Chr(34)
                                                Else
                                                    hShosaiStr = hShosaiStr & "0"
                                                End If
                                            Else
                                                If iTypeMask = 0 Then
                                                    hShosaiStr = hShosaiStr & PF_QUOTETEXT(ROWDATA.Item(MaskNoStr(0)).ToString)
                                                Else
                                                    hShosaiStr = hShosaiStr & ROWDATA.Item(MaskNoStr(0)).ToString
                                                End If

                                            End If
                                        End If

                                    Else
                                        '項目名を自動計算式の自動数字に追加

                                        hCard_Source = CARDCTL(MaskNo).sCONTROLNAME

                                        If bolTyou = True Then
                                            '文を使用した時
                                            hShosaiStr = hShosaiStr & setForm.Controls(hCard_Source).Text
                                        Else
                                            ' Empty control text becomes "" or 0 by type as in
                                            ' PF_FORM_CALCUl; commas are not removed here.
                                            If "" = setForm.Controls(hCard_Source).Text Then
                                                If iTypeMask = 0 Then
                                                    hShosaiStr = hShosaiStr & Chr(34) & Chr(34)
                                                Else
                                                    hShosaiStr = hShosaiStr & "0"
                                                End If
                                            Else
                                                If iTypeMask = 0 Then
                                                    hShosaiStr = hShosaiStr & PF_QUOTETEXT(setForm.Controls(hCard_Source).Text)

                                                Else
                                                    hShosaiStr = hShosaiStr & setForm.Controls(hCard_Source).Text
                                                End If
                                            End If
                                        End If
                                    End If

                                Else

                                    ' Line fields: nothing or 0 when intLine is -1, otherwise the
                                    ' value from TBLLINE row intLine, quoted for text types.
                                    If InStr(PD_MASKLIST_LINE, MaskNoStr(0)) > 0 Then


                                        If intLine = -1 Then
                                            If bolTyou = True Then
                                                ' 文を使用した時
                                                hShosaiStr = hShosaiStr & ""

                                            Else

                                                '項目名を自動計算式の自動数字に追加
                                                hShosaiStr = hShosaiStr & "0"

                                            End If

                                        Else
                                            If bolTyou = True Then
                                                ' 文を使用した時
                                                hShosaiStr = hShosaiStr & TBLLINE.Rows(intLine).Item(MaskNoStr(0)).ToString

                                            Else
                                                If "" = TBLLINE.Rows(intLine).Item(MaskNoStr(0)).ToString Then
                                                    If iTypeMask = 0 Then
                                                        hShosaiStr = hShosaiStr & Chr(34) & Chr(34)
                                                    Else
                                                        hShosaiStr = hShosaiStr & "0"
                                                    End If
                                                Else
                                                    If iTypeMask = 0 Then
                                                        hShosaiStr = hShosaiStr & PF_QUOTETEXT(TBLLINE.Rows(intLine).Item(MaskNoStr(0)).ToString)
                                                    Else
                                                        hShosaiStr = hShosaiStr & TBLLINE.Rows(intLine).Item(MaskNoStr(0)).ToString
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                End If

                                ' Consumes the rest of the five-character token.
                                i = i + 4
                                Continue For
                            Case Else

                        End Select

                        ' 文字の指定の処理
                        hShosaiStr = hShosaiStr & Mid(hKakoStr, i, 1)

                    Next

                End If

                ' Barcode markers are replaced as in PF_FORM_CALCUl, except that i here is the
                ' 1-based position of the "{".
                If (hShosaiStr Like "*M07*") Or (hShosaiStr Like "*M10*") Then
                    If (hShosaiStr Like "*{M07*") Or (hShosaiStr Like "*{M10*") Or
                        (hShosaiStr Like "*{M10*") Or (hShosaiStr Like "{M10*") Then
                        hRecCnt = Len(hShosaiStr)

                        For i = 1 To hRecCnt
                            If Mid(hShosaiStr, i, 1) = "{" Then
                                Dim arg As String = Mid(hShosaiStr, i, 4)
                                Select Case arg

                                    Case "{M07"

                                        hShosaiStr = PF_BARCODECHECK7(hShosaiStr, i)


                                    Case "{M10"


                                        hShosaiStr = PF_BARCODECHECK10(hShosaiStr, i)


                                End Select
                            End If
                        Next
                    End If
                End If

                ' Keka holds the target field and the optional rounding prefix.
                hKeka = .Rows(k).Item("Keka").ToString 'ＤＢから取得した計算項目


                If Not hKeka = Nothing Then
                    If bolTyou = True Then
                        hStr = hShosaiStr
                    Else
                        ''有数桁の補正
                        hShosaiStr = PF_ORIGINALKANSU(hShosaiStr, YusuuDigit)

                        ' Unlike PF_FORM_CALCUl, a Nothing result is not mapped to "" or "0"; the
                        ' exponent rewrite and rounding work on the evaluated text directly.
                        If bolCalc = False Then
                            If InStr(hShosaiStr, "E") > 0 Then
                                If Left(hShosaiStr, 1) = "-" Then
                                    hShosaiStr = "-0." & Left(String.Empty.PadLeft(CInt(hShosaiStr.Substring(hShosaiStr.Length - 1)) - 1, "0"c) & Replace(Mid(hShosaiStr, 2, InStr(hShosaiStr, "E") - 1), ".", ""), 13)
                                Else
                                    hShosaiStr = "0." & Left(String.Empty.PadLeft(CInt(hShosaiStr.Substring(hShosaiStr.Length - 1)) - 1, "0"c) & Replace(Left(hShosaiStr, InStr(hShosaiStr, "E") - 1), ".", ""), 14)
                                End If
                            End If
                            ' Rounding is chosen by Keka's first character, as in PF_FORM_CALCUl.
                            Select Case Left(hKeka, 1)
                                Case "<"
                                    hStr = PF_FLOOR(CDbl(hShosaiStr), CInt(hKeka)).ToString

                                Case ">"
                                    hStr = PF_CEIL(CDbl(hShosaiStr), CInt(hKeka)).ToString

                                Case "="
                                    hStr = PF_ROUND(CDbl(hShosaiStr), CInt(hKeka)).ToString

                                Case Else

                                    hStr = hShosaiStr
                            End Select
                        Else
                            hStr = "0"
                        End If
                    End If


                    ' ソースカード項目
                    If InStr(hKeka, "[") > 0 Then
                        ' The target number is the three characters after "[", taken with 1-based
                        ' Mid.
                        hKeka = Mid(hKeka, InStr(hKeka, "[") + 1, 3)
                    End If

                    hCard_Dist = "F" & hKeka
                    MaskNo = CInt(hKeka)

                    'マスク番号がクライアントのマスク一覧にあればtrue
                    MaskNoStr(0) = hCard_Dist
                    ' Header results go to the form control; line results go into TBLLINE row
                    ' intLine when a line is selected.
                    If InStr(PD_MASKLIST_CARD, hCard_Dist) > 0 Then
                        If bolCardCheck = False Then
                            If IsNothing(hStr) Then
                                ROWDATA.Item(hCard_Dist) = DBNull.Value
                            Else
                                ROWDATA.Item(hCard_Dist) = hStr
                            End If
                        Else
                            setForm.Controls(CARDCTL(MaskNo).sCONTROLNAME).Text = hStr
                        End If

                    ElseIf InStr(PD_MASKLIST_LINE, hCard_Dist) > 0 Then

                        If Not intLine = -1 Then
                            If IsNothing(hStr) Then
                                TBLLINE.Rows(intLine).Item(MaskNoStr(0)) = DBNull.Value
                            Else
                                TBLLINE.Rows(intLine).Item(MaskNoStr(0)) = hStr

                            End If
                        End If
                    End If
                End If

            Next k
            ' Disposes the formula table once every formula has run.
            .Dispose()
        End With
        adpCalcu.Dispose()

    End Sub
    ''' <summary>
    ''' Rounds to iDigits decimal places with halves away from zero: PF_ROUND(2.5, 0) = 3,
    ''' PF_ROUND(-2.5, 0) = -3, and a negative iDigits rounds to tens, e.g. PF_ROUND(1234, -1) is
    ''' about 1230. Scaling is in binary floating point, so a value such as 2.345 may not scale to
    ''' exactly 234.5.
    ''' </summary>
    Public Function PF_ROUND(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        Dim dCoef As Double = System.Math.Pow(10, iDigits)

        Return System.Math.Round(dValue * dCoef, MidpointRounding.AwayFromZero) / dCoef
    End Function
    ''' <summary>
    ''' Rounds toward negative infinity at iDigits places: PF_FLOOR(-1.25, 1) scales to -12.5,
    ''' floors to -13 and returns -1.3.
    ''' </summary>
    Public Function PF_FLOOR(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        Dim dCoef As Double = System.Math.Pow(10, iDigits)

        Return System.Math.Floor(dValue * dCoef) / dCoef
    End Function
    ''' <summary>
    ''' Rounds toward positive infinity at iDigits places: PF_CEIL(1.21, 1) scales to 12.1, ceils to
    ''' 13 and returns 1.3.
    ''' </summary>
    Public Function PF_CEIL(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        Dim dCoef As Double = System.Math.Pow(10, iDigits)

        Return System.Math.Ceiling(dValue * dCoef) / dCoef
    End Function
    ''' <summary>
    ''' Appends the remainder of the number divided by 7: "100" gives 100 - 14*7 = 2 and returns
    ''' "1002". The text passes through CDbl, so leading zeros are dropped ("0100" also gives
    ''' "1002") and non-numeric text raises an error.
    ''' </summary>
    Public Function PF_CHECKDIGIT7(ByVal prmStr As String) As String

        Dim lStr As Double = CDbl(prmStr)
        Dim rStr As String = lStr - Int(lStr / 7) * 7

        Return lStr & rStr

    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' モジュラス7チェックデジット算出処理
    ''' </summary>
    ''' <param name="InpText">対象文字列</param>
    ''' <param name="hInPint">開始位置（"{M07"の位置）</param>
    ''' <returns></returns>
    ''' <remarks>ＧＴ７新機能 全文字全項目計算式リーダ
    ''' </remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Function PF_BARCODECHECK7(ByVal InpText As String, ByVal hInPint As Integer) As String

        ' Computes a modulus-7 check digit. Any error, including text that CDbl cannot parse,
        ' jumps to SUB_E and returns InpText unchanged.
        On Error GoTo SUB_E
        Dim HitBarCode As String
        Dim i As Long
        Dim longNo As Double

        longNo = CDbl(InpText)
        ' iSan7 is the quotient; its fraction is removed below by cutting its string form at the
        ' decimal point.
        Dim iSan7 As Double = longNo / 7

        ' A position of 1 or more marks where "{M07" sits in InpText: the digits after the marker
        ' up to "}" get a check digit, a flag character after the marker equal to 1 selects 7
        ' minus the remainder, and the marker text is replaced by the result.
        If hInPint >= 1 Then
            HitBarCode = InpText.Substring(hInPint + 4)
            HitBarCode = HitBarCode.Substring(0, (HitBarCode.IndexOf("}") - 1))

            If CStr(iSan7).IndexOf(".") > -1 Then
                iSan7 = CDbl(CStr(iSan7).Substring(0, CStr(iSan7).IndexOf(".") - 1))
            End If

            If CDbl(Mid$(InpText, hInPint + 4, 1)) = 1# Then
                i = 7 - CInt(longNo - iSan7 * 7)
            Else
                i = CInt(longNo - iSan7 * 7)
            End If

            HitBarCode = HitBarCode & CStr(i)

            ' Text before the marker and after the first "}" is kept around the result.
            Return Left(InpText, hInPint - 1) & HitBarCode & Mid(InpText, InStr(InpText, "}") + 1)


        Else

            ' A position below 1 means InpText itself is the number.
            HitBarCode = InpText
            If InStr(CStr(iSan7), ".") > 0 Then
                iSan7 = CDbl(Left$(CStr(iSan7), InStr(CStr(iSan7), ".") - 1))
            End If

            ' hInPint -1 appends 7 minus the remainder, any other value the plain remainder: "100"
            ' has remainder 2, giving "1002", or "1005" with -1; an exact multiple such as "14"
            ' gives "140", or "147" with -1.
            If hInPint = -1 Then
                i = 7 - CInt(longNo - iSan7 * 7)
            Else
                ' 基本ルートここ
                i = longNo - iSan7 * 7
            End If
            HitBarCode = HitBarCode & i

            Return HitBarCode

        End If

SUB_E:
        PF_BARCODECHECK7 = InpText

    End Function
    ''' -----------------------------------------------------------------------------
    '''モジュラス10ロジック
    ''' <param name="hInText">対象文字列</param>
    ''' <param name="hInPint">開始位置（"{M10"の位置）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Function PF_BARCODECHECK10(ByRef hInText As String, ByRef hInPint As Integer) As String

        ' Computes a modulus-10 check digit and appends it. Two weightings exist: doubling every
        ' other digit from the right and adding the digits of two-digit products, or weighting
        ' digits 3 and 1 alternately from the right. The check digit is 10 minus the sum mod 10,
        ' with 10 written as 0. Errors return hInText unchanged.
        Dim hSTR As String
        Dim ikey As Integer
        Dim i As Integer
        Dim j As Integer
        Dim wSum As Integer
        Dim k As Integer

        On Error GoTo END_check

        ' A position of 1 or more is a 1-based marker position: the marker "{M10", one flag
        ' character, the digits and "}" are replaced by the digits plus check digit; flag "1"
        ' selects doubling, anything else the 3 and 1 weights.
        If hInPint >= 1 Then
            hSTR = Mid(hInText, hInPint + 5)
            hSTR = Left(hSTR, InStr(hSTR, "}") - 1)
            If Mid(hInText, hInPint + 4, 1) = 1 Then
                i = 1
                ' i starts at 1 and is incremented before use, so the rightmost digit has an even
                ' i and is doubled. Digits 123: 3*2 = 6, 2, 1*2 = 2, sum 10, check 10 - 0 = 10
                ' written as 0, giving 1230.
                For ikey = Len(hSTR) To 1 Step -1

                    i = i + 1
                    If i Mod 2 = 0 Then

                        j = CInt(Mid(hSTR, ikey, 1)) * 2
                    Else

                        j = CInt(Mid(hSTR, ikey, 1))
                    End If
                    If j < 10 Then

                        wSum = wSum + j
                    Else

                        ' A two-digit product contributes the sum of its digits: 8*2 = 16 adds 1+6
                        ' = 7.
                        wSum = wSum + (CInt(Left(j, 1)) + CInt(Mid(j, 2, 1)))
                    End If
                Next
                wSum = 10 - wSum Mod 10

            Else
                i = 1
                ' The rightmost digit is weighted 3, the next 1, alternately. Example "{M100123}"
                ' at position 1: 3*3 + 2 + 1*3 = 14, check 10 - 4 = 6, result "1236".
                For ikey = Len(hSTR) To 1 Step -1
                    i = i + 1
                    If i Mod 2 = 0 Then
                        wSum = wSum + CInt(Mid(hSTR, ikey, 1)) * 3
                    Else
                        wSum = wSum + CInt(Mid(hSTR, ikey, 1))
                    End If
                Next

                wSum = 10 - wSum Mod 10
            End If

            ' A sum that is already a multiple of 10 gives 10 - 0 = 10, written as the single
            ' digit 0.
            If wSum = 10 Then
                hSTR = hSTR & "0"
            Else
                hSTR = hSTR & CStr(wSum)
            End If

            ' Everything before the marker and after the first "}" in the text is kept.
            Return Left(hInText, hInPint - 1) & hSTR & Mid(hInText, InStr(hInText, "}") + 1)
        Else
            ' Below 1 the whole text is the digit string: position 0 uses the 3 and 1 weights, a
            ' negative position the doubling rule.
            hSTR = hInText
            If hInPint = 0 Then
                k = 1
                For ikey = Len(hSTR) To 1 Step -1
                    k = k + 1
                    If k Mod 2 = 0 Then
                        wSum = wSum + CInt(Mid(hSTR, ikey, 1)) * 3
                    Else
                        wSum = wSum + CInt(Mid(hSTR, ikey, 1))
                    End If
                Next
                wSum = 10 - wSum Mod 10
            Else
                k = 1
                For ikey = Len(hSTR) To 1 Step -1
                    k = k + 1
                    If k Mod 2 = 0 Then
                        j = CInt(Mid(hSTR, ikey, 1)) * 2
                    Else
                        j = CInt(Mid(hSTR, ikey, 1))
                    End If
                    If j < 10 Then
                        wSum = wSum + j
                    Else
                        wSum = wSum + (CInt(Left(j, 1)) + CInt(Mid(j, 2, 1)))
                    End If
                Next
                wSum = 10 - wSum Mod 10
            End If
            If wSum = 10 Then
                hSTR = hSTR & "0"
            Else
                hSTR = hSTR & CStr(wSum)
            End If
            Return hSTR
        End If
        Exit Function

END_check:
        Return hInText
    End Function
    ''' <summary>
    ''' 数字（半角）を漢数字に変換
    ''' </summary>
    ''' <param name="InpStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function PF_NUMERICTOKANJI(ByVal InpStr As String) As String

        ' Converts each hyphen and digit, half-width or full-width, to the character at the same
        ' position in the 22-character replacement string, whose two halves match the two source
        ' halves; other characters pass through. "12-3" becomes "一二ー三", and empty input returns
        ' Nothing.
        Dim i As Integer
        Dim retStr As String = Nothing
        If Nothing = InpStr Then Return Nothing

        For i = 1 To Len(InpStr)
            If InStr("-0123456789－０１２３４５６７８９", Mid(InpStr, i, 1)) = 0 Then
                retStr = retStr & Mid(InpStr, i, 1)
            Else
                retStr = retStr & Mid("ー〇一二三四五六七八九ー〇一二三四五六七八九", InStr("-0123456789－０１２３４５６７８９", Mid(InpStr, i, 1)), 1)
            End If
        Next i

        Return retStr

    End Function
    ''' <summary>
    ''' 漢数字を数字（半角）に変換
    ''' </summary>
    ''' <param name="InpStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    Public Function PF_NUMERICTOASC(ByVal InpStr As String) As String

        ' Reverse of PF_NUMERICTOKANJI: each of the 11 characters in aKanji maps to the character
        ' at the same index in aAsc, so "一二ー三" becomes "12-3". The final Narrow conversion also
        ' turns full-width characters left over, such as "１", into half-width ones.
        Const aKanji As String = "ー〇一二三四五六七八九"
        Const aAsc As String = "-0123456789"

        Dim i As Integer
        Dim j As Integer
        Dim len As Integer
        Dim retStr As String = Nothing

        If Nothing = InpStr Then Return Nothing

        len = InpStr.Length - 1

        For i = 0 To len

            j = aKanji.IndexOf(InpStr.Substring(i, 1))

            If -1 = j Then
                retStr = retStr & InpStr.Substring(i, 1)
            Else
                retStr = retStr & aAsc.Substring(j, 1)
            End If

        Next i

        Return StrConv(retStr, VbStrConv.Narrow)

    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' YBNO_ALLダウンロード用住所作成
    ''' </summary>
    ''' <param name="prmPst"></param>
    ''' <param name="prmJyu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Function PF_YBCODERET(ByVal prmPst As String, ByVal prmJyu As String) As String

        ' Builds a barcode string from a postal code and an address. The code is normalised to 7
        ' half-width digits, the address is cut after the part that the YBNO_ALL table already
        ' associates with that code, and the rest goes to cYubin.GetYubin. Its upper-cased result
        ' is trimmed to 20 units, letters counting 2. Any exception returns Nothing.
        Try
            ' Narrow conversion turns full-width digits and hyphens into half-width ones, so
            ' "１２３－４５６７" becomes "1234567" once hyphens and spaces are removed.
            prmPst = StrConv(prmPst, VbStrConv.Narrow).Replace("-", Nothing).Replace(" ", "")

            ' Anything other than 7 characters after cleaning returns Nothing.
            If 7 <> prmPst.Length Then Return Nothing
            ' With the sCustomerBar setting on, codes ending in "00" give no result.
            If PD_SYSTEM_SETTING.sCustomerBar Then
                If "00" = prmPst.Substring(5, 2).ToString Then Return Nothing
            End If

            ' Both half-width and full-width spaces are removed; with no address left the result
            ' is just the postal code.
            prmJyu = prmJyu.Replace(" ", "").Replace("　", "")
            If "" = prmJyu Then Return prmPst

            Dim AddrChargeWork As String = prmJyu.Trim()
            Dim postalCode As String = prmPst

            ' A quote in the code is doubled before it enters the SQL literal.
            Dim cmdChk As String = "SELECT FADR FROM YBNO_ALL WHERE YBNO = '" & postalCode.Replace("'", "''") & "'"
            Dim fadr As String = basOledb.PF_EXECUTESCALAR(cmdChk, 3, True)
            Dim strCountry As String

            If Nothing <> fadr Then
                ' When the FADR text for the code appears in the address, everything up to and
                ' including it is removed.
                If -1 < AddrChargeWork.IndexOf(fadr) Then
                    AddrChargeWork = AddrChargeWork.Substring(AddrChargeWork.IndexOf(fadr) + fadr.Length)
                Else
                    Dim adr As String = ""
                    Dim sqlWhere As String = ""
                    strCountry = Left(AddrChargeWork, 3)

                    ' Otherwise a leading prefecture name is looked for: each listed
                    ' three-character name, or one of the three four-character names in the inner
                    ' Select, becomes adr, and anything else leaves it Nothing.
                    Select Case strCountry
                        Case "愛知県", "愛媛県", "茨城県", "岡山県", "沖縄県", "岩手県", "岐阜県", "宮崎県", "宮城県", "京都府", "熊本県", "群馬県"
                            adr = AddrChargeWork.Substring(0, 3)
                        Case "広島県", "香川県", "高知県", "佐賀県", "埼玉県", "三重県", "山形県", "山口県", "山梨県", "滋賀県", "秋田県", "新潟県"
                            adr = AddrChargeWork.Substring(0, 3)
                        Case "青森県", "静岡県", "石川県", "千葉県", "大阪府", "大分県", "長崎県", "長野県", "鳥取県", "島根県", "東京都", "徳島県"
                            adr = AddrChargeWork.Substring(0, 3)
                        Case "栃木県", "奈良県", "富山県", "福井県", "福岡県", "福島県", "兵庫県", "北海道"
                            adr = AddrChargeWork.Substring(0, 3)
                        Case Else
                            Dim strAddrWork As String = Left(AddrChargeWork, 4)
                            Select Case strAddrWork
                                Case "和歌山県", "神奈川県", "鹿児島県"
                                    adr = AddrChargeWork.Substring(0, 4)
                                Case Else
                                    adr = Nothing
                            End Select
                    End Select

                    ' The prefecture is stripped from the working address only when more text
                    ' follows it.
                    If adr <> Nothing Then
                        If AddrChargeWork.Length > adr.Length Then
                            AddrChargeWork = AddrChargeWork.Substring(adr.Length)
                        End If
                        If PD_SYSTEM_SETTING.sYBDICNEW Then
                            sqlWhere = sqlWhere & "SELECT * FROM YBNO_ALL WHERE SYANM Is Null And ADR1 = '" & adr & "' AND Fadr = '"
                        Else
                            sqlWhere = sqlWhere & "SELECT * FROM YBNO_ALL WHERE ADR1 = '" & adr & "' AND Fadr = '"
                        End If
                    Else
                        If PD_SYSTEM_SETTING.sYBDICNEW Then
                            sqlWhere = sqlWhere & "SELECT * FROM YBNO_ALL WHERE SYANM Is Null And Fadr = '"
                        Else
                            sqlWhere = sqlWhere & "SELECT * FROM YBNO_ALL WHERE Fadr = '"
                        End If
                    End If

                    ' Every YBNO_ALL row for the code is tried in turn; the first whose ADR2 plus
                    ' ADR3 appears in the address, in any of several spellings, cuts the address
                    ' after that match.
                    Dim cmd As String = "SELECT FADR, ADR2, ADR3 FROM YBNO_ALL WHERE YBNO = '" & postalCode.Replace("'", "''") & "'"
                    ' The shared adapter, table and command are replaced here, so they hold this
                    ' lookup afterwards.
                    PDADAPTER_POST = New OleDbDataAdapter(PDCOMMAND_POST)
                    PD_DATATABLE_POST = New DataTable
                    Dim adr2 As String
                    Dim adr3 As String
                    Dim adr3hankaku As String

                    PDCOMMAND_POST.CommandText = cmd
                    PDADAPTER_POST.Fill(PD_DATATABLE_POST)

                    For ii As Integer = 0 To PD_DATATABLE_POST.Rows.Count - 1
                        adr2 = PD_DATATABLE_POST.Rows(ii).Item("ADR2").ToString
                        adr3 = PD_DATATABLE_POST.Rows(ii).Item("ADR3").ToString

                        If -1 < AddrChargeWork.IndexOf(adr2 & adr3) Then
                            AddrChargeWork = AddrChargeWork.Substring(AddrChargeWork.IndexOf(adr2 & adr3) + (adr2 & adr3).ToString.Length)
                            Exit For
                        End If

                        ' Second try: ADR3 in half-width form, matched against the half-width
                        ' address; the position found there is used to cut the original address.
                        adr3hankaku = StrConv(adr3, VbStrConv.Narrow)
                        If -1 < StrConv(AddrChargeWork, VbStrConv.Narrow).IndexOf(adr2 & adr3hankaku) Then
                            AddrChargeWork = AddrChargeWork.Substring(StrConv(AddrChargeWork, VbStrConv.Narrow).IndexOf(adr2 & adr3hankaku) + (adr2 & adr3hankaku).ToString.Length)
                            Exit For
                        End If

                        ' The remaining tries change how numbers are written in ADR3: kanji
                        ' numerals with units to digits (三十 becomes 30), single kanji digits to
                        ' digits, and half-width digits to kanji.
                        adr3hankaku = PF_REPRACEKANJI2NUM(StrConv(adr3, VbStrConv.Narrow))
                        If -1 < StrConv(AddrChargeWork, VbStrConv.Narrow).IndexOf(adr2 & adr3hankaku) Then
                            AddrChargeWork = AddrChargeWork.Substring(StrConv(AddrChargeWork, VbStrConv.Narrow).IndexOf(adr2 & adr3hankaku) + (adr2 & adr3hankaku).ToString.Length)
                            Exit For
                        End If

                        adr3hankaku = PF_REPRACEKANSUJI2NUM(StrConv(adr3, VbStrConv.Narrow))
                        If -1 < StrConv(AddrChargeWork, VbStrConv.Narrow).IndexOf(adr2 & adr3hankaku) Then
                            AddrChargeWork = AddrChargeWork.Substring(StrConv(AddrChargeWork, VbStrConv.Narrow).IndexOf(adr2 & adr3hankaku) + (adr2 & adr3hankaku).ToString.Length)
                            Exit For
                        End If

                        adr3hankaku = PF_REPLACENUM2KANJI(StrConv(adr3, VbStrConv.Narrow))
                        If -1 < StrConv(AddrChargeWork, VbStrConv.Narrow).IndexOf(adr2 & adr3hankaku) Then
                            AddrChargeWork = AddrChargeWork.Substring(StrConv(AddrChargeWork, VbStrConv.Narrow).IndexOf(adr2 & adr3hankaku) + (adr2 & adr3hankaku).ToString.Length)
                            Exit For
                        End If
                    Next
                End If
            End If

            ' The rest of the address is made full-width before it is passed with the postal code
            ' to cYubin.GetYubin.
            Dim jyu As String = StrConv(AddrChargeWork, VbStrConv.Wide)
            Dim adr20 As String = ""
            Dim YubinStr As String = cYubin.GetYubin(postalCode, jyu).ToUpper
            Dim len As Integer = YubinStr.Length - 1
            Dim i As Integer = 0
            Dim j As Integer = 0

            ' Keeps at most 20 units, letters counting 2 and other characters 1: reaching exactly
            ' 20 keeps the current character, passing 20 drops it. E.g. 18 single-unit characters
            ' then a letter keep the letter (20); 19 then a letter cut before it (21).
            For i = 0 To len
                If -1 < "ABCDEFGHIJKLMNOPQRSTUVWXYZ".IndexOf(YubinStr.Substring(i, 1)) Then
                    j += 2
                Else
                    j += 1
                End If

                If 20 <= j Then
                    If 20 = j Then
                        YubinStr = YubinStr.Substring(0, i + 1)
                    Else
                        YubinStr = YubinStr.Substring(0, i)
                    End If
                    Exit For
                End If
            Next

            Return YubinStr

        Catch ex As Exception
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Turns kanji numerals with the units 十, 百 and 千 into decimal digits and copies every other
    ''' character. num holds the pending digit and gnum the running total, e.g. "三百二十五" gives "325"
    ''' and "二丁目" gives "2丁目".
    ''' </summary>
    Public Function PF_REPRACEKANJI2NUM(ByVal aNum As String) As String

        Dim i As Integer
        Dim a As Long
        Dim ret As String = ""
        Dim num As Long = 0
        Dim gnum As Long = 0
        If Nothing = aNum.ToString Then Return Nothing

        For i = 0 To Len(aNum) - 1
            ' The index in the lookup string is the value: 1 to 9 are digits, 10 to 12 the units,
            ' while 0 (a space) and -1 (not found) fall to Case Else and are copied.
            a = " 一二三四五六七八九十百千".IndexOf(aNum.Substring(i, 1))

            Select Case a
                Case 1 To 9
                    ' 数値は数値の間は加算
                    num = a
                Case 10 To 12
                    ' 単位は掛け算
                    If num = 0 Then num = 1
                    gnum = Long.Parse((gnum + num * (10 ^ (a - 9))).ToString)
                    num = 0
                Case Else
                    ' 漢字の場合
                    If num <> 0 Then
                        ' 漢字の前に数字があったら、そのまま数字に追加する
                        ' 漢数字の中に数字と漢数字が混ざっている事があるため。
                        ' 例：1千二百万3456人
                        gnum = gnum + num
                        num = 0
                    End If

                    If gnum <> 0 Then
                        ' 数字を変換バッファに追加した後に漢字が登場したら、
                        ' 変換バッファを返還して戻り値に追加する
                        ret = ret & gnum.ToString
                        gnum = 0
                    End If

                    ' 漢字をそのまま戻り値に追加する
                    ret = ret & aNum.Substring(i, 1)
            End Select
        Next

        ' Digits still pending at the end are added and written out.
        gnum = gnum + num
        If gnum <> 0 Then
            ' 残った
            ret = ret & gnum.ToString
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Replaces single kanji digits 一 to 九 with ASCII digits and copies everything else, with no
    ''' handling of units: "二丁目" gives "2丁目".
    ''' </summary>
    Public Function PF_REPRACEKANSUJI2NUM(ByVal aNum As String) As String

        Dim i As Integer
        Dim a As Long
        Dim ret As String = ""
        Dim num As Long = 0
        If Nothing = aNum.ToString Then Return Nothing

        For i = 0 To Len(aNum) - 1

            a = " 一二三四五六七八九".IndexOf(aNum.Substring(i, 1))

            Select Case a
                Case 1 To 9
                    ' 数値
                    num = a
                Case Else
                    ' 漢字の場合
                    If num <> 0 Then
                        ' 漢字の前に数字があったら、そのまま数字に追加する
                        ' 漢数字の中に数字と漢数字が混ざっている事があるため。
                        ' 例：1千二百万3456人
                        ret = ret & num.ToString
                        num = 0
                    End If
                    ' 漢字をそのまま戻り値に追加する
                    ret = ret & aNum.Substring(i, 1)
            End Select
        Next

        If num <> 0 Then
            ' 残った
            ret = ret & num.ToString
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Converts runs of ASCII digits to kanji through PF_REPLACENUM2KANJI2 when a non-digit
    ''' follows: "3丁目" gives "三丁目" and "12番" gives "十二番". A run at the very end of the text is
    ''' appended as digits via ToString.
    ''' </summary>
    Public Function PF_REPLACENUM2KANJI(ByVal aNum As String) As String

        Dim i As Integer
        Dim a As Long
        Dim ret As String = ""
        Dim num As Long = 0
        Dim gnum As Long = 0
        If Nothing = aNum.ToString Then Return Nothing

        For i = 0 To Len(aNum) - 1
            a = "0123456789".IndexOf(aNum.Substring(i, 1))

            Select Case a
                Case 0 To 9
                    ' 数値は数値の間は加算
                    If 0 < num Then num = num * 10
                    num = num + a
                Case Else
                    If num <> 0 Then
                        ret = ret & PF_REPLACENUM2KANJI2(num)
                        num = 0
                    End If
                    ' その他の通常文字
                    ret = ret & aNum.Substring(i, 1)
            End Select
        Next

        gnum = gnum + num
        If gnum <> Nothing Then
            ret = ret & gnum.ToString
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Spells a whole number in kanji four digits at a time, with 万, 億 and 兆 as group markers;
    ''' groups that are all zero are left out. Digits are reversed so each four-character chunk
    ''' lists a group's digits from the ones place upward, the order PF_REPLACENUM2KANJI4 expects.
    ''' E.g. 10000 reverses to "00001": the chunk "0000" is skipped and "1" gives 一万.
    ''' </summary>
    Public Function PF_REPLACENUM2KANJI2(ByVal aNum As Long) As String

        Dim i As Integer
        Dim str4 As String
        Dim aStr As String
        Dim ret As String = ""

        If Not IsNumeric(aNum) Then Return ret

        ' Zero is written as 〇.
        If 0 = aNum Then Return "〇"

        aStr = StrReverse(aNum.ToString)

        If 3 < Len(aStr) Then
            ' i takes 1, 5, 9, 13, so i \ 4 picks 0 (no marker), 万, 億 or 兆 from the marker string.
            For i = 1 To Len(aStr) Step 4
                str4 = aStr.Substring(i - 1, Math.Min(4, Len(aStr) - i + 1))
                If 0 < Double.Parse(str4) Then
                    ret = PF_REPLACENUM2KANJI4(str4) & " 万億兆".Substring(i \ 4, 1).Trim & ret
                End If
            Next
            Return ret
        End If

        ' Up to three digits need no group marker; i is still 0 here, selecting the blank first
        ' marker. E.g. 205 reverses to "502" and gives 二百五.
        str4 = aStr
        If 0 < Double.Parse(str4) Then
            ret = PF_REPLACENUM2KANJI4(str4) & " 万億兆".Substring(i, 1).Trim & ret
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Spells one group of at most four digits given ones-first: each non-zero digit gets its kanji
    ''' and the unit 十, 百 or 千 for its place and is put in front of the text so far, and zeros add
    ''' nothing. A 1 in the tens, hundreds or thousands place drops its 一, so "4321" (1234) gives
    ''' 千二百三十四.
    ''' </summary>
    Public Function PF_REPLACENUM2KANJI4(ByVal num4 As String) As String

        Dim ret As String = ""
        Dim i As Integer
        Dim a As String
        Dim k As String
        Dim b As Integer

        b = Len(num4)
        For i = 1 To b
            a = num4.Substring(i - 1, 1)
            Select Case a
                Case "0"
                Case Else
                    If "1" = a And i >= 2 Then
                        k = ""
                    Else
                        k = "一二三四五六七八九".Substring(Integer.Parse(a) - 1, 1)
                    End If
                    ret = k & " 十百千".Substring(i - 1, 1).Trim & ret
            End Select
        Next

        Return ret

    End Function


End Module
