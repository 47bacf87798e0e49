' Renders one text field of a print layout onto a GDI+ Graphics in millimetres, with every setting
' read from a layout DataRow. PS_PRINTSTRING works in stages. It resolves the field's byte length
' and data kind from mask tables, fixed data numbers or an OLE DB query. It then formats the
' value, works out the affix padding and picks a scale factor that fits the frame. Last, it
' translates, rotates and scales GrpW and draws either whole strings or, for vertical faces, glyph
' by glyph. Transforms pile up on the caller's Graphics and are not reset here, and missing face
' names accumulate in BasConst.PD_FONTNOTHING across calls.
Imports System.Data.OleDb
Imports System.Globalization

Partial Module BasInsatu
    '==============================================================================================
    '　印刷モジュール(文字)
    '----------------------------------------------------------------------------------------------
    '　機能：文字印字
    '　引数：GrpW  : Image
    '　　　：SText : 印刷文字列
    '　　　：SngLeft : 印刷エリアの開始X座標
    '　　　：SngTop : 　　　　　　　　　　開始Y座標
    '　　　：SngWidth : 　　　　　　　　　幅
    '　　　：SngHeight : 　　　　　　　　　高さ
    '　　　：S_CountLines:印刷行番号(先頭0)
    '　　　：GrpDot  ：ヘッダフッダは２段のDotSeparater
    '　　　：BolDotChk : フォームマスクプレビュー中でフォームのマスク修正中か
    '　　　：ShardLeft,ShardTop:セクション２以降は１の座標データを算出し使用する
    '　　　：BPrint：セクション１印刷処理中はTrue、セクション2以降座標算出時False
    '　戻値：なし
    '==============================================================================================
    Public Sub PS_PRINTSTRING(ByRef GrpW As System.Drawing.Graphics, ByVal LayoutRow As DataRow, _
           ByVal SText As String, _
           ByVal SngLeft As Single, ByVal SngTop As Single, _
           ByVal SngWidth As Single, ByVal SngHeight As Single, _
           Optional S_CountLines As Integer = 0, _
           Optional GrpDot As System.Drawing.Graphics = Nothing, _
           Optional BolDotChk As Boolean = False, _
           Optional ShardLeft As Single = 0, Optional ShardTop As Single = 0, _
           Optional BList As Boolean = True, _
           Optional BPrint As Boolean = True, _
           Optional S_DataNo As Integer = -1, Optional S_LineNo As Integer = -1)
        'セクション１外はオフセット（ShardLeft,ShardTop)分マイナス移動
        Dim SngLines As Single
        ' Set when the configured face name carries the "@" prefix, the GDI convention for a
        ' vertical face. It sends drawing into the glyph-by-glyph loops further down and makes the
        ' fit factor act on the local y axis instead of x.
        Dim BolVFont As Boolean
        ' Field width in bytes as counted by BasConst.P_SJis. It is the target that space padding
        ' fills up to, and the base from which the format width (ByteFormat) and the total width
        ' (I_FormatSu) are derived.
        Dim S_FLeng As Integer
        ' Value kind chosen from the data definition. 1 sends the text through Double.ToString
        ' with the format, 2 sends it through PF_FORMATDATE, and 0 leaves it unformatted; it stays
        ' 0 whenever no branch below assigns it.
        Dim IretFmt As Integer
        ' Line advance for the auto-wrap mode (BAutoSet 2): either the configured AUTOLINES value
        ' or a measured string height. It stays 0 in the other modes.
        Dim SngBreath As Single
        ' Rotation in degrees from the layout row; it stays 0 when the column is missing or is not
        ' an Integer. Only 90, 180 and 270 get their own origin shift, and any other angle rotates
        ' about the frame's top-left corner.
        Dim Angle As Integer
        ' Alignment code as the drawing branches use it: 0 near, 1 far, 2 centred, 3 spread
        ' evenly. It stays 0 when the ImgAlign column is missing or is not a Byte, and the fit
        ' step can turn 3 into 0.
        Dim BImgAlign As Integer
        ' Data source code that decides where S_FLeng and IretFmt come from. 1 to 3 use the mask
        ' table or fixed data numbers, 8 and the fallback use the value's own byte count, and 21
        ' to 29 query external item metadata.
        Dim SType As Integer
        ' Running distance already advanced on the current line in auto-wrap mode. It is compared
        ' with the AUTOWIDTH limit and is reset when a line breaks.
        Dim SngTuika As Single

        ' From here every coordinate, width and translation is in millimetres, and MeasureString
        ' reports sizes in the same unit. The unit stays set on the caller's Graphics after
        ' return.
        GrpW.PageUnit = System.Drawing.GraphicsUnit.Millimeter

        Dim StrFName As String
        Dim FontSize As Single
        Dim SngAutoSet As Single
        Dim BAutoSet As Integer
        Try
            ' Scaling is stored as a whole percentage, so 80 gives a fit factor of 0.8. DirectCast
            ' needs a boxed Integer exactly, so a DBNull, a missing column or any other numeric
            ' type lands in the Catch and leaves the factor at 1.
            SngAutoSet = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_SCALING), Integer) * 0.01
        Catch ex As Exception
            SngAutoSet = 1
        End Try
        Dim cBrush As System.Drawing.SolidBrush
        Try
            ' The colour column holds a packed ARGB Integer. If it cannot be read as one, the
            ' brush falls back to black, so a blank colour cell prints in black.
            cBrush = New SolidBrush(System.Drawing.Color.FromArgb(DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_COLOR), Integer)))
        Catch ex As Exception
            cBrush = New SolidBrush(System.Drawing.Color.Black)
        End Try
        'フォントの縦書きチェック
        StrFName = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_FONTNAME), String)
        ' The face name column has no guard, so it must hold a String; a DBNull throws here,
        ' before any Try. A name such as "@Face" marks a vertical face: BolVFont is set and every
        ' "@" is removed, leaving "Face" as the base family.
        If -1 < StrFName.IndexOf("@") Then
            BolVFont = True
            StrFName = StrFName.Replace("@", "")
        End If
        'フォントの名前が無かったら
        If BasConst.PD_FONTARRAY.Contains(StrFName) = False Then
            ' Face names that BasConst.PD_FONTARRAY does not contain are collected in the shared
            ' PD_FONTNOTHING text, one per line. The CRLF goes in only before the second and later
            ' names, so the list has no leading break. There is no duplicate check, so a face used
            ' by several fields is listed once per call, and drawing carries on with the Font
            ' built below.
            If BasConst.PD_FONTNOTHING <> "" Then
                BasConst.PD_FONTNOTHING = BasConst.PD_FONTNOTHING & vbCrLf
            End If
            BasConst.PD_FONTNOTHING = BasConst.PD_FONTNOTHING & StrFName
        End If

        Try
            ' Font size in points may be stored as a Single or an Integer. Single is tried first
            ' because DirectCast does not convert between numeric types. An Integer such as 12
            ' then widens to 12.0, and anything else gives 10 points.
            FontSize = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_FONTSIZE), Single)
        Catch ex As Exception
            Try
                FontSize = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_FONTSIZE), Integer)
            Catch ex2 As Exception
                FontSize = 10
            End Try
        End Try

        ' Font(String, Single) takes the size in points. gstring, the horizontal face, does all
        ' the drawing and most of the measuring; gstring2 is only used to measure the fit width
        ' when BAutoSet is 1.
        Dim gstring As Font = New Font(StrFName, FontSize)
        Dim gstring2 As Font
        If BolVFont = True Then
            ' For a vertical face the measuring font is the "@" family, so the fit test measures
            ' the string as a vertical face lays it out.
            gstring2 = New Font("@" & StrFName, FontSize)
        Else
            gstring2 = gstring
        End If

        ' One StringFormat is shared by every whole-string DrawString call, and its Alignment is
        ' set per branch before drawing. The per-glyph calls that omit it use the default layout.
        Dim strFormat As System.Drawing.StringFormat = New StringFormat()
        Try
            ' The empty Catch blocks here leave Angle, BImgAlign and SType at 0 when a column is
            ' missing or has another type. That selects upright, near-aligned drawing with the
            ' value's own byte length.
            Angle = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_KAKUDO), Integer)
        Catch ex As Exception

        End Try
        Try
            ' ImgAlign is read by a literal column name and must be stored as a Byte for
            ' DirectCast to succeed.
            BImgAlign = DirectCast(LayoutRow("ImgAlign"), Byte)
        Catch ex As Exception

        End Try
        Try
            SType = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_TYPE), Integer)
        Catch ex As Exception

        End Try

        ' Frame size in millimetres. For Angle 90 it is swapped so that its Width runs along the
        ' rotated baseline.
        Dim a_SizeF As System.Drawing.SizeF
        ' Working text: it starts as SText, may be replaced by its formatted form, and later has
        ' affixes and space padding joined to it before drawing.
        Dim S_MojiS As String
        ' Total printed width in bytes. It replaces S_FLeng as the padding target in the centred
        ' branch, and it suppresses padding in the near and far branches when it is smaller than
        ' S_FLeng.
        Dim I_FormatSu As Integer
        ' Combined byte count of the front and back affix text, excluding each part's leading flag
        ' character. Zero means no affixes and skips all padding logic.
        Dim ByteHuka_Mae As Integer
        Dim S_HukaMoto As String
        Dim S_HukaSaki As String
        Dim TmpKaistr As String
        ' Extra bytes the display format adds beyond S_FLeng; it is negative when the format is
        ' shorter than the field.
        Dim ByteFormat As Integer
        ' Glyph cell size used to step between characters in the vertical loops. It is first
        ' derived from the font's point size and line height, and most vertical branches overwrite
        ' both values with one measured square cell.
        Dim SngFontXmm As Single
        Dim SngFontYmm As Single
        Dim SngFontpx As Single
        ' Width and height returned by SDrawSize for one glyph, used to place rotated punctuation
        ' and to advance past it.
        Dim sizeF1 As SMoveSize
        ' Factor set by the angle switch: 1 for 0°, -1 for 180°, -1.15 for 90° and 270°. It
        ' multiplies the quarter turn applied to punctuation and some x offsets in the vertical
        ' loops.
        Dim SngGPx As Single
        ' AUTOWIDTH value read in the fit step: the width limit the measured string is shrunk to
        ' when BAutoSet is 1.
        Dim SngKaigyou As Single
        Dim SngStrWidth As Single
        ' Character pitch from the PICH column. 0 selects alignment-driven drawing; any other
        ' value places characters at fixed steps.
        Dim sngPitch As Single

        Dim eStyle As FontStyle = FontStyle.Regular
        'フォントスタイル
        ' The four style fields are not guarded, so each must be a Boolean. The flags are
        ' gathered first and both fonts are replaced once: gstring gets its style with them, and
        ' gstring2 takes that combined style, so after a flag the two are separate Font objects,
        ' even for a horizontal face.
        If DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_FONTBOLD), Boolean) Then eStyle = eStyle Or FontStyle.Bold
        If DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_FONTITALIC), Boolean) Then eStyle = eStyle Or FontStyle.Italic
        If DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_FONTUNDERLINE), Boolean) Then eStyle = eStyle Or FontStyle.Underline
        If DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_FONTSTRIKE), Boolean) Then eStyle = eStyle Or FontStyle.Strikeout
        If eStyle <> FontStyle.Regular Then
            Dim OldFont As Font = gstring
            Dim OldFont2 As Font = gstring2
            gstring = New Font(gstring, gstring.Style Or eStyle)
            gstring2 = New Font(gstring2, gstring.Style)
            OldFont.Dispose()
            OldFont2.Dispose()
        End If

        ' Half-width padding string reused on both sides of the value in centred alignment when
        ' both affix flags are '0'.
        Dim kugiri As String
        Dim DBnum As Double
        Dim FmtDateIn As Date
        Dim FStrInfo As StringInfo
        ' Frame origin actually used for drawing, after any section offset is taken off.
        Dim iStartLeft As Single
        Dim iStartTop As Single

        '１．FormMask:データ種類によりフォーマット(3 Type)
        Select Case SType
            ' Fixed data numbers 0, 501, 999 and 511 to 515 are treated as numeric with preset
            ' widths of 6 to 8 bytes. Any other S_DataNo is a 1-based row of PD_DATATABLE_MASKALL,
            ' so data number 5 reads row index 4. This stage is outside any Try, so the default
            ' S_DataNo of -1 with SType 1 to 3 raises to the caller.
            Case 1, 2, 3
                Select Case S_DataNo
                    Case 0
                        IretFmt = 1
                        S_FLeng = 8
                    Case 501, 999
                        IretFmt = 1
                        S_FLeng = 8
                    Case 511
                        IretFmt = 1
                        S_FLeng = 6
                    Case 512
                        IretFmt = 1
                        S_FLeng = 8
                    Case 513
                        IretFmt = 1
                        S_FLeng = 6
                    Case 514
                        IretFmt = 1
                        S_FLeng = 7
                    Case 515
                        IretFmt = 1
                        S_FLeng = 6
                    Case Else
                        ' F_Leng must be boxed as a Short here for DirectCast to succeed. The
                        ' F_Type text picks the kind: 数値 gives numeric, 日付 or 日時 gives date, and
                        ' any other text leaves the value as plain characters.
                        S_FLeng = DirectCast(BasConst.PD_DATATABLE_MASKALL.Rows(S_DataNo - 1).Item("F_Leng"), Short)
                        Select Case BasConst.PD_DATATABLE_MASKALL.Rows(S_DataNo - 1).Item("F_Type").ToString
                            Case "数値"
                                IretFmt = 1
                            Case "日付", "日時"
                                IretFmt = 2
                            Case Else
                                IretFmt = 0
                        End Select
                End Select
            ' Type 8 is formatted as a number, but its width is only the value's own byte count,
            ' so width padding has nothing to fill for an unformatted value.
            Case 8
                IretFmt = 1
                S_FLeng = BasConst.P_SJis.GetByteCount(SText)
            Case 21 To 29
                Dim S_FNo As Integer '外部項目ファイル番号
                Dim S_Item As Integer '外部項目ファイル項目番号
                ' S_DataNo packs the external file number in the thousands and the item number
                ' below them: 3042 gives file 3, item 42. Item 0 takes a fixed width of 8 and
                ' leaves IretFmt at 0.
                S_FNo = S_DataNo \ 1000
                S_Item = S_DataNo Mod 1000
                If S_Item = 0 Then 'ファイルレコードのサイズ
                    S_FLeng = 8
                Else
                    Try
                        Dim I_Batch As Integer
                        ' SType 21 to 29 gives a batch position of 1 to 9. It picks that entry
                        ' from the comma-separated GetOutLink list of the file's link row, so
                        ' SType 23 takes the third entry.
                        I_Batch = SType Mod 10

                        ' The link row is found by comparing SetFNo as text in a DataTable.Select
                        ' filter. If no row matches, rst(0) throws and the Catch below takes over.
                        Dim rst() As DataRow = BasConst.PD_DATATABLE_OUTLINK.Select("SetFNo='" & S_FNo.ToString & "'")
                        Dim S_GetOutLink As String = rst(0).Item("GetOutLink").ToString
                        Dim SArry() As String = S_GetOutLink.Split(","c)

                        ' The first two characters of the chosen entry are skipped and the rest is
                        ' parsed as an integer, so an entry "AB07" looks up OutsideNo '7'.
                        ' Integer.Parse drops the leading zero before the filter is built.
                        rst = BasConst.PD_DATATABLE_OUTSIDE.Select("OutsideNo='" & Integer.Parse(SArry(I_Batch - 1).Substring(2)).ToString & "'")

                        Dim S_Outside As String = rst(0).Item("getMask").ToString
                        ' The item number is appended to the stored getMask text, and the result
                        ' is run as the select command of an OleDbDataAdapter on
                        ' BasConst.PD_connection_DATA. Only the first returned row is read.
                        S_Outside = S_Outside & S_Item.ToString

                        Dim S_DataAdapter As OleDbDataAdapter = New OleDbDataAdapter(S_Outside, BasConst.PD_connection_DATA)
                        Dim S_DataTable As DataTable = New DataTable
                        ' After Fill, F_Leng must be boxed as an Integer for this DirectCast,
                        ' unlike the Short of the mask table. The F_Type text maps to the value
                        ' kind the same way as above.
                        S_DataAdapter.Fill(S_DataTable)

                        'ファイルレコードのサイズ
                        S_FLeng = DirectCast(S_DataTable.Rows(0).Item("F_Leng"), Integer)
                        'データタイプ（文字型・数値型・日付型）
                        Select Case S_DataTable.Rows(0).Item("F_Type").ToString
                            Case "数値"
                                IretFmt = 1 '数値
                            Case "日付", "日時"
                                IretFmt = 2 '日付
                            Case Else
                                IretFmt = 0 '文字
                        End Select

                        S_DataTable.Dispose()
                        S_DataAdapter.Dispose()

                    Catch ex As Exception
                        ' Any failure in the lookup falls back to the value's byte count with
                        ' IretFmt left at 0. Failures include no link row, too few GetOutLink
                        ' entries, a bad number, a query error and an empty result.
                        S_FLeng = BasConst.P_SJis.GetByteCount(SText)
                    End Try
                End If
            Case Else
                ' All other types take the value's byte count as the width and stay unformatted.
                S_FLeng = BasConst.P_SJis.GetByteCount(SText)
        End Select

        '２．データに付加が使われていたら付加分を加える
        '３．データの書式が使われていたら書式加減して処理
        S_MojiS = SText
        ByteHuka_Mae = 0
        ' Two flag characters, front then back, taken from the first character of each affix part.
        ' A '1' means no space padding goes in on that side; '0', the default when a part is
        ' empty, lets the alignment branches pad the value out to the field width.
        Dim FillZero As String = "00" 'フォームマスクによる付加指定　Front/Back
        Dim FormatHuka As String
        Dim Iinvers As Integer
        ' The affix setting has the form front/~/back. Each non-empty part begins with its flag
        ' character, followed by the affix text.
        FormatHuka = LayoutRow(BasConst.PD_IMAGEDATA_HUKA).ToString

        ' In VB, a String compared with Nothing using = treats Nothing as empty, so an empty cell
        ' takes this branch too. S_HukaMoto and S_HukaSaki then stay Nothing, which VB
        ' concatenation and comparison also treat as empty.
        If Nothing = FormatHuka Then
            S_HukaMoto = Nothing
            S_HukaSaki = Nothing
        Else
            ' The separator is three characters long, hence the +3 when taking the back part. A
            ' setting without the separator is ignored.
            Iinvers = FormatHuka.IndexOf("/~/")
            If -1 = Iinvers Then
                S_HukaMoto = Nothing
                S_HukaSaki = Nothing
            Else
                ' Worked example, with one byte per ASCII character: "0(/~/1)" gives front "0("
                ' and back "1)". The front adds 2-1 = 1 byte and sets FillZero to "00"; the back
                ' adds another byte and sets it to "01". The result is S_HukaMoto "(", S_HukaSaki
                ' ")" and ByteHuka_Mae 2.
                S_HukaMoto = FormatHuka.Substring(0, Iinvers)
                S_HukaSaki = FormatHuka.Substring(Iinvers + 3)
                '先頭の1文字は付加方法、残りが付加文字
                If Nothing <> S_HukaMoto Then
                    ' The minus 1 drops the flag character from the byte count, counting the flag
                    ' as one byte.
                    ByteHuka_Mae = BasConst.P_SJis.GetByteCount(S_HukaMoto) - 1
                    FillZero = S_HukaMoto.Substring(0, 1) & FillZero.Substring(1, 1)
                    S_HukaMoto = S_HukaMoto.Substring(1)
                End If
                If Nothing <> S_HukaSaki Then
                    ByteHuka_Mae = ByteHuka_Mae + BasConst.P_SJis.GetByteCount(S_HukaSaki) - 1
                    FillZero = FillZero.Substring(0, 1) & S_HukaSaki.Substring(0, 1)
                    S_HukaSaki = S_HukaSaki.Substring(1)
                End If
            End If
        End If

        ' Measures how much wider the display format is than the raw field; it stays 0 when no
        ' format applies.
        ByteFormat = 0 '付加バイト数　書式算定分
        Dim FormatSform As String
        Dim Sform As String
        FormatSform = LayoutRow(BasConst.PD_IMAGEDATA_FORMAT).ToString

        ' With no explicit format, only ordinary mask-table fields take the F_InputMask of their
        ' row. These are SType 1 to 3 with an S_DataNo other than 0, 501 and 511 to 515.
        If Nothing = FormatSform Then
            Select Case SType
                Case 1, 2, 3
                    Select Case S_DataNo
                        Case 0, 501 '作業連番,会社コード
                        Case 511 To 515
                        Case Else
                            Sform = BasConst.PD_DATATABLE_MASKALL.Rows(S_DataNo - 1).Item("F_InputMask").ToString
                            If Nothing <> Sform Then
                                ' Example: a five-byte mask "#,##0" with F_Leng 7 gives ByteFormat
                                ' -2. A value that fails to parse keeps its raw text, but the
                                ' width adjustment still applies.
                                ByteFormat = BasConst.P_SJis.GetByteCount(Sform) - S_FLeng
                                Select Case IretFmt
                                    Case 1
                                        If Double.TryParse(S_MojiS, DBnum) Then
                                            ' Double.ToString with a custom format uses the
                                            ' current culture, so group and decimal separators
                                            ' follow the machine's regional settings.
                                            S_MojiS = DBnum.ToString(Sform)
                                        End If
                                    Case 2
                                        If Date.TryParse(S_MojiS, FmtDateIn) Then
                                            ' The parsed date is turned back into text with the
                                            ' current culture before PF_FORMATDATE applies the
                                            ' format.
                                            S_MojiS = PF_FORMATDATE(FmtDateIn.ToString(), Sform)
                                        End If
                                End Select
                            End If
                    End Select
            End Select
        Else
            ' PadRight(4) lets format strings shorter than four characters reach the comparison
            ' without Substring throwing. After the 数値枠入 prefix comes a numeric format whose
            ' output goes through PF_NUMERICFRAMING. The width is taken from the framed format
            ' text itself, not from a formatted value.
            If FormatSform.PadRight(4).Substring(0, 4) = "数値枠入" Then '数値枠入
                ByteFormat = BasConst.P_SJis.GetByteCount(PF_NUMERICFRAMING(FormatSform.Substring(4)))
                ByteFormat = ByteFormat - S_FLeng
                If Double.TryParse(S_MojiS, DBnum) Then
                    S_MojiS = PF_NUMERICFRAMING(DBnum.ToString(FormatSform.Substring(4)))
                End If
            Else
                ' Any other explicit format is applied as is to numeric and date values. Plain
                ' text values keep their content, and only the width bookkeeping changes.
                ByteFormat = BasConst.P_SJis.GetByteCount(FormatSform)
                ByteFormat = ByteFormat - S_FLeng
                Select Case IretFmt
                    Case 1
                        If Double.TryParse(S_MojiS, DBnum) Then
                            S_MojiS = DBnum.ToString(FormatSform)
                        End If
                    Case 2
                        If Date.TryParse(S_MojiS, FmtDateIn) Then
                            S_MojiS = PF_FORMATDATE(FmtDateIn.ToString(), FormatSform)
                        End If
                End Select
            End If
        End If

        'マスタの数指定>計算長さ--> ブランク付加
        Sform = LayoutRow("ImgSiki").ToString
        ' I_FormatSu is the total printed width: S_FLeng 7, affixes 2 and ByteFormat -2 give 7.
        ' When ImgSiki is set and lacks 空白, three characters from position 5 are parsed as the
        ' count instead, so "ABCD012" gives 12. Non-digits there throw to the caller, since no Try
        ' covers this step.
        If Nothing = Sform Then
            I_FormatSu = S_FLeng + ByteHuka_Mae + ByteFormat
        Else
            If -1 = Sform.IndexOf("空白") Then
                I_FormatSu = Integer.Parse(Sform.Substring(4, 3))
            Else
                I_FormatSu = S_FLeng + ByteHuka_Mae + ByteFormat
            End If
        End If

        ' Starts as the unrotated frame; the Angle 90 branch swaps it before drawing.
        a_SizeF = New SizeF(SngWidth, SngHeight)

        '枠サイズと印字データに対しフォントの大きさを決定
        SngFontXmm = gstring.Size * CPtToMm
        SngFontYmm = gstring.GetHeight * BasConst.PD_PIXELSMM_X
        SngFontpx = gstring.Size * CPtToPx
        ' The fit step sits in its own Try. If AUTOSET is not a Byte, or anything else here fails,
        ' BAutoSet drops to 0 and the field draws on one line, with SngAutoSet left as it was at
        ' that point.
        Try
            BAutoSet = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_AUTOSET), Byte)
            Try
                SngKaigyou = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_AUTOWIDTH), Single)
            Catch ex As Exception
                SngKaigyou = 0
            End Try
            If 0 = SngKaigyou Then
                SngStrWidth = a_SizeF.Width * SngAutoSet
            Else
                SngStrWidth = a_SizeF.Width * SngAutoSet / SngKaigyou
            End If
            ' Mode 1 shrinks the string to fit AUTOWIDTH. S_MojiH rebuilds the text with the same
            ' affixes and padding the alignment branches add below, only in a different order, so
            ' its measured width stands for the drawn one.
            Select Case BAutoSet
                Case 1 'フォーム上の枠幅に収める。
                    Dim mojiheni As Single = 0
                    Dim S_MojiH As String = ""
                    ' With no affix bytes, the value alone is measured.
                    If ByteHuka_Mae = 0 Then
                        S_MojiH = S_MojiS
                    Else
                        Select Case BImgAlign
                            Case 0, 3
                                ' Near and spread alignment pad at the back, and padding to
                                ' S_FLeng is skipped when the back flag is '1'. A front-only affix
                                ' is not padded here.
                                If "" <> S_HukaMoto AndAlso "" <> S_HukaSaki Then
                                    If "11" = FillZero OrElse "1" = FillZero.Substring(1, 1) Then
                                        S_MojiH = S_MojiS & S_HukaMoto & S_HukaSaki
                                    Else
                                        '両側に付加ありの片詰め
                                        S_MojiH = S_MojiS & StrDup(S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS), " ") & S_HukaMoto & S_HukaSaki
                                    End If
                                ElseIf "" = S_HukaSaki Then
                                    S_MojiH = S_MojiS & S_HukaMoto & S_HukaSaki
                                Else
                                    If "1" = FillZero.Substring(1, 1) Then
                                        S_MojiH = S_MojiS & S_HukaMoto & S_HukaSaki
                                    Else
                                        S_MojiH = S_MojiS & StrDup(S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS), " ") & S_HukaMoto & S_HukaSaki
                                    End If
                                End If
                            ' Far alignment tests the front flag instead, matching the drawing
                            ' branch that pads between the front affix and the value. A back-only
                            ' affix is not padded.
                            Case 1
                                If "" <> S_HukaMoto AndAlso "" <> S_HukaSaki Then
                                    If "11" = FillZero OrElse "1" = FillZero.Substring(0, 1) Then
                                        S_MojiH = S_MojiS & S_HukaMoto & S_HukaSaki
                                    Else
                                        S_MojiH = S_MojiS & StrDup(S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS), " ") & S_HukaMoto & S_HukaSaki
                                    End If
                                ElseIf "" = S_HukaSaki Then
                                    If "1" = FillZero.Substring(0, 1) Then '右寄せは前に付加
                                        S_MojiH = S_MojiS & S_HukaMoto & S_HukaSaki
                                    Else
                                        S_MojiH = S_MojiS & StrDup(S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS), " ") & S_HukaMoto & S_HukaSaki
                                    End If
                                Else
                                    S_MojiH = S_MojiS & S_HukaMoto & S_HukaSaki
                                End If
                            ' Centred alignment with both affixes pads unless both flags are '1',
                            ' and with one affix it follows that side's flag. The measurement uses
                            ' a full S_FLeng fill, while the centred drawing adds about half of it
                            ' per padded side.
                            Case 2
                                If "" <> S_HukaMoto AndAlso "" <> S_HukaSaki Then
                                    If "11" = FillZero Then
                                        S_MojiH = S_MojiS & S_HukaMoto & S_HukaSaki
                                    Else
                                        S_MojiH = S_MojiS & StrDup(S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS), " ") & S_HukaMoto & S_HukaSaki
                                    End If
                                ElseIf "" = S_HukaSaki Then
                                    If "1" = FillZero.Substring(0, 1) Then
                                        S_MojiH = S_MojiS & S_HukaMoto & S_HukaSaki
                                    Else
                                        S_MojiH = S_MojiS & StrDup(S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS), " ") & S_HukaMoto & S_HukaSaki
                                    End If
                                Else
                                    If "1" = FillZero.Substring(1, 1) Then
                                        S_MojiH = S_MojiS & S_HukaMoto & S_HukaSaki
                                    Else
                                        S_MojiH = S_MojiS & StrDup(S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS), " ") & S_HukaMoto & S_HukaSaki
                                    End If
                                End If
                        End Select
                    End If
                    ' PF_YouonChange is applied to the text before it is measured with gstring2 in
                    ' a 5000-unit layout width. If the scaled width exceeds AUTOWIDTH, the factor
                    ' becomes AUTOWIDTH over the width: 60 mm of text against a 50 mm limit gives
                    ' 0.833. An AUTOWIDTH of 0 makes the factor 0, which the guard below turns
                    ' back into 1, so no fitting takes place.
                    mojiheni = GrpW.MeasureString(PF_YouonChange(S_MojiH), gstring2, 5000, strFormat).Width
                    If mojiheni * SngAutoSet > SngKaigyou Then
                        SngAutoSet = SngKaigyou / mojiheni
                        ' Once the string has been shrunk, spread alignment becomes near
                        ' alignment, so the text is drawn from the start instead of spread out.
                        If 3 = BImgAlign Then
                            BImgAlign = 0
                        End If
                    End If
                ' Mode 2 wraps lines and so needs the line advance SngBreath. If AUTOLINES cannot
                ' be read as a Single, SngAutoSet is zeroed here and restored to 1 by the guard,
                ' and the height is measured instead.
                Case 2
                    'SngLines:行間
                    Try
                        SngLines = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_AUTOLINES), Single)
                    Catch ex As Exception
                        SngAutoSet = 0
                    End Try
                    If SngLines = 0 Then
                        ' With no stored spacing, the advance is the measured height of the value,
                        ' or of its first 30 characters when it is longer.
                        If 31 > S_MojiS.Length Then
                            SngBreath = GrpW.MeasureString(S_MojiS, gstring, 5000, strFormat).Height
                        Else
                            SngBreath = GrpW.MeasureString(S_MojiS.Substring(0, 30), gstring, 5000, strFormat).Height
                        End If
                    Else
                        SngBreath = SngLines
                    End If
            End Select
            'デフォルト枠が小さいとき入らないことがある！
            If 0 = SngAutoSet Then
                SngAutoSet = 1
            End If
        Catch ex As Exception
            BAutoSet = 0
        End Try

        ' Anti-aliased text is set on the caller's Graphics and stays in effect after return.
        GrpW.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        ' The section offset is subtracted only for a non-list layout whose SECTION column is "1",
        ' and only while BPrint is True; with BPrint False the raw position is kept. Example:
        ' SngLeft 120 with ShardLeft 100 draws at 20.
        If BList = False AndAlso LayoutRow(BasConst.PD_IMAGEDATA_SECTION).ToString = "1" Then
            If BPrint = False Then
                iStartLeft = SngLeft
                iStartTop = SngTop
            Else
                iStartLeft = SngLeft - ShardLeft
                iStartTop = SngTop - ShardTop
            End If
        Else
            iStartLeft = SngLeft
            iStartTop = SngTop
        End If

        ' The origin moves to the frame corner where rotated text starts: top-right for 90,
        ' bottom-right for 180, bottom-left for 270, top-left otherwise. These translations stack
        ' on whatever transform GrpW already carries.
        Select Case Angle
            Case 90
                GrpW.TranslateTransform(iStartLeft + SngWidth, iStartTop)
                ' Only 90 swaps the size. The unswapped Height at 270 is the same original height,
                ' which is why the 90 branches use a_SizeF.Width where the 270 branches use
                ' a_SizeF.Height.
                a_SizeF = New SizeF(a_SizeF.Height, a_SizeF.Width)
                SngGPx = -1.15
            Case 180
                GrpW.TranslateTransform(iStartLeft + SngWidth, iStartTop + a_SizeF.Height)
                SngGPx = -1
            Case 270
                GrpW.TranslateTransform(iStartLeft, iStartTop + a_SizeF.Height)
                SngGPx = -1.15
            Case Else
                GrpW.TranslateTransform(iStartLeft, iStartTop)
                SngGPx = 1
        End Select

        Dim SngScale As Single
        Dim SngStrHeigth As Single
        ' A vertical face is turned by Angle - 90 and scaled along local y, the direction its
        ' per-glyph loops advance. A horizontal face is turned by Angle and squeezed along local
        ' x, so upright text at factor 0.8 is drawn at 80% width and full height.
        If BolVFont = True Then
            GrpW.RotateTransform(Angle - 90)
            SngScale = 1
            SngStrHeigth = SngAutoSet
        Else
            strFormat.FormatFlags = 0
            GrpW.RotateTransform(Angle)
            SngScale = SngAutoSet
            SngStrHeigth = 1
        End If

        Dim s_Moji As String
        Dim strPitch As String
        Dim Width_Height As SizeF
        ' Any exception thrown from here on is caught at the end and reported in a message box, so
        ' the caller sees no exception and carries on.
        Try
            Select Case BAutoSet
                Case 0, 1 'フォーム上の枠長さに収める。１行
                    ' An empty PICH cell means pitch 0, because VB treats Nothing and "" as equal.
                    ' CSng converts with the current culture, and text that is not a number raises
                    ' into the handler at the end.
                    strPitch = LayoutRow(BasConst.PD_IMAGEDATA_PICH).ToString
                    If Nothing = strPitch Then
                        sngPitch = 0
                    Else
                        sngPitch = CSng(strPitch)
                    End If
                    If sngPitch = 0 Then
                        Select Case BImgAlign
                            Case 0 '前から処理
                                strFormat.Alignment = System.Drawing.StringAlignment.Near
                                GrpW.ScaleTransform(SngScale, SngStrHeigth)
                                ' Near alignment with affixes keeps the value tight between them
                                ' when the back flag is '1' or the total width is below S_FLeng.
                                ' Otherwise spaces fill it to S_FLeng bytes before the back affix,
                                ' so S_FLeng 8, "123", "(" and ")" with FillZero "00" give "(123
                                ' )". A value wider than S_FLeng gives StrDup a negative count,
                                ' which raises into the handler.
                                If 0 <> ByteHuka_Mae Then
                                    If FillZero.Substring(1, 1) = "1" OrElse I_FormatSu < S_FLeng Then
                                        S_MojiS = S_HukaMoto & S_MojiS & S_HukaSaki
                                    Else
                                        S_MojiS = S_HukaMoto & S_MojiS & StrDup(S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS), " ") & S_HukaSaki
                                    End If
                                End If

                                ' Characters are counted as text elements, so a surrogate pair, or
                                ' a base letter with a combining mark, is drawn as one unit. An
                                ' empty string gives an end index of -1, and the loops draw
                                ' nothing. P_i and P_iEnd_i are not declared in this method.
                                FStrInfo = New StringInfo(S_MojiS)
                                P_iEnd_i = FStrInfo.LengthInTextElements - 1
                                If BolVFont = True Then
                                    ' Vertical glyphs step on a square cell: the width of one
                                    ' full-width character measured with GenericTypographic,
                                    ' enlarged by 5%. The start then moves left by 0.7 cell and
                                    ' down by 0.15 cell.
                                    SngFontYmm = GrpW.MeasureString("霞", gstring, 5000, StringFormat.GenericTypographic).Width * 1.05
                                    SngFontXmm = SngFontYmm
                                    GrpW.TranslateTransform(SngFontXmm * -0.7, SngFontYmm * 0.15)
                                    For P_i = 0 To P_iEnd_i
                                        s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                        ' Hyphens, long vowel marks, tilde and equals are given a
                                        ' quarter turn so they run along the column. Each rotate
                                        ' pair adds up to whole turns: +90 then -90 at 0°, 90 then
                                        ' 270 at 90°, 450 then 270 at 270°. Later glyphs therefore
                                        ' keep the column's frame, and the shifts before and after
                                        ' net one 1.05-cell step down.
                                        Select Case s_Moji
                                            Case "-", "－", "ー", "ｰ", "～", "=", "＝" '横線使用の伸ばし棒と長音の符号：回転
                                                GrpW.TranslateTransform(SngFontYmm * 0.75, SngFontXmm * -0.15)
                                                Select Case Angle
                                                    Case 90
                                                        GrpW.RotateTransform(Angle)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle + 180)
                                                    Case 270
                                                        GrpW.RotateTransform(Angle + 180)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle)
                                                    Case Else
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                End Select
                                                GrpW.TranslateTransform(SngFontYmm * -0.75, SngFontXmm * 1.2)
                                            ' Opening brackets are turned like the strokes. The
                                            ' shifts of +0.7/-0.15 and -0.7/+1.15 cell net exactly
                                            ' one cell down.
                                            Case "(", "（"
                                                GrpW.TranslateTransform(SngFontYmm * 0.7, SngFontYmm * -0.15)
                                                Select Case Angle
                                                    Case 90
                                                        GrpW.RotateTransform(Angle)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle + 180)
                                                    Case 270
                                                        GrpW.RotateTransform(Angle + 180)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle)
                                                    Case Else
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                End Select
                                                GrpW.TranslateTransform(SngFontYmm * -0.7, SngFontXmm * 1.15)
                                            Case ")", "）"
                                                GrpW.TranslateTransform(SngFontYmm * 0.7, SngFontXmm * -0.15)
                                                Select Case Angle
                                                    Case 90
                                                        GrpW.RotateTransform(Angle)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle + 180)
                                                    Case 270
                                                        GrpW.RotateTransform(Angle + 180)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle)
                                                    Case Else
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                End Select
                                                GrpW.TranslateTransform(SngFontYmm * -0.7, SngFontXmm * 1.15)
                                            ' Small kana are drawn 0.25 cell left of the column
                                            ' with an x offset from SDrawMoveX. The shift is then
                                            ' undone and the pen moves one cell down.
                                            Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                GrpW.TranslateTransform(SngFontYmm * -0.25, 0)
                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                GrpW.TranslateTransform(SngFontYmm * 0.25, SngFontXmm * 1)
                                            ' Other characters take their x offset from SDrawMoveX
                                            ' and advance by one cell.
                                            Case Else
                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                GrpW.TranslateTransform(0, SngFontYmm)
                                        End Select
                                    Next P_i
                                Else
                                    ' A horizontal face draws the padded string in one
                                    ' Near-aligned call at the origin.
                                    GrpW.DrawString(S_MojiS, gstring, cBrush, 0, 0, strFormat)
                                End If
                            ' Far alignment keeps the value tight when the front flag is '1' or
                            ' the total width is below S_FLeng. Otherwise spaces go between the
                            ' front affix and the value, so "123" in 8 bytes with "(" and ")"
                            ' becomes "(     123)".
                            Case 1 '後ろから処理
                                strFormat.Alignment = System.Drawing.StringAlignment.Far
                                If 0 <> ByteHuka_Mae Then
                                    If FillZero.Substring(0, 1) = "1" OrElse I_FormatSu < S_FLeng Then
                                        S_MojiS = S_HukaMoto & S_MojiS & S_HukaSaki
                                    Else
                                        S_MojiS = S_HukaMoto & StrDup(S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS), " ") & S_MojiS & S_HukaSaki
                                    End If
                                End If
                                FStrInfo = New StringInfo(S_MojiS)
                                P_iEnd_i = FStrInfo.LengthInTextElements - 1
                                GrpW.ScaleTransform(SngScale, SngStrHeigth)
                                Select Case Angle
                                    ' At 90° and 270° a vertical face fills from the far end. The
                                    ' start moves down by the frame length less one cell (the
                                    ' original height at both angles), and glyphs are drawn from
                                    ' last to first, each step moving one cell back up.
                                    Case 90, 270
                                        If BolVFont = True Then
                                            Width_Height = GrpW.MeasureString("霞", gstring, 5000, StringFormat.GenericTypographic)
                                            SngFontYmm = Width_Height.Width * 1.05
                                            SngFontXmm = SngFontYmm
                                            GrpW.TranslateTransform(SngFontXmm * -0.7, SngFontYmm * 0.15)
                                            If 90 = Angle Then
                                                GrpW.TranslateTransform(SngFontXmm * -0.35, a_SizeF.Width - SngFontYmm)
                                            Else
                                                GrpW.TranslateTransform(SngFontXmm * -0.35, a_SizeF.Height - SngFontYmm)
                                            End If
                                            For P_i = P_iEnd_i To 0 Step -1
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                Select Case s_Moji
                                                    ' Strokes are rotated as in the near case. The
                                                    ' shifts of +1.15 cell, then -1.15 cell with one
                                                    ' cell up, net a single-cell step back toward the
                                                    ' start; the bracket branch nets -0.15 and -0.85,
                                                    ' also one cell.
                                                    Case "-", "－", "ー", "ｰ", "～", "=", "＝"
                                                        '横線使用：回転
                                                        GrpW.TranslateTransform(SngFontXmm * 1.15, 0)
                                                        If Angle = 90 Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngFontXmm * -1.15, SngFontYmm * -1)
                                                    Case "(", ")", "（", "）"
                                                        GrpW.TranslateTransform(SngFontXmm * 1.05, SngFontYmm * -0.15)
                                                        If Angle = 90 Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngFontXmm * -1.05, SngFontYmm * -0.85)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(SngFontXmm * 0.1, SngFontYmm * 0)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.1, SngFontYmm * -1)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, -1 * SngFontYmm)
                                                End Select
                                            Next
                                        Else
                                            ' A horizontal face at 90° or 270° is anchored at
                                            ' SngHeight / SngAutoSet with Far alignment, so after
                                            ' scaling its end lands at the frame length. A 30 mm
                                            ' frame at factor 0.75 gives 40 local units, which
                                            ' draw back to 30 mm.
                                            GrpW.DrawString(S_MojiS, gstring, cBrush, SngHeight / SngAutoSet, 0, strFormat)
                                        End If
                                    Case Else
                                        If BolVFont = True Then
                                            SngFontYmm = GrpW.MeasureString("霞", gstring, 5000, StringFormat.GenericTypographic).Width * 1.05
                                            SngFontXmm = SngFontYmm
                                            ' Upright and 180° vertical text starts one cell short
                                            ' of the frame width divided by the factor, then works
                                            ' backwards. The step depends on the character:
                                            ' strokes move 0.75 cell, an opening bracket one cell,
                                            ' a closing bracket 0.8 cell, and the rest one cell.
                                            GrpW.TranslateTransform(SngFontXmm * -0.7, a_SizeF.Width / SngAutoSet - SngFontYmm)
                                            For P_i = P_iEnd_i To 0 Step -1
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                Select Case s_Moji
                                                    Case "-", "－", "ー", "ｰ", "～", "=", "＝"
                                                        '横線使用：回転
                                                        GrpW.TranslateTransform(SngFontXmm * 0.75, 0)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.75, SngFontYmm * -0.75)
                                                    Case "(", "（"
                                                        GrpW.TranslateTransform(SngFontXmm * 0.7, SngFontXmm * -0.25)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.7, SngFontYmm * -0.75)
                                                    Case ")", "）"
                                                        GrpW.TranslateTransform(SngFontYmm * 0.7, 0)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.7, SngFontYmm * -0.8)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(SngFontXmm * -0.25, 0)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False) * -1)
                                                        GrpW.TranslateTransform(SngFontXmm * 0.25, SngFontYmm * -1)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, SngFontYmm * -1)
                                                End Select
                                            Next
                                        Else
                                            ' Horizontal far text ends at SngWidth / SngAutoSet,
                                            ' which the x scale maps back to the frame's right
                                            ' edge.
                                            GrpW.DrawString(S_MojiS, gstring, cBrush, SngWidth / SngAutoSet, 0, strFormat)
                                        End If
                                End Select
                            ' Centred alignment splits the padding: the free bytes are halved with
                            ' integer division and placed on each side whose flag is '0'. With
                            ' both flags '0', S_FLeng 8 and "123", (8-3)\2 = 2 spaces on each side
                            ' give "(  123  )", and the odd byte is dropped. I_FormatSu replaces
                            ' S_FLeng when it is smaller.
                            Case 2 '中央
                                If 0 <> ByteHuka_Mae Then
                                    If S_HukaMoto <> "" AndAlso S_HukaSaki <> "" Then
                                        Select Case FillZero
                                            Case "11"
                                                S_MojiS = S_HukaMoto & S_MojiS & S_HukaSaki
                                            ' Flags "10" keep the front affix tight and put the
                                            ' half padding after the value; "01" below does the
                                            ' reverse.
                                            Case "10"
                                                If I_FormatSu < S_FLeng Then
                                                    S_MojiS = S_HukaMoto & S_MojiS & StrDup((I_FormatSu - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ") & S_HukaSaki
                                                Else
                                                    S_MojiS = S_HukaMoto & S_MojiS & StrDup((S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ") & S_HukaSaki
                                                End If
                                            Case "01"
                                                If I_FormatSu < S_FLeng Then
                                                    S_MojiS = S_HukaMoto & StrDup((I_FormatSu - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ") & S_MojiS & S_HukaSaki
                                                Else
                                                    S_MojiS = S_HukaMoto & StrDup((S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ") & S_MojiS & S_HukaSaki
                                                End If
                                            Case "00"
                                                If I_FormatSu < S_FLeng Then
                                                    kugiri = StrDup((I_FormatSu - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ")
                                                    S_MojiS = S_HukaMoto & kugiri & S_MojiS & kugiri & S_HukaSaki
                                                Else
                                                    kugiri = StrDup((S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ")
                                                    S_MojiS = S_HukaMoto & kugiri & S_MojiS & kugiri & S_HukaSaki
                                                End If
                                        End Select
                                    ElseIf S_HukaSaki = "" Then
                                        ' Front affix only: the padding goes between the affix and
                                        ' the value unless the front flag is '1'.
                                        If "1" = FillZero.Substring(0, 1) Then
                                            S_MojiS = S_HukaMoto & S_MojiS
                                        Else
                                            If I_FormatSu < S_FLeng Then
                                                S_MojiS = S_HukaMoto & StrDup((I_FormatSu - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ") & S_MojiS
                                            Else
                                                S_MojiS = S_HukaMoto & StrDup((S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ") & S_MojiS
                                            End If
                                        End If
                                    Else
                                        ' Back affix only: the padding goes between the value and
                                        ' the affix unless the back flag is '1'.
                                        If "1" = FillZero.Substring(1, 1) Then
                                            S_MojiS = S_MojiS & S_HukaSaki
                                        Else
                                            If I_FormatSu < S_FLeng Then
                                                S_MojiS = S_MojiS & StrDup((I_FormatSu - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ") & S_HukaSaki
                                            Else
                                                S_MojiS = S_MojiS & StrDup((S_FLeng - BasConst.P_SJis.GetByteCount(S_MojiS)) \ 2, " ") & S_HukaSaki
                                            End If
                                        End If
                                    End If
                                End If

                                FStrInfo = New StringInfo(S_MojiS)
                                P_iEnd_i = FStrInfo.LengthInTextElements - 1
                                GrpW.ScaleTransform(SngScale, SngStrHeigth)
                                Select Case Angle
                                    Case 90, 270
                                        If BolVFont = True Then
                                            Width_Height = GrpW.MeasureString("霞", gstring, 5000, StringFormat.GenericTypographic)
                                            SngFontYmm = Width_Height.Width * 1.05
                                            SngFontXmm = SngFontYmm
                                            strFormat.Alignment = System.Drawing.StringAlignment.Near
                                            ' Vertical centring starts 0.35 of the unused length
                                            ' in, where the unused length is the frame length
                                            ' minus the typographic width of the whole string. A
                                            ' 50 mm frame and a 20 mm string give 10.5 mm.
                                            If 90 = Angle Then
                                                GrpW.TranslateTransform(SngFontXmm * -1.05, (a_SizeF.Width - GrpW.MeasureString(S_MojiS, gstring, 5000, StringFormat.GenericTypographic).Width) * 0.35)
                                            Else
                                                GrpW.TranslateTransform(SngFontXmm * SngGPx, (a_SizeF.Height - GrpW.MeasureString(S_MojiS, gstring, 5000, StringFormat.GenericTypographic).Width) * 0.35)
                                            End If
                                            ' Glyphs are drawn first to last, moving down.
                                            ' Strokes, brackets and small kana are shifted for
                                            ' drawing, but each nets a one-cell step.
                                            For P_i = 0 To P_iEnd_i
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                Select Case s_Moji
                                                    Case "-", "－", "ー", "ｰ", "～", "=", "＝"
                                                        '横線使用：回転
                                                        GrpW.TranslateTransform(SngFontXmm * 1.05, 0)
                                                        If 90 = Angle Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngFontXmm * -1.05, SngFontYmm)
                                                    Case "(", ")", "（", "）"
                                                        GrpW.TranslateTransform(SngFontXmm * 1.05, SngFontXmm * -0.15)
                                                        If 90 = Angle Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngFontXmm * -1.05, SngFontYmm * 1.15)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(SngFontYmm * 0.15, SngFontYmm * -0.1)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(SngFontYmm * -0.15, SngFontYmm * 1.1)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, SngFontYmm)
                                                End Select
                                            Next
                                        Else
                                            strFormat.Alignment = System.Drawing.StringAlignment.Center
                                            ' Horizontal centred text at 90° or 270° is
                                            ' Center-aligned on half the frame length divided by
                                            ' the factor, which the scale maps to the frame's
                                            ' middle.
                                            GrpW.DrawString(S_MojiS, gstring, cBrush, SngHeight * 0.5 / SngAutoSet, 0, strFormat)
                                        End If
                                    Case Else
                                        If BolVFont = True Then
                                            SngFontYmm = GrpW.MeasureString("霞", gstring, 5000, StringFormat.GenericTypographic).Width * 1.05
                                            SngFontXmm = SngFontYmm
                                            ' Upright centring uses the same 0.35 lead-in,
                                            ' measured against a_SizeF.Width. Every character
                                            ' branch below nets one cell down.
                                            GrpW.TranslateTransform(SngFontXmm * -0.75, (a_SizeF.Width - GrpW.MeasureString(S_MojiS, gstring, 5000, StringFormat.GenericTypographic).Width) * 0.35)
                                            strFormat.Alignment = System.Drawing.StringAlignment.Near
                                            For P_i = 0 To P_iEnd_i
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                Select Case s_Moji
                                                    Case "-", "－", "ー", "ｰ", "～", "=", "＝"
                                                        '横線使用：回転
                                                        GrpW.TranslateTransform(SngFontXmm * 0.75, 0)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.75, SngFontXmm)
                                                    Case "(", ")", "（", "）"
                                                        GrpW.TranslateTransform(SngFontYmm * 0.75, SngFontYmm * -0.15)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontYmm * -0.75, SngFontXmm * 1.15)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(SngFontYmm * -0.25, SngFontYmm * -0.1)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, 0)
                                                        GrpW.TranslateTransform(SngFontYmm * 0.25, SngFontYmm * 1.1)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, SngFontYmm)
                                                End Select
                                            Next
                                        Else
                                            strFormat.Alignment = System.Drawing.StringAlignment.Center
                                            GrpW.DrawString(S_MojiS, gstring, cBrush, a_SizeF.Width * 0.5 / SngAutoSet, 0, strFormat)
                                        End If
                                End Select
                            Case 3
' Spread alignment, entered by fall-through for BImgAlign 3 and by the GoTo in the pitch branch.
' The affixes are joined without padding, and the free space is shared out between the characters
' instead.
JumpKansen1:
                                '[下設定]　均等割付
                                S_MojiS = S_HukaMoto & S_MojiS & S_HukaSaki
                                FStrInfo = New StringInfo(S_MojiS)
                                P_iEnd_i = FStrInfo.LengthInTextElements - 1
                                GrpW.ScaleTransform(SngScale, SngStrHeigth) ' scaletransformの後にとる
                                ' Width of the whole string from PF_GETWIDTHMM_STRING, times the
                                ' factor. It is used only to centre a single character.
                                Dim tmpFulen As Single = PF_GETWIDTHMM_STRING(gstring, S_MojiS, 0) * SngAutoSet
                                ' A single character is centred: the offset is half of the frame
                                ' length divided by the factor, less tmpFulen. A 40 mm frame,
                                ' factor 1 and a 10 mm glyph give 15.
                                If P_iEnd_i = 0 Then '1字なら中央
                                    Select Case Angle
                                        Case 90, 270
                                            SngStrWidth = (SngHeight / SngAutoSet - tmpFulen) * 0.5
                                            If BolVFont = True Then
                                                If 90 = Angle Then
                                                    ' The vertical single character starts 0.8 cell to
                                                    ' the left and half of the free length down. The
                                                    ' free length is the frame length less one cell per
                                                    ' UTF-16 unit, times the factor.
                                                    GrpW.TranslateTransform(-1 * SngFontXmm * 0.8, (a_SizeF.Width - SngFontYmm * S_MojiS.Length) * 0.5 * SngAutoSet)
                                                Else
                                                    GrpW.TranslateTransform(-1 * SngFontXmm * 0.8, (a_SizeF.Height - SngFontYmm * S_MojiS.Length) * 0.5 * SngAutoSet)
                                                End If
                                                For P_i = 0 To P_iEnd_i
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                    GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                    GrpW.TranslateTransform(0, SngFontYmm)
                                                Next P_i
                                            Else
                                                GrpW.DrawString(S_MojiS, gstring, cBrush, SngStrWidth, 0, strFormat)
                                            End If
                                        Case Else
                                            SngStrWidth = (SngWidth / SngAutoSet - tmpFulen) * 0.5
                                            If BolVFont = True Then
                                                GrpW.TranslateTransform(-1 * SngFontXmm * 0.8, (a_SizeF.Height - SngFontYmm * S_MojiS.Length) * 0.5 * SngAutoSet)
                                                GrpW.DrawString(S_MojiS, gstring, cBrush, 0, SngStrWidth, strFormat)
                                            Else
                                                GrpW.DrawString(S_MojiS, gstring, cBrush, SngStrWidth, 0, strFormat)
                                            End If
                                    End Select
                                Else
                                    Select Case Angle
                                        Case 90, 270
                                            If BolVFont = True Then
                                                ' Step between vertical characters so that the first
                                                ' sits at the start and the last ends at the frame
                                                ' end: (SngHeight - cell) over one less than the
                                                ' UTF-16 length. The multiply and divide by
                                                ' SngAutoSet cancel, and 50 mm, a 5 mm cell and four
                                                ' characters give a 15 mm step.
                                                SngStrWidth = (SngHeight - SngFontYmm) * SngAutoSet / SngAutoSet / (S_MojiS.Length - 1)
                                                GrpW.TranslateTransform(SngGPx * SngFontXmm, 0)
                                                For P_i = 0 To P_iEnd_i
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                    sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                    Select Case s_Moji
                                                        ' Strokes and brackets get a quarter turn as in the
                                                        ' other vertical loops. The x shift of one cell
                                                        ' times SngGPx is undone after drawing, and the pen
                                                        ' moves one step.
                                                        Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                            GrpW.TranslateTransform(SngFontXmm * SngGPx * -1, 0)
                                                            If 90 = Angle Then
                                                                GrpW.RotateTransform(Angle)
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                                GrpW.RotateTransform(Angle + 180)
                                                            Else
                                                                GrpW.RotateTransform(Angle + 180)
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                                GrpW.RotateTransform(Angle)
                                                            End If
                                                            GrpW.TranslateTransform(SngGPx * SngFontXmm, SngStrWidth)
                                                        Case Else
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                            GrpW.TranslateTransform(0, SngStrWidth)
                                                    End Select
                                                Next P_i
                                            Else
                                                ' Horizontal spreading at 90° or 270° takes the last
                                                ' character's width off the frame length and splits
                                                ' the rest into P_iEnd_i gaps in local units. Each
                                                ' element sits at P_i gaps, since the prefix length
                                                ' equals P_i. 40 mm, a 4 mm last character, factor 1
                                                ' and five elements give x = 0, 9, 18, 27, 36.
                                                SngStrWidth = (SngHeight - PF_GETWIDTHMM_STRING(gstring, S_MojiS.Substring(P_iEnd_i, 1), 0) * SngAutoSet) / SngAutoSet / P_iEnd_i
                                                For P_i = 0 To P_iEnd_i
                                                    GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, S_MojiS.Substring(0, P_i).Length * SngStrWidth, 0, strFormat)
                                                Next P_i
                                            End If
                                        Case Else
                                            If BolVFont = True Then
                                                SngStrWidth = (SngWidth - SngFontYmm) * SngAutoSet / SngAutoSet / (S_MojiS.Length - 1)
                                                GrpW.TranslateTransform(-1 * SngFontXmm * 0.8, 0)
                                                For P_i = 0 To P_iEnd_i
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                    sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                    Select Case s_Moji
                                                        Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                            GrpW.TranslateTransform(SngFontXmm * 0.8, 0)
                                                            GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                            GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                            GrpW.TranslateTransform(SngFontXmm * -0.8, SngStrWidth)
                                                        Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                            GrpW.TranslateTransform(0, SngStrWidth * -0.2)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                            GrpW.TranslateTransform(0, SngStrWidth * 1.2)
                                                        Case Else
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                            GrpW.TranslateTransform(0, SngStrWidth)
                                                    End Select
                                                Next P_i
                                            Else
                                                ' Upright spreading divides the frame width, less
                                                ' one SngFontXmm cell, into P_iEnd_i gaps; 60 mm, a
                                                ' 4 mm cell and eight elements give an 8 mm step.
                                                SngStrWidth = (SngWidth - SngFontXmm) * SngAutoSet / SngAutoSet / P_iEnd_i
                                                For P_i = 0 To P_iEnd_i
                                                    GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, S_MojiS.Substring(0, P_i).Length * SngStrWidth, 0, strFormat)
                                                Next P_i
                                            End If
                                    End Select
                                End If
                        End Select
                    Else
                        '文字間隔(sngPitch)指定
                        S_MojiS = S_HukaMoto & S_MojiS & S_HukaSaki
                        ' The affixes are joined without padding before scaling, and each
                        ' character's position comes from the pitch rather than from alignment
                        ' padding.
                        GrpW.ScaleTransform(SngScale, SngStrHeigth)
                        ' The configured pitch is meant on the page, but drawing happens after
                        ' ScaleTransform, so it is divided here. A 2.5 mm pitch at scale 0.5
                        ' becomes 5 local units, which the transform brings back to 2.5 mm. From
                        ' here on sngPitch is in local units.
                        sngPitch = sngPitch / SngAutoSet
                        FStrInfo = New StringInfo(S_MojiS)
                        P_iEnd_i = FStrInfo.LengthInTextElements - 1

                        Select Case BImgAlign
                            Case 0
                                Select Case Angle
                                    Case 90, 270
                                        If BolVFont = True Then
                                            GrpW.TranslateTransform(SngFontXmm * SngGPx, 0)
                                            ' At 90° and 270° vertical characters advance two
                                            ' pitches each. Brackets are nudged by -0.15 and +1.15
                                            ' of that step and small kana sideways by 0.1 pitch,
                                            ' and all of them net the same advance.
                                            sngPitch = sngPitch * 2
                                            For P_i = 0 To P_iEnd_i
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                Select Case s_Moji
                                                    Case "-", "－", "ー", "ｰ", "～", "=", "＝"
                                                        GrpW.TranslateTransform(SngFontXmm * SngGPx * -1, 0)
                                                        If 90 = Angle Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngFontXmm * SngGPx, sngPitch)
                                                    Case "(", ")", "（", "）"
                                                        GrpW.TranslateTransform(SngFontXmm * SngGPx * -1, sngPitch * -0.15)
                                                        If 90 = Angle Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngFontXmm * SngGPx, sngPitch * 1.15)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(sngPitch * 0.1, 0)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(sngPitch * -0.1, sngPitch)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, sngPitch)
                                                End Select
                                            Next P_i
                                        Else
                                            For P_i = 0 To P_iEnd_i
                                                ' Horizontal characters sit at the byte count of the
                                                ' text before them times the pitch. With a 2.5 mm
                                                ' pitch, factor 1 and first elements of 1 and 2
                                                ' bytes, the first three land at x 0, 2.5 and 7.5.
                                                GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, BasConst.P_SJis.GetByteCount(S_MojiS.Substring(0, P_i)) * sngPitch, 0, strFormat)
                                            Next P_i
                                        End If
                                    Case Else
                                        ' Upright vertical text measures its cell again, moves 0.8
                                        ' cell left and advances two pitches per character.
                                        ' Brackets and small kana are nudged but net the same
                                        ' step.
                                        If BolVFont = True Then
                                            '行間を自動設定
                                            SngFontYmm = GrpW.MeasureString("霞", gstring, 5000, StringFormat.GenericTypographic).Width * 1.05
                                            SngFontXmm = SngFontYmm
                                            GrpW.TranslateTransform(-1 * SngFontXmm * 0.8, 0)
                                            sngPitch = sngPitch * 2
                                            For P_i = 0 To P_iEnd_i
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                Select Case s_Moji
                                                    Case "-", "－", "ー", "ｰ", "=", "＝"
                                                        GrpW.TranslateTransform(SngFontXmm * 0.75, 0)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.75, sngPitch)
                                                    Case "(", ")", "（", "）"
                                                        GrpW.TranslateTransform(SngFontXmm * 0.8, sngPitch * -0.15)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.8, sngPitch * 1.15)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(0, sngPitch * -0.1)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, sngPitch * 1.1)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, sngPitch)
                                                End Select
                                            Next P_i
                                        Else
                                            For P_i = 0 To P_iEnd_i
                                                GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, BasConst.P_SJis.GetByteCount(S_MojiS.Substring(0, P_i)) * sngPitch, 0, strFormat)
                                            Next P_i
                                        End If
                                End Select
                            Case 1
                                Select Case Angle
                                    Case 90, 270
                                        ' SngStrWidth is half of what remains of the frame length
                                        ' (divided by the factor) after all bytes times the pitch.
                                        ' Only the horizontal path below uses it, as a shift
                                        ' before the byte-stepped characters: 40 mm, factor 1 and
                                        ' 10 bytes at 3 mm leave 10, so the shift is 5.
                                        SngStrWidth = (SngHeight / SngAutoSet - BasConst.P_SJis.GetByteCount(S_MojiS) * sngPitch) * 0.5
                                        If BolVFont = True Then
                                            If 90 = Angle Then
                                                ' Vertical far text starts two pitches short of the
                                                ' frame end, times the factor, and walks back from
                                                ' the last character.
                                                GrpW.TranslateTransform(SngGPx * SngFontXmm, (a_SizeF.Width - sngPitch * 2) * SngAutoSet)
                                            Else
                                                GrpW.TranslateTransform(SngGPx * SngFontXmm, (a_SizeF.Height - sngPitch * 2) * SngAutoSet)
                                            End If
                                            ' Going backwards, a stroke moves back by its
                                            ' SDrawSize width, a bracket by 0.2 + 1.8 = 2 pitches,
                                            ' a small kana by one cell, and any other character by
                                            ' two pitches.
                                            For P_i = P_iEnd_i To 0 Step -1
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                Select Case s_Moji
                                                    Case "-", "－", "ー", "ｰ", "～", "=", "＝"
                                                        GrpW.TranslateTransform(SngFontXmm * SngGPx * -1, 0)
                                                        If 90 = Angle Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngGPx * SngFontXmm, sizeF1.SngWidth * -1)
                                                    Case "(", ")", "（", "）"
                                                        GrpW.TranslateTransform(SngFontXmm * SngGPx * -1, sngPitch * -0.2)
                                                        If 90 = Angle Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngGPx * SngFontXmm, sngPitch * -1.8)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(0, SngFontYmm * -0.1)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, SngFontYmm * -0.9)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, -2 * sngPitch)
                                                End Select
                                            Next P_i
                                        Else
                                            GrpW.TranslateTransform(SngStrWidth, 0)
                                            For P_i = 0 To P_iEnd_i
                                                GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, BasConst.P_SJis.GetByteCount(S_MojiS.Substring(0, P_i)) * sngPitch, 0, strFormat)
                                            Next P_i
                                        End If
                                    Case Else
                                        If BolVFont = True Then
                                            ' Upright vertical far text starts two pitches short
                                            ' of the frame width times the factor, then steps back
                                            ' two pitches per character. Brackets and small kana
                                            ' are nudged but net the same two-pitch step.
                                            GrpW.TranslateTransform(SngFontXmm * -0.8, (a_SizeF.Width - sngPitch * 2) * SngAutoSet)
                                            For P_i = P_iEnd_i To 0 Step -1
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                Select Case s_Moji
                                                    Case "-", "－", "ー", "ｰ", "～", "=", "＝"
                                                        GrpW.TranslateTransform(SngFontXmm * 0.8, 0)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.8, sngPitch * -2)
                                                    Case "(", ")", "（", "）"
                                                        GrpW.TranslateTransform(SngFontXmm * 0.8, sngPitch * -0.2)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.8, sngPitch * -1.8)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(0, sngPitch * -0.3)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, sngPitch * -1.7)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, -2 * sngPitch)
                                                End Select
                                            Next P_i
                                        Else
                                            ' Upright far text starts where the last byte ends at
                                            ' the frame's right edge: 50 mm, factor 1 and 10 bytes
                                            ' at 3 mm start at 20.
                                            GrpW.TranslateTransform(SngWidth / SngAutoSet - BasConst.P_SJis.GetByteCount(S_MojiS) * sngPitch, 0)
                                            For P_i = 0 To P_iEnd_i
                                                GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, BasConst.P_SJis.GetByteCount(S_MojiS.Substring(0, P_i)) * sngPitch, 0, strFormat)
                                            Next P_i
                                        End If
                                End Select
                            Case 2
                                Select Case Angle
                                    Case 90, 270
                                        ' Centred pitch text at 90° or 270° shifts by half the
                                        ' slack left over after all bytes times the pitch.
                                        SngStrWidth = (SngHeight / SngAutoSet - BasConst.P_SJis.GetByteCount(S_MojiS) * sngPitch) * 0.5
                                        If BolVFont = True Then
                                            If 90 = Angle Then
                                                ' Vertical centring takes two pitches per UTF-16
                                                ' unit off the frame length and uses half the rest,
                                                ' times the factor, as the lead-in. Each character
                                                ' then nets two pitches down.
                                                GrpW.TranslateTransform(SngFontXmm * SngGPx, (a_SizeF.Width - sngPitch * S_MojiS.Length * 2) * 0.5 * SngAutoSet)
                                            Else
                                                GrpW.TranslateTransform(SngFontXmm * SngGPx, (a_SizeF.Height - sngPitch * S_MojiS.Length * 2) * 0.5 * SngAutoSet)
                                            End If
                                            For P_i = 0 To P_iEnd_i
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                Select Case s_Moji
                                                    Case "-", "－", "ー", "ｰ", "～", "=", "＝"
                                                        GrpW.TranslateTransform(SngFontXmm * SngGPx * -1, 0)
                                                        If 90 = Angle Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngGPx * SngFontXmm, sngPitch * 2)
                                                    Case "(", ")", "（", "）"
                                                        GrpW.TranslateTransform(SngFontXmm * SngGPx * -1, sngPitch * -0.2)
                                                        If 90 = Angle Then
                                                            GrpW.RotateTransform(Angle)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle + 180)
                                                        Else
                                                            GrpW.RotateTransform(Angle + 180)
                                                            GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight)
                                                            GrpW.RotateTransform(Angle)
                                                        End If
                                                        GrpW.TranslateTransform(SngGPx * SngFontXmm, sngPitch * 2.2)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(0, sngPitch * -0.2)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, sngPitch * 2.2)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, sngPitch * 2)
                                                End Select
                                            Next P_i
                                        Else
                                            GrpW.TranslateTransform(SngStrWidth, 0)
                                            For P_i = 0 To P_iEnd_i
                                                GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, BasConst.P_SJis.GetByteCount(S_MojiS.Substring(0, P_i)) * sngPitch, 0, strFormat)
                                            Next P_i
                                        End If
                                    Case Else
                                        ' Upright centring: the horizontal path shifts by half the
                                        ' slack of SngWidth over the factor, while the vertical
                                        ' path counts two pitches per UTF-16 unit instead of the
                                        ' byte count.
                                        SngStrWidth = (SngWidth / SngAutoSet - BasConst.P_SJis.GetByteCount(S_MojiS) * sngPitch) * 0.5
                                        If BolVFont = True Then
                                            GrpW.TranslateTransform(-1 * SngFontXmm * 0.8, (SngWidth / SngAutoSet - (S_MojiS.Length * 2) * sngPitch) * 0.5)
                                            For P_i = 0 To P_iEnd_i
                                                s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                Select Case s_Moji
                                                    Case "-", "－", "ー", "ｰ", "～", "=", "＝"
                                                        GrpW.TranslateTransform(SngFontXmm * 0.8, 0)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.8, sngPitch * 2)
                                                    Case "(", ")", "（", "）"
                                                        GrpW.TranslateTransform(SngFontXmm * 0.8, sngPitch * -0.2)
                                                        GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                        GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                        GrpW.TranslateTransform(SngFontXmm * -0.8, sngPitch * 2.2)
                                                    Case "ぁ", "ぃ", "ぅ", "ぇ", "ぉ", "っ", "ゃ", "ゅ", "ょ", "ァ", "ィ", "ゥ", "ェ", "ォ", "ッ", "ャ", "ュ", "ョ"
                                                        GrpW.TranslateTransform(0, sngPitch * -0.2)
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, sngPitch * 2.2)
                                                    Case Else
                                                        GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontXmm, s_Moji, False), 0)
                                                        GrpW.TranslateTransform(0, sngPitch * 2)
                                                End Select
                                            Next P_i
                                        Else
                                            GrpW.TranslateTransform(SngStrWidth, 0)
                                            For P_i = 0 To P_iEnd_i
                                                GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, BasConst.P_SJis.GetByteCount(S_MojiS.Substring(0, P_i)) * sngPitch, 0, strFormat)
                                            Next P_i
                                        End If
                                End Select
                            Case 3
                                ' Spread alignment ignores the pitch and jumps back into the
                                ' spread drawing above.
                                GoTo JumpKansen1
                        End Select
                    End If
                Case 2
                    '自動改行
                    Dim FStrInfo_ As StringInfo
                    Dim TmpKaigyo As Single
                    Dim HajimeStr As String
                    ' Wrapping restarts from the raw SText with affixes and no padding, so the
                    ' numeric or date formatting applied earlier is not used in this mode.
                    S_MojiS = S_HukaMoto & SText & S_HukaSaki
                    FStrInfo = New StringInfo(S_MojiS)
                    ' AUTOBEGIN is the text drawn at the head of every continuation line.
                    ' AUTOWIDTH, read below as a Single with no fallback, is the line length
                    ' limit.
                    TmpKaistr = LayoutRow(BasConst.PD_IMAGEDATA_AUTOBEGIN).ToString
                    strPitch = LayoutRow(BasConst.PD_IMAGEDATA_PICH).ToString
                    FStrInfo_ = New StringInfo(TmpKaistr)
                    P_iEnd_i = FStrInfo.LengthInTextElements - 1
                    If Nothing = strPitch Then
                        sngPitch = 0
                    Else
                        sngPitch = Single.Parse(strPitch)
                    End If
                    TmpKaigyo = DirectCast(LayoutRow(BasConst.PD_IMAGEDATA_AUTOWIDTH), Single)
                    '次行頭文字のバイト数
                    Dim ByteKaistr As Integer = BasConst.P_SJis.GetByteCount(LayoutRow(BasConst.PD_IMAGEDATA_AUTOBEGIN).ToString)
                    GrpW.ScaleTransform(SngScale, SngStrHeigth)
                    ' With no pitch, vertical faces are laid out glyph by glyph with a wrap test,
                    ' and horizontal faces are split into lines by PF_GETAUTOWIDTH_STRING.
                    If sngPitch = 0 Then
                        If BolVFont = True Then
                            Select Case Angle
                                Case 90, 270
                                    GrpW.TranslateTransform(SngFontXmm * -1.1, 0)
                                    For P_i = 0 To P_iEnd_i
                                        s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                        Select Case s_Moji
                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                ' Wrap test before each glyph: if the line's running
                                                ' length plus this glyph exceeds AUTOWIDTH, the pen
                                                ' moves one line spacing left and back by SngTuika
                                                ' to the line head. The AUTOBEGIN prefix is then
                                                ' drawn and counted, and the current glyph follows.
                                                ' With a 30 mm limit and 5 mm cells six glyphs fit,
                                                ' since 25 + 5 is not over 30; the seventh wraps.
                                                If TmpKaigyo < SngTuika + sizeF1.SngWidth Then
                                                    '改行して次行頭を印字
                                                    GrpW.TranslateTransform(-SngBreath, -SngTuika)
                                                    SngTuika = 0
                                                    ' FStrInfo_ splits the AUTOBEGIN prefix into text
                                                    ' elements. Each prefix glyph is drawn like a body
                                                    ' glyph and added to SngTuika, so the new line
                                                    ' starts partly filled.
                                                    For P_ii = 0 To FStrInfo_.LengthInTextElements - 1
                                                        s_Moji = FStrInfo_.SubstringByTextElements(P_ii, 1)
                                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                        Select Case s_Moji
                                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                                GrpW.TranslateTransform(SngFontXmm * 1.1, 0)
                                                                If 90 = Angle Then
                                                                    GrpW.RotateTransform(Angle)
                                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                    GrpW.RotateTransform(Angle + 180)
                                                                Else
                                                                    GrpW.RotateTransform(Angle + 180)
                                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                    GrpW.RotateTransform(Angle)
                                                                End If
                                                                GrpW.TranslateTransform(SngFontXmm * -1.1, sizeF1.SngWidth)
                                                                SngTuika = SngTuika + sizeF1.SngWidth
                                                            Case Else
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                                GrpW.TranslateTransform(0, SngFontYmm)
                                                                SngTuika = SngTuika + SngFontYmm
                                                        End Select
                                                    Next P_ii
                                                    ' The prefix loop reuses s_Moji and sizeF1, so the
                                                    ' current element and its size are fetched again
                                                    ' before it is drawn.
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                    sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                End If
                                                ' A rotated glyph advances by its own SDrawSize
                                                ' width; plain glyphs advance one cell.
                                                GrpW.TranslateTransform(SngFontXmm * 1.1, 0)
                                                If 90 = Angle Then
                                                    GrpW.RotateTransform(Angle)
                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                    GrpW.RotateTransform(Angle + 180)
                                                Else
                                                    GrpW.RotateTransform(Angle + 180)
                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                    GrpW.RotateTransform(Angle)
                                                End If
                                                GrpW.TranslateTransform(SngFontXmm * -1.1, sizeF1.SngWidth)
                                                SngTuika = SngTuika + sizeF1.SngWidth
                                            Case Else
                                                If TmpKaigyo < SngTuika + SngFontYmm Then
                                                    GrpW.TranslateTransform(-SngBreath, -SngTuika)
                                                    SngTuika = 0
                                                    For P_ii = 0 To FStrInfo_.LengthInTextElements - 1
                                                        s_Moji = FStrInfo_.SubstringByTextElements(P_ii, 1)
                                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                        Select Case s_Moji
                                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                                GrpW.TranslateTransform(SngFontXmm * 1.1, 0)
                                                                If 90 = Angle Then
                                                                    GrpW.RotateTransform(Angle)
                                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                    GrpW.RotateTransform(Angle + 180)
                                                                Else
                                                                    GrpW.RotateTransform(Angle + 180)
                                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                    GrpW.RotateTransform(Angle)
                                                                End If
                                                                GrpW.TranslateTransform(SngFontXmm * -1.1, sizeF1.SngWidth)
                                                                SngTuika = SngTuika + sizeF1.SngWidth
                                                            Case Else
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                                GrpW.TranslateTransform(0, SngFontYmm)
                                                                SngTuika = SngTuika + SngFontYmm
                                                        End Select
                                                    Next P_ii
                                                    ' Only s_Moji needs restoring here, because this
                                                    ' branch advances by the cell size, not by sizeF1.
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                End If
                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                GrpW.TranslateTransform(0, SngFontYmm)
                                                SngTuika = SngTuika + SngFontYmm
                                        End Select
                                    Next P_i
                                ' Upright and 180° vertical wrapping uses the quarter-turn pair
                                ' Angle ± 90·SngGPx and a 1.15-cell shift in place of the explicit
                                ' 90° and 270° rotations.
                                Case Else
                                    GrpW.TranslateTransform(SngFontXmm * -1.1, 0)
                                    For P_i = 0 To P_iEnd_i
                                        s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                        Select Case s_Moji
                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                If TmpKaigyo < SngTuika + sizeF1.SngWidth Then
                                                    GrpW.TranslateTransform(-SngBreath, -SngTuika)
                                                    SngTuika = 0
                                                    For P_ii = 0 To FStrInfo_.LengthInTextElements - 1
                                                        s_Moji = FStrInfo_.SubstringByTextElements(P_ii, 1)
                                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                        Select Case s_Moji
                                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                                GrpW.TranslateTransform(SngFontXmm * 1.15, 0)
                                                                GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                                GrpW.TranslateTransform(SngFontXmm * -1.15, sizeF1.SngWidth)
                                                                SngTuika = SngTuika + sizeF1.SngWidth
                                                            Case Else
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                                GrpW.TranslateTransform(0, SngFontYmm)
                                                                SngTuika = SngTuika + SngFontYmm
                                                        End Select
                                                    Next P_ii
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                    sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                End If
                                                GrpW.TranslateTransform(SngFontXmm * 1.15, 0)
                                                GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                GrpW.TranslateTransform(SngFontXmm * -1.15, sizeF1.SngWidth)
                                                SngTuika = SngTuika + sizeF1.SngWidth
                                            Case Else
                                                If TmpKaigyo < SngTuika + SngFontYmm Then
                                                    GrpW.TranslateTransform(-SngBreath, -SngTuika)
                                                    SngTuika = 0
                                                    For P_ii = 0 To FStrInfo_.LengthInTextElements - 1
                                                        s_Moji = FStrInfo_.SubstringByTextElements(P_ii, 1)
                                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                        Select Case s_Moji
                                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                                GrpW.TranslateTransform(SngFontXmm * 1.15, 0)
                                                                GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                                GrpW.TranslateTransform(SngFontXmm * -1.15, sizeF1.SngWidth)
                                                                SngTuika = SngTuika + sizeF1.SngWidth
                                                            Case Else
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                                GrpW.TranslateTransform(0, SngFontYmm)
                                                                SngTuika = SngTuika + SngFontYmm
                                                        End Select
                                                    Next P_ii
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                End If
                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                GrpW.TranslateTransform(0, SngFontYmm)
                                                SngTuika = SngTuika + SngFontYmm
                                        End Select
                                    Next P_i
                            End Select
                        Else
                            ' Each pass draws the leading piece returned by
                            ' PF_GETAUTOWIDTH_STRING, with CR and LF removed, then moves down one
                            ' line pitch. The rest goes on the next line behind the AUTOBEGIN
                            ' prefix. A piece no longer than that prefix is widened to one
                            ' character past it, so S_MojiS always gets shorter.
                            Do While S_MojiS <> ""
                                HajimeStr = PF_GETAUTOWIDTH_STRING(gstring, S_MojiS, TmpKaigyo, SngAutoSet, GrpW)
                                If HajimeStr.Length <= TmpKaistr.Length Then
                                    HajimeStr = S_MojiS.Substring(0, Math.Min(S_MojiS.Length, TmpKaistr.Length + 1))
                                End If
                                GrpW.DrawString(HajimeStr.Replace(vbCr, "").Replace(vbLf, ""), gstring, cBrush, 0, 0, strFormat)
                                ' Each line moves down SngBreath in local y, which the horizontal
                                ' face leaves unscaled.
                                GrpW.TranslateTransform(0, SngBreath)
                                ' Example: S_MojiS "ABCDEFG", prefix "*" and a returned piece
                                ' "ABCD" leave "*EFG" for the next line. When the piece covers the
                                ' whole string, the loop ends.
                                If S_MojiS.Length > HajimeStr.Length Then
                                    S_MojiS = TmpKaistr & S_MojiS.Substring(HajimeStr.Length)
                                Else
                                    S_MojiS = ""
                                End If
                            Loop
                        End If
                    Else
                        ' With a pitch, vertical glyphs advance two pitches each and wrap when the
                        ' running total plus two pitches passes AUTOWIDTH. At 0° and 180° the test
                        ' uses the glyph's SDrawSize width for strokes and the cell for plain
                        ' glyphs, while the advance stays two pitches.
                        If BolVFont = True Then
                            Select Case Angle
                                Case 90, 270
                                    GrpW.TranslateTransform(SngFontXmm * -1.1, 0)
                                    For P_i = 0 To P_iEnd_i
                                        s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                        Select Case s_Moji
                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                If TmpKaigyo < SngTuika + sngPitch * 2 Then
                                                    GrpW.TranslateTransform(-SngBreath, -SngTuika)
                                                    SngTuika = 0
                                                    For P_ii = 0 To FStrInfo_.LengthInTextElements - 1
                                                        s_Moji = FStrInfo_.SubstringByTextElements(P_ii, 1)
                                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                        Select Case s_Moji
                                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                                GrpW.TranslateTransform(SngFontXmm * 1.1, 0)
                                                                If 90 = Angle Then
                                                                    GrpW.RotateTransform(Angle)
                                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                    GrpW.RotateTransform(Angle + 180)
                                                                Else
                                                                    GrpW.RotateTransform(Angle + 180)
                                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                    GrpW.RotateTransform(Angle)
                                                                End If
                                                                GrpW.TranslateTransform(SngFontXmm * -1.1, sngPitch * 2)
                                                                SngTuika = SngTuika + sngPitch * 2
                                                            Case Else
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                                GrpW.TranslateTransform(0, sngPitch * 2)
                                                                SngTuika = SngTuika + sngPitch * 2
                                                        End Select
                                                    Next P_ii
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                    sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                End If
                                                GrpW.TranslateTransform(SngFontXmm * 1.1, 0)
                                                If 90 = Angle Then
                                                    GrpW.RotateTransform(Angle)
                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                    GrpW.RotateTransform(Angle + 180)
                                                Else
                                                    GrpW.RotateTransform(Angle + 180)
                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                    GrpW.RotateTransform(Angle)
                                                End If
                                                GrpW.TranslateTransform(SngFontXmm * -1.1, sngPitch * 2)
                                                SngTuika = SngTuika + sngPitch * 2
                                            Case Else
                                                If TmpKaigyo < SngTuika + sngPitch * 2 Then
                                                    GrpW.TranslateTransform(-SngBreath, -SngTuika)
                                                    SngTuika = 0
                                                    For P_ii = 0 To FStrInfo_.LengthInTextElements - 1
                                                        s_Moji = FStrInfo_.SubstringByTextElements(P_ii, 1)
                                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                        Select Case s_Moji
                                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                                GrpW.TranslateTransform(SngFontXmm * 1.1, 0)
                                                                If 90 = Angle Then
                                                                    GrpW.RotateTransform(Angle)
                                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                    GrpW.RotateTransform(Angle + 180)
                                                                Else
                                                                    GrpW.RotateTransform(Angle + 180)
                                                                    GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                    GrpW.RotateTransform(Angle)
                                                                End If
                                                                GrpW.TranslateTransform(SngFontXmm * -1.1, sngPitch * 2)
                                                                SngTuika = SngTuika + sngPitch * 2
                                                            Case Else
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                                GrpW.TranslateTransform(0, sngPitch * 2)
                                                                SngTuika = SngTuika + sngPitch * 2
                                                        End Select
                                                    Next P_ii
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                End If
                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                GrpW.TranslateTransform(0, sngPitch * 2)
                                                SngTuika = SngTuika + sngPitch * 2
                                        End Select
                                    Next P_i
                                Case Else
                                    GrpW.TranslateTransform(SngFontXmm * -1.1, 0)
                                    For P_i = 0 To P_iEnd_i
                                        s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                        Select Case s_Moji
                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                If TmpKaigyo < SngTuika + sizeF1.SngWidth Then
                                                    GrpW.TranslateTransform(-SngBreath, -SngTuika)
                                                    SngTuika = 0
                                                    For P_ii = 0 To FStrInfo_.LengthInTextElements - 1
                                                        s_Moji = FStrInfo_.SubstringByTextElements(P_ii, 1)
                                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                        Select Case s_Moji
                                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                                GrpW.TranslateTransform(SngFontXmm * 1.15, 0)
                                                                GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                                GrpW.TranslateTransform(SngFontXmm * -1.15, sngPitch * 2)
                                                                SngTuika = SngTuika + sngPitch * 2
                                                            Case Else
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                                GrpW.TranslateTransform(0, sngPitch * 2)
                                                                SngTuika = SngTuika + sngPitch * 2
                                                        End Select
                                                    Next P_ii
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                    sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                End If
                                                GrpW.TranslateTransform(SngFontXmm * 1.15, 0)
                                                GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                GrpW.TranslateTransform(SngFontXmm * -1.15, sngPitch * 2)
                                                SngTuika = SngTuika + sngPitch * 2
                                            Case Else
                                                If TmpKaigyo < SngTuika + SngFontYmm Then
                                                    GrpW.TranslateTransform(-SngBreath, -SngTuika)
                                                    SngTuika = 0
                                                    For P_ii = 0 To FStrInfo_.LengthInTextElements - 1
                                                        s_Moji = FStrInfo_.SubstringByTextElements(P_ii, 1)
                                                        sizeF1 = SDrawSize(GrpW, gstring, SngFontYmm, s_Moji, False)
                                                        Select Case s_Moji
                                                            Case "-", "－", "ー", "ｰ", "(", ")", "（", "）", "～", "=", "＝"
                                                                GrpW.TranslateTransform(SngFontXmm * 1.15, 0)
                                                                GrpW.RotateTransform(Angle + 90 * SngGPx) '９０°回転
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, 0, sizeF1.SngHeight * SngGPx)
                                                                GrpW.RotateTransform(Angle - 90 * SngGPx)
                                                                GrpW.TranslateTransform(SngFontXmm * -1.15, sngPitch * 2)
                                                                SngTuika = SngTuika + sngPitch * 2
                                                            Case Else
                                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                                GrpW.TranslateTransform(0, sngPitch * 2)
                                                                SngTuika = SngTuika + sngPitch * 2
                                                        End Select
                                                    Next P_ii
                                                    s_Moji = FStrInfo.SubstringByTextElements(P_i, 1)
                                                End If
                                                GrpW.DrawString(s_Moji, gstring, cBrush, SDrawMoveX(GrpW, gstring, SngFontpx, s_Moji, False), 0)
                                                GrpW.TranslateTransform(0, sngPitch * 2)
                                                SngTuika = SngTuika + sngPitch * 2
                                        End Select
                                    Next P_i
                            End Select
                        Else
                            ' Horizontal fixed-pitch wrapping tracks I_ByteCnt, the bytes already
                            ' on the current line, and SngTuika, the line's width in unscaled
                            ' millimetres. Both start at 0.
                            Dim I_ByteCnt As Integer = 0
                            P_iEnd_i = FStrInfo.LengthInTextElements - 1
                            For P_i = 0 To P_iEnd_i
                                SngStrWidth = BasConst.P_SJis.GetByteCount(FStrInfo.SubstringByTextElements(P_i, 1)) * sngPitch
                                SngTuika = SngTuika + SngStrWidth
                                ' On overflow the pen moves one line and the AUTOBEGIN prefix is
                                ' drawn at the line head. The byte count restarts at the prefix
                                ' bytes, and the width at the prefix plus this element. With a
                                ' pitch of 2, a limit of 20 and one-byte prefix and text, the
                                ' eleventh character reaches 22, wraps, and is drawn at byte 1
                                ' with SngTuika 4.
                                If SngTuika > TmpKaigyo Then
                                    '改行して次行頭を印字
                                    If gstring.GdiVerticalFont Then
                                        GrpW.TranslateTransform(-1 * SngBreath, 0)
                                    Else
                                        GrpW.TranslateTransform(0, SngBreath)
                                    End If
                                    GrpW.DrawString(LayoutRow(BasConst.PD_IMAGEDATA_AUTOBEGIN).ToString, gstring, cBrush, 0, 0, strFormat)
                                    I_ByteCnt = ByteKaistr
                                    SngTuika = SngStrWidth + ByteKaistr * sngPitch
                                End If
                                ' In this wrap branch sngPitch was not divided by SngAutoSet, so
                                ' the offset is divided here to undo ScaleTransform. The running
                                ' total SngTuika and the limit TmpKaigyo stay unscaled.
                                If gstring.GdiVerticalFont Then
                                    GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, 0, I_ByteCnt * sngPitch / SngAutoSet, strFormat)
                                Else
                                    GrpW.DrawString(FStrInfo.SubstringByTextElements(P_i, 1), gstring, cBrush, I_ByteCnt * sngPitch / SngAutoSet, 0, strFormat)
                                End If
                                ' The count grows by this element's bytes, so a two-byte element
                                ' moves the next one two pitches on.
                                I_ByteCnt = I_ByteCnt + BasConst.P_SJis.GetByteCount(FStrInfo.SubstringByTextElements(P_i, 1))
                            Next P_i
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' Any drawing error ends up here. The message shows Err.Description and the W_No of
            ' BasConst.PD_DATAROW_PRINT, and the method then goes on to release its objects
            ' instead of rethrowing.
            MsgBox("印刷データ生成時にメモリ不足によるエラーが発生しました。" & vbCrLf & _
                      "印刷出力をキャンセル後、システムを再起動して再度実行ください。" & vbCrLf & vbCrLf & _
                      "エラー内容:PS_PRINTSTRING:" & Err.Description & vbCrLf & _
                      "エラー発生作業連番:" & BasConst.PD_DATAROW_PRINT("W_No").ToString())
        End Try

        ' The brush, fonts and StringFormat are created for each call and released here. GrpW
        ' belongs to the caller and keeps the page unit, rendering hint and transforms set above.
        cBrush.Dispose()
        gstring.Dispose()
        gstring2.Dispose()
        strFormat.Dispose()

    End Sub

End Module
