' Loads the form layout table into S_DATATABLE_FORMAT when the designer is first shown and drops
' rows whose sizes cannot be used. For each remaining row it creates a borderless, transparent
' PictureBox on S_MAINPICTUREBOX. The control, its name, tag, font, colour, digit count, label
' text and pixel bounds are written back into that same row, so the DataTable is the shared state
' that later handlers read instead of the form's control collection. During a left-button drag,
' the mouse-move handler merges the bounds of the selected rows, shifts them by the cursor travel
' since S_ORIGINALPOINT, clips the result to SRctArea and draws a dashed reversible frame as a
' preview. The Shown handler also adds a missing ImgTransparent column and reports, in one message
' at the end, any font names that are not in the installed font list.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Math

Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

#Region "システム設定関連"

    ''' <summary>
    ''' Runs when the form first appears. When CS_FormatTable is empty it returns right after
    ''' activating, so no rows are loaded and no controls are created.
    ''' </summary>
    Private Sub FSFormat_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim cFLD As PictureBox
        Dim iType As Integer = 0
        Dim sFont As String
        Dim sImage As String
        ' Mono shows the designer without activating its window, and the main window, activated once the dialog
        ' before it (F1 新規) has closed, gave the keys to the list screen beneath.
        Activate()
        If CS_FormatTable = "" Then Exit Sub
        Dim BITMAP1 As Bitmap = Nothing
        'フィールドの存在を確認
        If basOledb.PF_TABLE_FIELDCHECK(CS_FormatTable, "ImgTransparent", 0, Nothing) = False Then '存在しない時は追加
            ' The new Bit column has a default of 0, so rows that already exist get 0 in it.
            BasConst.PD_SQLWORK = "Alter Table " & CS_FormatTable & " Add Column ImgTransparent Bit Default 0"
            ' Any error from the ALTER statement is swallowed, so loading continues even if the
            ' column could not be added.
            Try
                basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 0, False)
            Catch ex As Exception
            End Try
        End If
        '帳票テーブルの内容からイメージの配列を作成
        BasConst.PD_SQLWORK = "Select * From " & CS_FormatTable & " Order By ImgZOrder Desc"
        ' Rows arrive highest ImgZOrder first. Each control later calls BringToFront in row order,
        ' so controls from later rows stack above those from earlier rows.
        Dim ADOBASE As New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
        ADOBASE.Fill(S_DATATABLE_FORMAT)

        'フォーム構成情報に例外対応
        StableRepare()
        sFont = Nothing
        With S_DATATABLE_FORMAT
            Dim iR As Integer
            ' The loop runs backwards so that RemoveAt does not shift rows not yet visited. For
            ' example, removing row 5 of 10 leaves rows 0 to 4 where they were.
            For iR = .Rows.Count - 1 To 0 Step -1
                'デフォルト幅比較
                If CSng(.Rows(iR)(BasConst.PD_IMAGEDATA_HEIGHT)) <= 0 OrElse _
                   CSng(.Rows(iR)(BasConst.PD_IMAGEDATA_WIDTH)) <= 0 Then      '幅が規定値未満
                    ' A row with a zero or negative height or width is dropped. The exception is a
                    ' Graphic row with graphic type 0 that still has one positive dimension:
                    ' height 0 with width 50 is kept as a line, while height 0 with width 0 is
                    ' removed.
                    If CInt(.Rows(iR)(BasConst.PD_IMAGEDATA_TYPE)) = VP.CtlID.Graphic AndAlso _
                       CByte(.Rows(iR)(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                        '罫線に対しては0を容認
                        If CSng(.Rows(iR)(BasConst.PD_IMAGEDATA_HEIGHT)) <= 0 AndAlso _
                            CSng(.Rows(iR)(BasConst.PD_IMAGEDATA_WIDTH)) <= 0 Then
                            .Rows.RemoveAt(iR)
                        End If
                    Else
                        .Rows.RemoveAt(iR)
                    End If
                End If
            Next
            ' iRow starts at -1 so the first control gets index 0. That index becomes both the
            ' name suffix and the Tag, and is written into the row, which ties each control to its
            ' row.
            Dim iRow As Integer = -1
            For Each gRW As DataRow In S_DATATABLE_FORMAT.Rows
                iRow += 1
                'CSFormatPictureBoxの生成
                Dim loCNTL As New PictureBox
                loCNTL.Name = "picImg" & iRow
                loCNTL.BorderStyle = BorderStyle.None
                loCNTL.BackColor = Color.Transparent
                loCNTL.Tag = iRow
                cFLD = loCNTL
                gRW(BasConst.PD_IMAGEDATAwCtlName) = cFLD.Name.ToString
                gRW(BasConst.PD_IMAGEDATAwCtlTag) = iRow
                'フォントの設定
                iType = CInt(gRW(BasConst.PD_IMAGEDATA_TYPE))
                ' In list-setting mode the stored top is replaced by SgetSection's result for the
                ' row's section. This happens before any pixel position is derived from it.
                If S_LISTSETTING = True Then
                    gRW(BasConst.PD_IMAGEDATA_TOP) = SgetSection(CInt(gRW(BasConst.PD_IMAGEDATA_SECTION)), CSng(gRW(BasConst.PD_IMAGEDATA_TOP)))
                End If
                sFont = gRW(BasConst.PD_IMAGEDATA_FONTNAME).ToString
                ' In VB, comparing an empty string with Nothing is true, so a blank font name
                ' falls back to PD_FONT_PRINT and is never checked against the font list.
                If Nothing = sFont Then
                    gRW(BasConst.PD_IMAGEDATAwFont) = BasConst.PD_FONT_PRINT
                Else
                    ' The size is first tried as a Single. If Font construction throws, it is
                    ' retried with the size converted by CInt.
                    Try
                        gRW(BasConst.PD_IMAGEDATAwFont) = New Font(sFont, CSng(gRW(BasConst.PD_IMAGEDATA_FONTSIZE)))
                    Catch
                        gRW(BasConst.PD_IMAGEDATAwFont) = New Font(sFont, CInt(gRW(BasConst.PD_IMAGEDATA_FONTSIZE)))
                    End Try
                    ' A name is appended to PD_FONTNOTHING only once, and only if it is missing
                    ' from PD_FONTARRAY with '@' removed. Wrapping both the list and the name in
                    ' newlines makes the check match whole lines only, so a name "AB" is not found
                    ' inside "ABC".
                    If BasConst.PD_FONTARRAY.Contains(sFont.Replace("@", "")) = False AndAlso _
                       (vbNewLine & BasConst.PD_FONTNOTHING & vbNewLine).Contains(vbNewLine & sFont & vbNewLine) = False Then
                        If BasConst.PD_FONTNOTHING <> "" Then BasConst.PD_FONTNOTHING &= vbNewLine
                        BasConst.PD_FONTNOTHING &= sFont
                    End If
                End If
                ' Each flag is ORed onto the style of the font built so far. A row that is both
                ' bold and italic therefore ends with Bold Or Italic, built in two steps.
                If gRW(BasConst.PD_IMAGEDATA_FONTBOLD).ToString = "True" Then
                    gRW(BasConst.PD_IMAGEDATAwFont) = New Font(CType(gRW(BasConst.PD_IMAGEDATAwFont), Font), CType(gRW(BasConst.PD_IMAGEDATAwFont), Font).Style Or FontStyle.Bold)
                End If
                If gRW(BasConst.PD_IMAGEDATA_FONTITALIC).ToString = "True" Then
                    gRW(BasConst.PD_IMAGEDATAwFont) = New Font(CType(gRW(BasConst.PD_IMAGEDATAwFont), Font), CType(gRW(BasConst.PD_IMAGEDATAwFont), Font).Style Or FontStyle.Italic)
                End If
                If gRW(BasConst.PD_IMAGEDATA_FONTUNDERLINE).ToString = "True" Then
                    gRW(BasConst.PD_IMAGEDATAwFont) = New Font(CType(gRW(BasConst.PD_IMAGEDATAwFont), Font), CType(gRW(BasConst.PD_IMAGEDATAwFont), Font).Style Or FontStyle.Underline)
                End If
                If gRW(BasConst.PD_IMAGEDATA_FONTSTRIKE).ToString = "True" Then
                    gRW(BasConst.PD_IMAGEDATAwFont) = New Font(CType(gRW(BasConst.PD_IMAGEDATAwFont), Font), CType(gRW(BasConst.PD_IMAGEDATAwFont), Font).Style Or FontStyle.Strikeout)
                End If
                ' A name containing '@' is rebuilt as '@' plus the current font's name, keeping
                ' the size and the style flags applied above.
                If sFont.Contains("@") Then     '縦書き
                    gRW(BasConst.PD_IMAGEDATAwFont) = New Font("@" & CType(gRW(BasConst.PD_IMAGEDATAwFont), Font).Name, CType(gRW(BasConst.PD_IMAGEDATAwFont), Font).Size, CType(gRW(BasConst.PD_IMAGEDATAwFont), Font).Style)
                End If
                ' sFont is reused here as a text buffer. It is reset so that TEXT is overwritten
                ' only for type 4. An empty SHFMemo result becomes ten spaces, so such a row still
                ' gets non-empty text.
                sFont = ""
                If iType = 4 Then 'ver9000Rev.8.25修正
                    '備忘録の場合
                    BasConst.PD_SQLWORK = "Select Mem_Text From SHFMemo Where Mem_No = " & (CInt(gRW(BasConst.PD_IMAGEDATA_DATANO))).ToString
                    sFont = basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 2, False)
                    If "" = sFont Then
                        sFont = Space(10)
                    End If
                End If
                If sFont <> "" Then gRW(BasConst.PD_IMAGEDATA_TEXT) = sFont
                '色の設定
                gRW(BasConst.PD_IMAGEDATAwFontColor) = Color.FromArgb(CInt(gRW(BasConst.PD_IMAGEDATA_COLOR)))
                ' Text before the first "/~/" goes to StringBegin only when the marker is past
                ' position 0, while text after it goes to StringEnd whenever the marker exists.
                ' For example, "No./~/pcs" gives "No." and "pcs", and "/~/pcs" sets only StringEnd
                ' to "pcs".
                If (gRW(BasConst.PD_IMAGEDATA_HUKA).ToString).IndexOf("/~/") > 0 Then '付加文字の設定
                    gRW(BasConst.PD_IMAGEDATAwStringBegin) = (gRW(BasConst.PD_IMAGEDATA_HUKA).ToString).Substring(0, (gRW(BasConst.PD_IMAGEDATA_HUKA).ToString).IndexOf("/~/"))
                End If
                If (gRW(BasConst.PD_IMAGEDATA_HUKA).ToString).IndexOf("/~/") > -1 Then  '付加文字の設定
                    gRW(BasConst.PD_IMAGEDATAwStringEnd) = (gRW(BasConst.PD_IMAGEDATA_HUKA).ToString).Substring((gRW(BasConst.PD_IMAGEDATA_HUKA).ToString).IndexOf("/~/") + 3)
                End If
                'Ver.1.40  画像BMPの設定処理
                If iType = 4 Then
                    '画像の場合
                    BasConst.PD_SQLWORK = "Select MEM_FILE From SHFMemo Where Mem_No = " & (CInt(gRW(BasConst.PD_IMAGEDATA_DATANO))).ToString
                    ' For type 4 the file name stored in the row is replaced by SHFMemo.MEM_FILE.
                    gRW(BasConst.PD_IMAGEDATA_BITMAPFILE) = basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 2, False)
                End If
                sImage = gRW(BasConst.PD_IMAGEDATA_BITMAPFILE).ToString
                ' The bitmap is opened only to measure it; a missing file is measured from the
                ' ImageFileNothing resource instead. Pixel sizes are multiplied by
                ' PD_PIXELSMM_X/Y, so a 200×100 image with both factors at 0.25 stores 50 and 25.
                ' The bitmap is then disposed.
                If "" <> sImage Then    '画像ファイル名の確認
                    If BasFile.PF_FILEEXISTS(sImage) = False Then
                        BITMAP1 = New Bitmap(CType(My.Resources.ImageFileNothing, Image))
                    Else
                        BITMAP1 = New Bitmap(sImage)
                    End If
                    gRW(BasConst.PD_IMAGEDATA_BITMAPWIDTH) = BITMAP1.Width * BasConst.PD_PIXELSMM_X
                    gRW(BasConst.PD_IMAGEDATA_BITMAPHEIGHT) = BITMAP1.Height * BasConst.PD_PIXELSMM_Y
                    BITMAP1.Dispose()
                    BITMAP1 = Nothing
                End If
                Select Case iType
                    Case 1 To 3, 6                              '文字列/データ項目/固定文字列/合計
                        ' Data numbers 0, 501, 999 and 511 to 515 get a fixed label and digit
                        ' count. Any other number is looked up in PD_DATATABLE_MASKALL by F_No;
                        ' with no match the digit count stays 0 and the text stays empty.
                        Select Case CInt(gRW(BasConst.PD_IMAGEDATA_DATANO))
                            Case 0
                                gRW(BasConst.PD_IMAGEDATAwDigit) = 8
                                gRW(BasConst.PD_IMAGEDATA_TEXT) = "登録番号"

                            Case 501, 999
                                gRW(BasConst.PD_IMAGEDATAwDigit) = 8
                                gRW(BasConst.PD_IMAGEDATA_TEXT) = "作業連番"

                            Case 511                                                   '区分番号
                                gRW(BasConst.PD_IMAGEDATAwDigit) = 10
                                gRW(BasConst.PD_IMAGEDATA_TEXT) = "区分番号"
                            Case 512                                                   '印刷順番
                                gRW(BasConst.PD_IMAGEDATAwDigit) = 10
                                gRW(BasConst.PD_IMAGEDATA_TEXT) = "印刷順番"
                            Case 513                                                   '区分区切
                                gRW(BasConst.PD_IMAGEDATAwDigit) = 10
                                gRW(BasConst.PD_IMAGEDATA_TEXT) = "区分区切"

                            Case 514
                                gRW(BasConst.PD_IMAGEDATAwDigit) = 10
                                gRW(BasConst.PD_IMAGEDATA_TEXT) = "着店/仕分CD"
                            Case 515
                                gRW(BasConst.PD_IMAGEDATAwDigit) = 10
                                gRW(BasConst.PD_IMAGEDATA_TEXT) = "区分分類"

                            Case Else
                                gRW(BasConst.PD_IMAGEDATAwDigit) = 0
                                gRW(BasConst.PD_IMAGEDATA_TEXT) = ""
                                ' iR is reused from the removal loop above. Exit For stops at the
                                ' first row whose F_No matches.
                                For iR = 0 To BasConst.PD_DATATABLE_MASKALL.Rows.Count - 1     'キー項目一覧生成用
                                    If CInt(gRW(BasConst.PD_IMAGEDATA_DATANO)) = CInt(BasConst.PD_DATATABLE_MASKALL.Rows(iR)("F_No")) Then

                                        '明細(自由)項目
                                        gRW(BasConst.PD_IMAGEDATAwDigit) = BasConst.PD_DATATABLE_MASKALL.Rows(iR)("F_Leng")
                                        gRW(BasConst.PD_IMAGEDATA_TEXT) = BasConst.PD_DATATABLE_MASKALL.Rows(iR)("F_Name").ToString

                                        Exit For

                                    End If
                                Next
                                ' For type 2 the line number is added as a suffix. A field named X
                                ' shows as "X[A]" when LINENO is negative and as "X[3]" when
                                ' LINENO is 3.
                                If iType = 2 Then
                                    If CInt(gRW(BasConst.PD_IMAGEDATA_LINENO)) < 0 Then
                                        gRW(BasConst.PD_IMAGEDATA_TEXT) = gRW(BasConst.PD_IMAGEDATA_TEXT).ToString & "[A]"
                                    Else
                                        gRW(BasConst.PD_IMAGEDATA_TEXT) = gRW(BasConst.PD_IMAGEDATA_TEXT).ToString & "[" & CInt(gRW(BasConst.PD_IMAGEDATA_LINENO)).ToString & "]"
                                    End If
                                End If
                        End Select
                    Case 0, 4                                   '文字列/データ項目
                        ' The digit count is the byte count of the text in the P_SJis encoding.
                        gRW(BasConst.PD_IMAGEDATAwDigit) = BasConst.P_SJis.GetByteCount(gRW(BasConst.PD_IMAGEDATA_TEXT).ToString)
                    Case 7                                      '罫線
                        ' For graphic type 0, slope 2 zeroes the height and slope 3 zeroes the
                        ' width, so such lines keep only their length. Their thickness comes from
                        ' GRAPHICLINE when the control is sized below.
                        If CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 AndAlso CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 2 Then
                            gRW(BasConst.PD_IMAGEDATA_HEIGHT) = 0
                        ElseIf CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 AndAlso CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 3 Then
                            gRW(BasConst.PD_IMAGEDATA_WIDTH) = 0
                        End If
                        '罫線の場合は巾設定を別処理
                        If CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                            If CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 2 Then
                                gRW(BasConst.PD_IMAGEDATA_HEIGHT) = 0
                            ElseIf CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 3 Then
                                gRW(BasConst.PD_IMAGEDATA_WIDTH) = 0
                            End If
                        End If
                    Case 8                                      '枠囲い
                        gRW(BasConst.PD_IMAGEDATAwDigit) = 8

                    Case 21 To 29                               '明細項目キーに対する装飾関連
                        '明細項目
                        Dim iFno As Integer = CInt(gRW(BasConst.PD_IMAGEDATA_DATANO))
                        ' DATANO holds two values. The thousands pick the SetFNo row and the
                        ' remainder is the key; for example, 3005 gives iGet 3 and iKey 5. A key
                        ' of 0 gets the fixed registration-number label.
                        Dim iGet As Integer = iFno \ 1000
                        Dim iKey As Integer = iFno Mod 1000
                        If iKey = 0 Then
                            gRW(BasConst.PD_IMAGEDATAwDigit) = 8                    '登録番号
                            gRW(BasConst.PD_IMAGEDATA_TEXT) = "登録番号"

                        Else
                            Try
                                ' The type's last digit picks an entry in the comma-separated
                                ' GetOutLink list, so type 23 uses the third entry. That entry is
                                ' parsed from its third character on as the OutsideNo. The getMask
                                ' SQL for that OutsideNo, with the key appended, returns the
                                ' field's F_Leng and F_Name.
                                Dim iIDX As Integer = CInt(gRW(BasConst.PD_IMAGEDATA_TYPE)) Mod 10   '区分～分類
                                Dim iROWS() As DataRow = BasConst.PD_DATATABLE_OUTLINK.Select("SetFNo='" & iGet.ToString & "'")
                                Dim sLINK As String = iROWS(0)("GetOutLink").ToString
                                Dim sLKS() As String = sLINK.Split(","c)
                                iROWS = BasConst.PD_DATATABLE_OUTSIDE.Select("OutsideNo='" &
                                    Integer.Parse(sLKS(iIDX - 1).Substring(2)).ToString & "'")
                                Dim sSQL As String = iROWS(0)("getMask").ToString
                                'sSQLは生成済みなので一旦ここでコマンドも生成可能なはず
                                sSQL &= iKey.ToString
                                Dim ADODAPTAR As New OleDb.OleDbDataAdapter(sSQL, BasConst.PD_connection_DATA)
                                Dim ADODATATABLE As New DataTable
                                ADODAPTAR.Fill(ADODATATABLE)
                                gRW(BasConst.PD_IMAGEDATAwDigit) = CInt(ADODATATABLE.Rows(0)("F_Leng"))
                                gRW(BasConst.PD_IMAGEDATA_TEXT) = ADODATATABLE.Rows(0)("F_Name").ToString
                                ADODATATABLE.Dispose() : ADODAPTAR.Dispose()
                            Catch ex As Exception

                            End Try
                        End If
                    Case Else

                End Select
                ' The field digit count copies whatever digit count the row holds at this point,
                ' including rows that no branch above changed.
                gRW(BasConst.PD_IMAGEDATAwFieldDigit) = gRW(BasConst.PD_IMAGEDATAwDigit)
                With loCNTL
                    ' Positions and sizes become pixels by dividing by PD_PIXELSMM_X/Y and
                    ' rounding with CInt. A vertical line (type 0, slope 3) takes its width from
                    ' GRAPHICLINE, uses 1 pixel below 0.3, and moves one pixel left. For example,
                    ' GRAPHICLINE 0.5 with PD_PIXELSMM_Y 0.25 gives width 2.
                    If iType = VP.CtlID.Graphic AndAlso CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 AndAlso CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 3 Then
                        '縦罫線の場合
                        If CSng(gRW(BasConst.PD_IMAGEDATA_GRAPHICLINE)) < 0.3 Then
                            .Width = 1
                        Else
                            .Width = CInt(CSng(gRW(BasConst.PD_IMAGEDATA_GRAPHICLINE)) / BasConst.PD_PIXELSMM_Y)
                        End If
                        .Left = CInt((CSng(gRW(BasConst.PD_IMAGEDATA_LEFT)) + S_PAPERMARGIN_LEFT) / BasConst.PD_PIXELSMM_X) - 1
                    ElseIf iType = VP.CtlID.Image OrElse iType = VP.CtlID.Freename OrElse (S_LISTSETTING = False AndAlso CInt(gRW(BasConst.PD_IMAGEDATA_SECTION)) = 1) Then
                        '材料関連情報はリスト設定以外は存在しない
                        .Left = CInt(CSng(gRW(BasConst.PD_IMAGEDATA_LEFT)) / BasConst.PD_PIXELSMM_X)
                        .Width = CInt(CSng(gRW(BasConst.PD_IMAGEDATA_WIDTH)) / BasConst.PD_PIXELSMM_X)
                    Else
                        ' Rows other than Image, Freename and section-1 rows outside list-setting
                        ' mode are offset by S_PAPERMARGIN_LEFT before conversion. For example,
                        ' left 20 with margin 10 and factor 0.25 gives 120 pixels instead of 80.
                        .Left = CInt((CSng(gRW(BasConst.PD_IMAGEDATA_LEFT)) + S_PAPERMARGIN_LEFT) / BasConst.PD_PIXELSMM_X)
                        .Width = CInt(CSng(gRW(BasConst.PD_IMAGEDATA_WIDTH)) / BasConst.PD_PIXELSMM_X)
                    End If
                    ' A horizontal line (type 0, slope 2) follows the same rule on the vertical
                    ' axis: height from GRAPHICLINE, 1 pixel below 0.3, and the top moved up one
                    ' pixel.
                    If iType = VP.CtlID.Graphic AndAlso CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICTYPE)) = 0 AndAlso CByte(gRW(BasConst.PD_IMAGEDATA_GRAPHICSLOPE)) = 2 Then
                        '横罫線の場合
                        If CSng(gRW(BasConst.PD_IMAGEDATA_GRAPHICLINE)) < 0.3 Then
                            .Height = 1
                        Else
                            .Height = CInt(CSng(gRW(BasConst.PD_IMAGEDATA_GRAPHICLINE)) / BasConst.PD_PIXELSMM_Y)
                        End If
                        .Top = CInt((CSng(gRW(BasConst.PD_IMAGEDATA_TOP)) + S_PAPERMARGIN_TOP) / BasConst.PD_PIXELSMM_Y) - 1
                    ElseIf iType = VP.CtlID.Image OrElse iType = VP.CtlID.Freename OrElse (S_LISTSETTING = False AndAlso CInt(gRW(BasConst.PD_IMAGEDATA_SECTION)) = 1) Then
                        '材料関連情報はリスト設定以外は存在しない
                        .Top = CInt(CSng(gRW(BasConst.PD_IMAGEDATA_TOP)) / BasConst.PD_PIXELSMM_Y)
                        .Height = CInt(CSng(gRW(BasConst.PD_IMAGEDATA_HEIGHT)) / BasConst.PD_PIXELSMM_Y)
                    Else
                        ' Here the top is offset by S_PAPERMARGIN_TOP, matching the left-margin
                        ' rule above.
                        .Top = CInt((CSng(gRW(BasConst.PD_IMAGEDATA_TOP)) + S_PAPERMARGIN_TOP) / BasConst.PD_PIXELSMM_Y)
                        .Height = CInt(CSng(gRW(BasConst.PD_IMAGEDATA_HEIGHT)) / BasConst.PD_PIXELSMM_Y)
                    End If
                    .Parent = S_MAINPICTUREBOX
                    .BringToFront()
                    ' The row keeps the control reference and its pixel bounds, all written before
                    ' STagetResize receives the row.
                    gRW(BasConst.PD_IMAGEDATAwCtlObj) = loCNTL
                    gRW(BasConst.PD_IMAGEDATAwCtlTop) = .Top
                    gRW(BasConst.PD_IMAGEDATAwCtlLeft) = .Left
                    gRW(BasConst.PD_IMAGEDATAwCtlHeight) = .Height
                    gRW(BasConst.PD_IMAGEDATAwCtlWidth) = .Width
                    '縮小率を設定したイメージサイズの計算
                    STagetResize(gRW)
                    ' ========== プロパティの設定（終わり）==========
                    '
                    ' ========== イベントハンドラの追加（始まり）==========
                    AddHandler loCNTL.MouseDown, AddressOf CSFormatPictureBox_MouseDown
                    AddHandler loCNTL.MouseUp, AddressOf CSFormatPictureBox_MouseUp
                    AddHandler loCNTL.PreviewKeyDown, AddressOf PspreviewKeydown
                    AddHandler loCNTL.KeyUp, AddressOf PsKeyup
                    ' ========== イベントハンドラの追加（終わり）==========
                End With
            Next
            ' datatableに定義されたデータに従い、カーソルコントロールを設定する
            '並べ替えをするなら、あらかじめcSourceへの設定段階で行う。
            SpictureString()
        End With
        'データ取得処理は生成済み
        ADOBASE.Dispose()
        ' PD_FONTNOTHING holds the collected font names one per line, so a single message box
        ' lists them all after the loop.
        If BasConst.PD_FONTNOTHING <> "" Then
            'FONT一覧にないメッセージ
            Dim xMSG As basXML.PD_XML_MSGBOX_TYPE = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML,
                                                                           "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("FontNothing"),
                                                                           Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            MsgBox(xMSG.sMSGTEXT & vbNewLine & BasConst.PD_FONTNOTHING, xMSG.sMSGSTYLE, xMSG.sMSGTITLE)

        End If
    End Sub

    ''' <summary>
    ''' Draws a drag preview only while the left button is held and the cursor has left
    ''' S_ORIGINALPOINT; no control is moved here. The main picture box is refreshed before the
    ''' frame is drawn.
    ''' </summary>
    Private Sub CSFormatPictureBox_MouseMove(ByVal sender As Object,
        ByVal e As System.Windows.Forms.MouseEventArgs) '移動

        'クリックされたマウスボタン
        If e.Button <> MouseButtons.Left Then
            Return
        End If
        'ドラッグされる名前を取得する
        Dim pic As PictureBox = TryCast(sender, PictureBox)
        If pic Is Nothing Then Return
        Dim pt As Point = Cursor.Position
        If Cursor.Position = S_ORIGINALPOINT Then Return
        Dim ctl As PictureBox = S_MAINPICTUREBOX
        ' Top and left start at Integer.MaxValue - 1 as a sentinel. If no row qualifies they stay
        ' there, and the handler exits without drawing.
        Dim iTop As Integer = Integer.MaxValue - 1
        Dim iLeft As Integer = Integer.MaxValue - 1
        Dim iBottom As Integer = 0
        Dim iRight As Integer = 0
        Dim iWidth As Integer = 0
        ctl.Refresh()
        '実在するテーブルデータのエリア取得
        Dim gRA() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False and ImgLock = False And CtlSelect = True")
        If 0 < gRA.Length Then                                                                     'リストに該当データ有り
            'リストの先頭から有効なコントロールを生成
            For Each gRW As DataRow In gRA
                Dim gCTL As PictureBox = CType(gRW(BasConst.PD_IMAGEDATAwCtlObj), PictureBox)
                If iTop > gCTL.Top Then iTop = gCTL.Top
                If iLeft > gCTL.Left Then iLeft = gCTL.Left
                '最大点
                If iBottom < gCTL.Bottom Then iBottom = gCTL.Bottom
                If iRight < gCTL.Right Then iRight = gCTL.Right
                gCTL = Nothing
            Next
        End If
        If iTop = Integer.MaxValue - 1 OrElse iLeft = Integer.MaxValue - 1 Then Exit Sub
        Dim rctTO As Rectangle = New Rectangle(S_MAINPICTUREBOX.PointToScreen(S_MAINPICTUREBOX.ClientRectangle.Location), S_MAINPICTUREBOX.ClientSize)
        Dim rctPIC As Rectangle = New Rectangle(picBox.PointToScreen(picBox.ClientRectangle.Location), picBox.ClientSize)
        ' The box is shifted by the cursor travel since S_ORIGINALPOINT and by the main box's
        ' screen origin, because DrawReversibleFrame takes screen coordinates. For example, left
        ' 10, a cursor move of 15 to the right and a screen X of 300 give X 325.
        Dim rctNEW As Rectangle = New Rectangle(iLeft + Cursor.Position.X - S_ORIGINALPOINT.X + rctTO.X,
                      iTop + Cursor.Position.Y - S_ORIGINALPOINT.Y + rctTO.Y,
                      iRight - iLeft, iBottom - iTop)
        '領域チェック
        If rctNEW.X < SRctArea.X Then
            rctNEW.Width -= SRctArea.X - rctNEW.X
            rctNEW.X = SRctArea.X
        End If
        If rctNEW.Y < SRctArea.Y Then
            rctNEW.Height -= SRctArea.Y - rctNEW.Y
            rctNEW.Y = SRctArea.Y
        End If
        If (rctNEW.X + rctNEW.Width) > (SRctArea.X + SRctArea.Width) Then
            rctNEW.Width -= (rctNEW.X + rctNEW.Width) - (SRctArea.X + SRctArea.Width)
        End If
        If (rctNEW.Y + rctNEW.Height) > (SRctArea.Y + SRctArea.Height) Then
            rctNEW.Height -= (rctNEW.Y + rctNEW.Height) - (SRctArea.Y + SRctArea.Height)
        End If
        ' A frame that clipping reduced to zero or negative width or height is not drawn.
        If 0 < rctNEW.Width AndAlso 0 < rctNEW.Height Then
            ControlPaint.DrawReversibleFrame(rctNEW, Color.Transparent, FrameStyle.Dashed)
        End If
        ctl = Nothing
    End Sub
#End Region '----------------------------------------------------------------------------------------------------------
End Class
