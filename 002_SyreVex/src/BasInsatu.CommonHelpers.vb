' Shared printing helpers for form and label output. PF_PRINTOPTIONCALCU builds an expression by
' replacing bracketed tokens in a print condition with a count, caption text or record values,
' then passes it to PF_ORIGINALKANSU. Other helpers measure text to fit or centre it on a
' Graphics, format dates with an optional Japanese-era calendar, and load the printer menu and
' memo tables. Much of the work goes through module-level state rather than parameters: the
' calculation reads PD_DATAROW_PRINT, PD_DATALINE_PRINT, PD_DATATABLE_NINUSHI and
' PD_DATATABLE_MASKALL depending on the token and intSyub. PS_PRINTMENUSET uses PF_PRINTERCHECK
' while it rebuilds PD_DATATABLE_PRINTMENU, and PS_PRINTMEMORYSET refills PD_DATATABLE_MEMO.
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic

Partial Module BasInsatu
    ' + ========================================================================================================== +
    ' *   印刷関連共用 Modules
    ' + ========================================================================================================== +


    ' ************************************************************************************************
    '   印刷条件計算（帳票・ラベル印刷兼用）
    '   - 値及び、処理区分、条件式により様々な処理が実行される
    '   - [処理区分 = 0]文字列＆[値]数式として扱う　[bytType] = 0 (originalKansu により値が返される　[bytType]　は書き換えられる)
    '   - [処理区分 = 1]文字列として扱う
    '   - [PC01] : カウント
    '   - [Mr00] - ：　入力画面タイトル(0)、得意先(1)、条件設定(2)、データ項目(11～17)
    '   - [Sr00] - ：　入力画面タイトル(0)、得意先(1)、条件設定(2)、データ項目(11～17)
    '   - [1010]，"～
    '   - [Dr000] - ：　データリスト
    '   - すべて処理後 "   は削除する
    ' + ========================================================================================================== +
    Public Function PF_PRINTOPTIONCALCU(ByVal strinpTxt As String, ByVal strinpSiki As String, Optional ByVal intSyub As Integer = 1, Optional ByVal intPcnt As Integer = 1, Optional ByVal bytType As Byte = 0, Optional ByVal sLineNo As Integer = 0) As String
        ' The expression is built by copying strinpSiki one character at a time and replacing each
        ' '[' token with a value, and PF_ORIGINALKANSU's result is returned. Any exception along
        ' the way makes the whole call return the fixed error text instead, for example bad digits
        ' in a token, a row index out of range or a missing column.
        Dim wstr_retCalcu As String = Nothing    '戻り値

        Dim ii As Integer = 0
        Dim wstrSiki As String = "" 'Value計算用
        Dim wstrValue As String = ""    '計算用データ格納変数
        Dim w_int_Fno As Integer = 0 '指定項目のフィールド№
        Dim w_int_Ftype As Integer = 0 '指定項目の入力方式
        Dim wIninField As String = ""

        wstrSiki = Nothing

        Try
            ' Row n-1 of the mask table describes field n, and its F_Type column decides below how
            ' a field value is wrapped for the expression.
            Dim dt_maskrec As DataTable = PD_DATATABLE_MASKALL  'データソースセット　2015/12/02
            ' Inside the loop, ii is advanced past the rest of a token and the For step adds one
            ' more, so each skip count is the token length minus one.
            For ii = 0 To strinpSiki.Length - 1
                Dim wstr1 As String = strinpSiki.Substring(ii, 1)
                If wstr1 <> "[" Then
                    wstrSiki &= strinpSiki.Substring(ii, 1)
                Else
                    '印刷設定での制御にて記述　例：[データ項目]
                    Dim wstr3 As String = strinpSiki.PadRight(ii + 3).Substring(ii + 1, 2)
                    ' PadRight keeps Substring from throwing when a '[' sits near the end; the
                    ' padding spaces then match no code. The Case values are upper-case PC, MR, SR
                    ' and DR.
                    Select Case wstr3   '制御コードセット
                        Case "PC"     'カウント値
                            wstrSiki &= intPcnt.ToString
                            ' Skips the bracket, both code letters and one more character, which
                            ' covers a four-character token such as [PC].
                            ii += 3
                            ' bytType is ByVal, so this and every later assignment only reaches
                            ' the PF_ORIGINALKANSU call at the end; once a token sets it to 1,
                            ' nothing sets it back to 0.
                            bytType = 1 '表示計算の場合、文字列として処理する
                        Case "MR", "SR", "DR"
                            '出力タイトル部
                            wstrSiki &= strinpTxt
                            ' MR, SR and DR all insert strinpTxt unquoted and consume four
                            ' characters like PC, but leave bytType unchanged.
                            ii += 3
                        Case Else
                            ' A token shaped [nnn]{lll} names a field and its own detail line; for
                            ' example [012]{003} reads field 12 from PD_DATALINE_PRINT row index
                            ' 2.
                            If "]{" = strinpSiki.PadRight(ii + 6).Substring(ii + 4, 2) Then   '得意先データの場合
                                w_int_Fno = Integer.Parse(strinpSiki.PadRight(ii + 4).Substring(ii + 1, 3))
                                ' The line number from the token applies to this token only.
                                ' Later plain [nnn] tokens with intSyub 2 still read the line
                                ' passed in as sLineNo.
                                Dim wTokenLineNo As Integer = Integer.Parse(strinpSiki.PadRight(ii + 10).Substring(ii + 6, 3))
                                wstrValue = ""

                                wIninField = "F" & w_int_Fno.ToString("000")    '該当 Input フィールド
                                ' Line numbers are 1-based: a number past the last row yields
                                ' Nothing, while {000} reaches Rows(-1) and ends in the error
                                ' text.
                                If wTokenLineNo > PD_DATALINE_PRINT.Rows.Count Then
                                    wstrValue = Nothing
                                Else
                                    wstrValue = PD_DATALINE_PRINT.Rows(wTokenLineNo - 1).Item(PD_FNO(w_int_Fno)).ToString  'データ項目
                                End If

                                ' Fields 0 and 501 are inserted raw; every other number also needs
                                ' row Fno-1 to exist in the mask table.
                                Select Case w_int_Fno
                                    Case 0, 501
                                        '明細データの場合 "" 設定
                                    Case Else
                                        Dim wstrF_Type As String = dt_maskrec.Rows(w_int_Fno - 1).Item("F_Type").ToString()
                                        Select Case wstrF_Type
                                            Case "日付"
                                                ' A date is wrapped in # so the evaluator sees a
                                                ' date literal; an empty value stays empty.
                                                If "" <> wstrValue Then wstrValue = "#" & wstrValue & "#"
                                                bytType = 1
                                            Case "数値"
                                                ' VB string comparison treats Nothing as equal to
                                                ' "", so a line past the end becomes 0 here, False
                                                ' for a check field, or an empty quoted string for
                                                ' text.
                                                If "" = wstrValue Then
                                                    wstrValue = "0"
                                                End If
                                                bytType = 1
                                            Case "チェック"
                                                If "" = wstrValue Then
                                                    wstrValue = "False"
                                                End If
                                                bytType = 1
                                            Case Else   '文字列型
                                                If "" = wstrValue Then
                                                    wstrValue = """"""
                                                Else
                                                    wstrValue = """" & wstrValue & """"
                                                End If
                                        End Select
                                End Select
                                ' Skips the rest of the ten-character token: three digits, ']',
                                ' '{', three digits and the closing brace.
                                ii += 9
                            Else
                                Dim wstr4 As String = strinpSiki.PadRight(ii + 5).Substring(ii + 1, 4)
                                ' Codes 1010, 1020 and 1030 all insert strinpTxt unquoted, or 0
                                ' when it is Nothing or empty.
                                If wstr4 = "1010" OrElse wstr4 = "1020" OrElse wstr4 = "1030" Then  '"～"
                                    ii += 1
                                    bytType = 1
                                    If strinpTxt = Nothing Then
                                        wstrValue = "0"
                                    Else
                                        wstrValue = strinpTxt           '"～
                                    End If
                                    ' Together with the earlier increment this moves ii by six, so
                                    ' with the loop step seven characters are consumed: the
                                    ' bracket, four digits, ']' and the character after it.
                                    ii += 5
                                Else
                                    ' Any other token is read as a plain [nnn] field number;
                                    ' non-digits make Integer.Parse throw and the call returns the
                                    ' error text.
                                    w_int_Fno = Integer.Parse(strinpSiki.PadRight(ii + 4).Substring(ii + 1, 3))
                                    wstrValue = ""

                                    wIninField = "F" & w_int_Fno.ToString("000")    '該当 Input フィールド
                                    'その他の場合　自社データフィールド値設定（番頭）,日付,納品先,発注・入荷,受注
                                    Select Case intSyub
                                        ' intSyub picks the source of the value. 1 and 5 read the
                                        ' current record row, 2 reads detail line sLineNo, and 3
                                        ' reads the first row of PD_DATATABLE_NINUSHI. 4 and any
                                        ' other value leave the value empty.
                                        Case 1, 5
                                            '印刷時のみの処理
                                            If ReferenceEquals(PD_DATAROW_PRINT, Nothing) Then
                                                wstrValue = Nothing
                                            Else
                                                Select Case w_int_Fno
                                                    ' Numbers 511 to 515 read named columns that a
                                                    ' record may lack and fall back to 0 or an empty
                                                    ' string, while 0 and 501 read D_No and W_No, which
                                                    ' must exist.
                                                    Case 511
                                                        If PD_DATAROW_PRINT.Table.Columns.Contains("KuwakeNo") Then
                                                            wstrValue = PD_DATAROW_PRINT.Item("KuwakeNo").ToString  '区分
                                                        Else
                                                            wstrValue = "0"
                                                        End If
                                                    Case 512
                                                        If PD_DATAROW_PRINT.Table.Columns.Contains("PrintNo") Then
                                                            wstrValue = PD_DATAROW_PRINT.Item("PrintNo").ToString
                                                        Else
                                                            wstrValue = "0"
                                                        End If
                                                    Case 513
                                                        If PD_DATAROW_PRINT.Table.Columns.Contains("Kugiri") Then
                                                            wstrValue = PD_DATAROW_PRINT.Item("Kugiri").ToString  '区切り文字
                                                        Else
                                                            wstrValue = ""
                                                        End If
                                                    Case 514
                                                        If PD_DATAROW_PRINT.Table.Columns.Contains("YamatoCode") Then
                                                            wstrValue = PD_DATAROW_PRINT.Item("YamatoCode").ToString
                                                        Else
                                                            wstrValue = ""
                                                        End If
                                                    Case 515
                                                        If PD_DATAROW_PRINT.Table.Columns.Contains("KuwakeKubun") Then
                                                            wstrValue = PD_DATAROW_PRINT.Item("KuwakeKubun").ToString
                                                        Else
                                                            wstrValue = "0"
                                                        End If
                                                    Case 0
                                                        wstrValue = PD_DATAROW_PRINT.Item("D_No").ToString  '伝票№
                                                    Case 501
                                                        wstrValue = PD_DATAROW_PRINT.Item("W_No").ToString  '作業№
                                                    Case Else
                                                        wstrValue = PD_DATAROW_PRINT.Item(PD_FNO(w_int_Fno)).ToString  '該当者コード（番頭、担当）
                                                End Select
                                            End If
                                        Case 2
                                            ' sLineNo is 1-based; with its default of 0 this reads
                                            ' Rows(-1), which throws and yields the error text.
                                            If sLineNo > PD_DATALINE_PRINT.Rows.Count Then
                                                wstrValue = Nothing
                                            Else
                                                wstrValue = PD_DATALINE_PRINT.Rows(sLineNo - 1).Item(PD_FNO(w_int_Fno)).ToString  '明細データ
                                            End If
                                        Case 3
                                            If ReferenceEquals(PD_DATATABLE_NINUSHI, Nothing) Then
                                                wstrValue = Nothing
                                            Else
                                                ' Only row 0 is used, and the column name is F
                                                ' followed by the three-digit number, e.g. F012.
                                                wstrValue = PD_DATATABLE_NINUSHI.Rows(0).Item(wIninField).ToString
                                            End If
                                        Case 4
                                    End Select

                                    '文字列の場合を考慮する　121210
                                    Select Case w_int_Fno
                                        ' The fetched value is shaped by field number: 0 and 501
                                        ' stay raw, 511 and 512 become numbers, and 513 to 515
                                        ' become quoted text. All others follow the mask table's
                                        ' F_Type as in the [nnn]{lll} branch.
                                        Case 0, 501
                                            '章ナンバー以外は"" 設定
                                        Case 511, 512
                                            '数値型は 0 設定
                                            If "" = wstrValue Then
                                                wstrValue = "0"
                                            End If
                                            bytType = 1
                                        Case 513, 514, 515      'CSV 特有の項目追加 20130819
                                            '文字列にする 20130819
                                            If "" = wstrValue Then
                                                wstrValue = """"""
                                            Else
                                                wstrValue = """" & wstrValue & """"
                                            End If
                                        Case Else
                                            Dim wstrF_Type As String = dt_maskrec.Rows(w_int_Fno - 1).Item("F_Type").ToString()
                                            Select Case wstrF_Type
                                                Case "日付"
                                                    If "" <> wstrValue Then wstrValue = "#" & wstrValue & "#"
                                                    bytType = 1
                                                Case "数値"
                                                    '数値型は 0 設定
                                                    If "" = wstrValue Then
                                                        wstrValue = "0"
                                                    End If
                                                    bytType = 1
                                                Case "チェック"
                                                    If "" = wstrValue Then
                                                        wstrValue = "False"
                                                    End If
                                                    bytType = 1
                                                Case Else   '文字列型
                                                    If "" = wstrValue Then
                                                        wstrValue = """"""
                                                    Else
                                                        wstrValue = """" & wstrValue & """"
                                                    End If
                                            End Select
                                    End Select
                                    ' Skips the remaining four characters of the five-character
                                    ' [nnn] token.
                                    ii += 4
                                End If
                            End If
                            ' Appending Nothing adds no text. Worked example: "[012]*2" with
                            ' intSyub 1 and numeric field 12 holding 5 becomes "5*2", with bytType
                            ' 1, before evaluation.
                            wstrSiki &= wstrValue
                    End Select
                End If
            Next

            '**************************************************************
            dt_maskrec = Nothing
            '戻り式の再計算
            '値は bytType により変換される
            wstr_retCalcu = PF_ORIGINALKANSU(wstrSiki, bytType)

        Catch ex As Exception
            ' The same fixed text is returned for every failure, whether it happens while building
            ' the expression or inside PF_ORIGINALKANSU.
            wstr_retCalcu = "Torbenor-CalcuErr"

        End Try
        Return wstr_retCalcu
    End Function

    ''' <summary>
    ''' 入力された文字列と幅寄せ部の幅を引数に有効な表示文字列をリターンする
    ''' </summary>
    ''' <param name="prmFont">フォント（先に相対色を加味してほしい）</param>
    ''' <param name="strText">表示文字列</param>
    ''' <param name="sngWidth">ラベル幅</param>
    ''' <param name="sngScl">印刷拡大・縮小率</param>
    ''' <param name="wgrp">グラフィックス設定</param>
    ''' <returns>文字列</returns>
    ''' <remarks></remarks>
    Public Function PF_GETAUTOWIDTH_STRING(ByVal prmFont As Font, _
                                           ByVal strText As String, _
                                           ByVal sngWidth As Single, _
                                           ByVal sngScl As Single, _
                                           ByVal wgrp As System.Drawing.Graphics) As String

        ' Returns the longest leading part of strText that still fits sngWidth at scale sngScl,
        ' then cuts that part at the first line break found from index 2 on.
        Try

            ' VB compares Nothing and "" as equal, so an empty text also returns Nothing.
            If strText = Nothing Then
                Return Nothing
            End If

            '要素数の取得(2)　A4-mm
            'A4 LandScape & Millimeter
            wgrp.PageUnit = Drawing.GraphicsUnit.Millimeter             '使用単位
            ' The caller's Graphics is left in millimetre units after this call, and the measured
            ' widths compared with sngWidth are in millimetres.
            Dim wstrForm As New StringFormat


            '１文字のサイズを求める
            Dim sngStrLen1 As Single = (wgrp.MeasureString(strText, prmFont, 5000, wstrForm).Width * sngScl) / strText.Length
            Dim intMoji1 As Integer = sngWidth / sngStrLen1
            Dim intMoji2 As Integer = 0

            ' If the guess is longer than the text, Substring throws and the catch returns strText
            ' unchanged; a text that already fits often comes back whole this way, without the
            ' line-break cut below.
            If sngWidth > (wgrp.MeasureString(strText.Substring(0, intMoji1), prmFont, 5000, wstrForm).Width * sngScl) Then

                '印字範囲を越えない文字数を求める
                For wcnt As Integer = intMoji1 + 1 To strText.Length
                    ' When the guess fits, the prefix grows one character at a time and the last
                    ' length that fits is kept; if nothing overflows, intMoji2 stays 0 and the
                    ' whole text is kept.
                    If sngWidth < (wgrp.MeasureString(strText.Substring(0, wcnt), prmFont, 5000, wstrForm).Width * sngScl) Then
                        If wcnt < 2 Then
                            intMoji2 = 1
                        Else
                            intMoji2 = wcnt - 1
                        End If
                        Exit For
                    End If

                Next

            Else

                ' When the guess is too wide, the prefix shrinks until it fits; if no prefix fits,
                ' intMoji2 stays 0 and the full text is used.
                For wcnt2 As Integer = intMoji1 - 1 To 1 Step -1
                    If sngWidth > (wgrp.MeasureString(strText.Substring(0, wcnt2), prmFont, 5000, wstrForm).Width * sngScl) Then
                        If wcnt2 < 2 Then
                            intMoji2 = 1
                        Else
                            intMoji2 = wcnt2
                        End If
                        Exit For
                    End If
                Next

            End If


            '戻り文字列のセットと共に、改行コードにも対応する
            Dim strRet As String = ""
            Dim sPos As Integer

            If intMoji2 = 0 Then
                strRet = strText
            Else
                strRet = strText.Substring(0, intMoji2)
            End If


            '改行コード制御
            sPos = 0

            '記号で始まる場合の対策
            If strRet.Length > 1 Then
                ' The first two characters are never treated as a break, so a text that starts
                ' with a line break keeps it.
                sPos = 2
            End If

            ' intMoji2 is reused as the loop index; when no break is found it ends at
            ' strRet.Length, which the cut below ignores.
            For intMoji2 = sPos To strRet.Length - 1

                If strRet.Substring(intMoji2, 1) = vbCr OrElse strRet.Substring(intMoji2, 1) = vbLf Then

                    ' For a CR LF pair the index moves to the second character, so "AB" & vbCrLf &
                    ' "CD" is cut at 3 and keeps "AB" & vbCr.
                    If intMoji2 + 1 < strRet.Length AndAlso (strRet.Substring(intMoji2 + 1, 1) = vbCr OrElse strRet.Substring(intMoji2 + 1, 1) = vbLf) Then
                        intMoji2 += 1
                    End If
                    Exit For

                End If

            Next

            ' The text is cut only when the break lies after index 1 and within the text.
            ' For example, "AB" & vbCr & "CD" is cut at index 2 to "AB".
            If 1 < intMoji2 Then
                If intMoji2 < strRet.Length Then
                    strRet = strRet.Substring(0, intMoji2)
                End If
            End If

            Return strRet

        Catch ex As Exception
            ' Any measuring or Substring failure returns the text unchanged.
            Return strText

        End Try

    End Function

    ''' <summary>
    ''' 日付の設定値を取得
    ''' </summary>
    ''' <param name="sData">変換日付</param>
    ''' <param name="sFormat">変換フォーマット</param>
    ''' <remarks></remarks>
    Public Function PF_FORMATDATE(ByVal sData As String, ByVal sFormat As String) As String
        ' Anything IsDate rejects, including Nothing, gives Nothing.
        If Not IsDate(sData) Then Return Nothing
        '日付フォーマット設定
        PF_FORMATDATE = sFormat.Replace("e", "y")
        ' Format letters are rewritten to .NET custom specifiers: e to y, m to M and a to d, so
        ' "ee/mm/aa" becomes "yy/MM/dd". A lower-case m in sFormat therefore never means minutes.
        PF_FORMATDATE = PF_FORMATDATE.Replace("m", "M")
        PF_FORMATDATE = PF_FORMATDATE.Replace("a", "d")
        '和暦表示の場合
        If sFormat.Contains("e") Then

            ' The era calendar is used only when the original format contains e, so y then counts
            ' years within the Japanese era.
            Const ci_Japanese As String = "ja-JP"
            Dim ci_WareGengo As New System.Globalization.CultureInfo(ci_Japanese)

            Dim cc_Calendar As System.Globalization.Calendar = New System.Globalization.JapaneseCalendar
            ci_WareGengo.DateTimeFormat.Calendar = cc_Calendar

            Return CDate(sData).ToString(PF_FORMATDATE, ci_WareGengo)

        End If

        ' Without e, the date is parsed and formatted with the current culture.
        Return CDate(sData).ToString(PF_FORMATDATE)

    End Function

    ''' <summary>
    ''' プリンタデバイスの存在確認
    ''' </summary>
    ''' <param name="strPrinterName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PF_PRINTERCHECK(strPrinterName As String) As Boolean

        Dim strLocalPrintname As String

        ' Each installed printer name is compared with = against the requested name, and the first
        ' match ends the search.
        For Each strLocalPrintname In Printing.PrinterSettings.InstalledPrinters
            If strPrinterName = strLocalPrintname Then
                Return True
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' 印刷用自動幅寄せ関数（X軸）
    ''' </summary>
    ''' <param name="GrpSet">印刷ハンドル</param>
    ''' <param name="FntSet">印刷フォントデータ</param>
    ''' <param name="SngSet">画像幅寄せサイズ</param>
    ''' <param name="SgSet">処理文字列</param>
    ''' <param name="BolPixsel">単位：True・・・ ピクセル False・・・ｍｍ</param>
    ''' <returns>移動量</returns>
    ''' <remarks></remarks>
    Public Function SDrawMoveX(ByVal GrpSet As System.Drawing.Graphics, _
                               ByVal FntSet As System.Drawing.Font, _
                               ByVal SngSet As Single, _
                               Optional ByVal SgSet As String = " ", _
                               Optional ByVal BolPixsel As Boolean = False) As Single
        Dim sngMoveX As Single
        Dim sgstr As String = " "
        ' A Nothing string is replaced by a single space so that a width can still be measured.
        If SgSet Is Nothing = False Then sgstr = SgSet
        ' TextRenderer measures in pixels with no padding, inside a proposed size of 100 by 100.
        Dim szTA As Size = TextRenderer.MeasureText(GrpSet, sgstr, FntSet, New Size(100, 100), TextFormatFlags.NoPadding)

        If BolPixsel = True Then
            ' Half the spare width centres the text: SngSet 200 and a 50-pixel text give 75.
            sngMoveX = ((SngSet - szTA.Width) * 0.5)
        Else
            ' SngSet is still subtracted from a pixel width here; only the difference is scaled by
            ' PD_PIXELSMM_X.
            sngMoveX = ((SngSet - szTA.Width) * PD_PIXELSMM_X * 0.5)
        End If

        Return sngMoveX

    End Function
    ''' <summary>
    ''' 印刷用指定文字列のＸ軸用長さを返す
    ''' </summary>
    ''' <param name="GrpSet">印刷ハンドル</param>
    ''' <param name="FntSet">印刷フォントデータ</param>
    ''' <param name="SngSet">画像幅寄せサイズ</param>
    ''' <param name="SgSet">処理文字列</param>
    ''' <param name="BolPixsel">単位：True・・・ ピクセル False・・・ｍｍ</param>
    ''' <returns>MovesizeX, sizeY</returns>
    ''' <remarks></remarks>
    Public Function SDrawSize(ByVal GrpSet As System.Drawing.Graphics, _
                              ByVal FntSet As System.Drawing.Font, _
                              ByVal SngSet As Single, _
                              ByVal SgSet As String, _
                              Optional ByVal BolPixsel As Boolean = False) As SMoveSize
        ' Height is the space left in SngSet after the text, and width is the text's own width. In
        ' millimetre mode SngSet is compared with the scaled height, unlike in SDrawMoveX.
        Dim szTA As Size = TextRenderer.MeasureText(GrpSet, SgSet, FntSet, New Size(100, 100), TextFormatFlags.NoPadding)
        Dim srs As New SolidBrush(Color.Black)
        Dim sf As New StringFormat()
        Dim RetSize As SMoveSize

        If BolPixsel = True Then
            RetSize.SngHeight = SngSet - szTA.Height
            RetSize.SngWidth = szTA.Width
        Else
            RetSize.SngHeight = SngSet - szTA.Height * PD_PIXELSMM_X

            ' A measure whose width equals its height is only scaled. Any other text width is
            ' scaled and widened by half, e.g. 20 pixels at factor 0.25 give 7.5.
            If szTA.Height = szTA.Width Then
                RetSize.SngWidth = szTA.Width * PD_PIXELSMM_X
            Else
                RetSize.SngWidth = (szTA.Width * PD_PIXELSMM_X) * 1.5
            End If

        End If

        srs.Dispose()
        sf.Dispose()
        Return RetSize
    End Function
    ''' <summary>
    ''' 印刷メニュー設定
    ''' </summary>
    ''' <param name="strSyori">処理区分</param>
    ''' <remarks></remarks>
    Public Sub PS_PRINTMENUSET(ByVal strSyori As String)

        Dim strSQL As String = ""

        ' Only the exact value "List" reads the PL tables, and any other value reads the PP
        ' tables. A form with no default printer still appears, with empty printer fields.
        If strSyori = "List" Then

            'プリンタ設定一覧用
            '20120518，一覧に既定プリンタのフィールドを取り込むように変更
            strSQL = "Select PLTable.*, " & PC_FIELDLIST_PRNTERTBL & " From PLTable Left Join (Select * From PLPrinter Where DefaultCheck=True) As Prn On PLTable.FormNo = Prn.PFormNo Where Invisible = 0 Order By FormNo"
        Else
            'プリント・プリント画面からの呼び出し時
            '20120518，一覧に既定プリンタのフィールドを取り込むように変更
            strSQL = "Select PPTable.*, " & PC_FIELDLIST_PRNTERTBL & " From PPTable Left Join (Select * From PPPrinter Where DefaultCheck=True) As Prn On PPTable.FormNo = Prn.PFormNo Where Invisible = 0 Order By FormNo"
        End If

        'データ・アダプターオープン
        Dim wDataAdapter_Print_Parts As New OleDb.OleDbDataAdapter(strSQL, PD_connection_DATA)

        '印刷対象の部品マスターメニュー読込
        PD_DATATABLE_PRINTMENU = New DataTable
        ' Fill opens PD_connection_DATA itself when it is closed and closes it again afterwards.
        wDataAdapter_Print_Parts.Fill(PD_DATATABLE_PRINTMENU)

        '行要素を追加
        Dim dc As DataColumn = New DataColumn()
        With dc
            .ColumnName = "PropatyCheck" 'プロパティの取得有無データ
            .DataType = System.Type.GetType("System.Boolean")
            .DefaultValue = True
        End With
        ' Every row starts as True; the loop below clears it.
        PD_DATATABLE_PRINTMENU.Columns.Add(dc)

        '並行処理区間
        '全てのレコードデータはこのブロックで処理する
        ' Waited for: Mono refills one shared printer list on each lookup, and the caller's own printer work on
        ' another thread at the same time fails ("Item has already been added. Key in dictionary: 'PDF'").
        Task.Run(
            Sub()
                ' Wait blocks the caller until every row is checked, and an exception inside the
                ' task reaches the caller wrapped in an AggregateException.
                Dim wintCount As Integer = 0
                For wintCount = 0 To PD_DATATABLE_PRINTMENU.Rows.Count - 1
                    ' The checks run in order: missing printer, then missing driver data, then
                    ' PF_PROPETYSIZE. The first failure clears the flag and skips the rest, so
                    ' PF_PROPETYSIZE never receives DBNull. A DBNull PrinterName becomes an empty
                    ' string here.
                    If PF_PRINTERCHECK(PD_DATATABLE_PRINTMENU.Rows(wintCount).Item("PrinterName").ToString) = False Then
                        PD_DATATABLE_PRINTMENU.Rows(wintCount).Item("PropatyCheck") = False
                    ElseIf PD_DATATABLE_PRINTMENU.Rows(wintCount).Item("DriverData") Is DBNull.Value Then
                        PD_DATATABLE_PRINTMENU.Rows(wintCount).Item("PropatyCheck") = False
                    ElseIf PF_PROPETYSIZE(CType(PD_DATATABLE_PRINTMENU.Rows(wintCount).Item("DriverData"), Byte()), _
                                          PD_DATATABLE_PRINTMENU.Rows(wintCount).Item("PrinterName").ToString()) = False Then
                        PD_DATATABLE_PRINTMENU.Rows(wintCount).Item("PropatyCheck") = False
                    End If
                Next
            End Sub
        ).Wait()

    End Sub
    ''' <summary>
    ''' 宛先表示のメモデータをセット
    ''' </summary>
    ''' <remarks></remarks>
    Public Async Sub PS_PRINTMEMORYSET()

        '[HOJYO.MDB]用データアダプタ（SHFMemo,000564）
        '2015/03/27 Select文より「Mem_Flg」を除外
        Await Task.Run(
            Sub()
                ' As an Async Sub this cannot be awaited: the caller continues at the Await, so
                ' PD_DATATABLE_MEMO may still be empty or filling when the caller reads it.
                PD_DATATABLE_MEMO = New DataTable
                Dim w_StrSQL As String = "Select Mem_No,Mem_Text,Mem_File From SHFMemo Order By Mem_No"
                PDADAPTER_HOJYO = New OleDb.OleDbDataAdapter(w_StrSQL, PDCONNECTION_HOJYO)
                Try
                    ' The connection is opened only if it is closed, but the Finally closes it
                    ' whenever it is open, including one the caller had opened.
                    If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then
                        PDCONNECTION_HOJYO.Open()
                    End If
                    PDADAPTER_HOJYO.Fill(PD_DATATABLE_MEMO)
                Catch ex As Exception
                    ' When the load fails, the memo table stays empty.
                Finally
                    ' PDADAPTER_HOJYO is a shared field that is replaced on each call and disposed
                    ' here, so afterwards it holds a disposed adapter.
                    PDADAPTER_HOJYO.Dispose()
                    If PDCONNECTION_HOJYO.State = ConnectionState.Open Then
                        PDCONNECTION_HOJYO.Close()
                    End If
                End Try
            End Sub
        )

    End Sub
End Module
