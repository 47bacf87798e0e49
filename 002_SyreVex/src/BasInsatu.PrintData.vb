' Works out the string printed for one layout item. PF_PRINTDATAGET branches on the item's data
' type in the layout row. It takes its value from the module-level print record, the detail-line
' table, the shipper table, the memo table, the group tables passed in, or a parameterised OleDb
' query. The results include fixed text, formatted field values, file paths, and the markers
' "FileNothing", "DummySet" and "Grp", with Nothing when no value is found. The ByRef
' S_COUNTLINES, S_FILECHECK and layoutTable carry state between calls: a detail-line cursor, a
' missing-file flag and a per-row dummy counter.
Imports System.Data.OleDb

Partial Module BasInsatu

    ''' <summary>
    ''' データ名を指定して印字データを取得
    ''' </summary>
    ''' <param name="layoutRow">レイアウト行</param>
    ''' <param name="S_DATANO">データNo</param>
    ''' <param name="S_LINENO">ラインNo</param>
    ''' <param name="S_PRNRENBAN">連番</param>
    ''' <param name="S_PRNRENSTR">連番桁数</param>
    ''' <param name="S_PRINTCHECK">印字データ表示チェックVOID</param>
    ''' <param name="S_SECTION">セクション</param>
    ''' <param name="S_TABLEGROUP">印字データテーブル</param>
    ''' <param name="S_IROWGROUP">対象行</param>
    ''' <param name="S_PAGENO">現在のページNo</param>
    ''' <param name="S_COUNTLINES">明細行の折り返し起點</param>
    ''' <param name="iRowIdx">対象行Index</param>
    ''' <param name="layoutTable">レイアウトテーブル（ダミー用）</param>
    ''' <param name="S_FILECHECK">ファイル存在チェック結果</param>
    ''' <param name="INTMENSU">面付け数</param>
    ''' <param name="S_PAGES">総ページ数</param>
    ''' <returns>印字データ</returns>
    Public Function PF_PRINTDATAGET(layoutRow As DataRow, _
                                 S_DATANO As Integer, _
                                 S_LINENO As Integer, _
                                 S_PRNRENBAN As Integer, _
                                 S_PRNRENSTR As String, _
                                 S_PRINTCHECK As Boolean, _
                                 Optional S_SECTION As Integer = 0, _
                                 Optional S_TABLEGROUP() As DataTable = Nothing, _
                                 Optional S_IROWGROUP() As Integer = Nothing, _
                                 Optional S_PAGENO As Integer = 1, _
                                 Optional ByRef S_COUNTLINES As Integer = 0, _
                                 Optional iRowIdx As Integer = 0, _
                                 Optional ByRef layoutTable As DataTable = Nothing, _
                                 Optional ByRef S_FILECHECK As Boolean = True, _
                                 Optional INTMENSU As Integer = 1, _
                                 Optional S_PAGES As Integer = 1) As String

        ' Both variables are reused as Catch targets below, so each handler just overwrites them.
        ' No handler inspects the exception; every failure becomes Nothing.
        Dim ex As Exception = Nothing
        Dim ex_findImage As Exception = Nothing
        Dim F_ArrayNo As Integer = S_DATANO - 1
        Dim SLine As Integer = S_LINENO - 1
        Dim sFno As String = "F" + S_DATANO.ToString("000")

        Try
            Dim sImageFile As String = Nothing
            ' DirectCast needs the boxed value to be exactly Integer. Any other numeric type
            ' throws, and the outer Catch turns that into Nothing.
            Select Case DirectCast(layoutRow(PD_IMAGEDATA_TYPE), Integer)
                Case IMAGEDATA_TYPE.TEXT '印刷データマスター(テキスト)
                    ' A fixed-text item prints the text stored on the layout row itself, without
                    ' reading any data table.
                    Return layoutRow(PD_IMAGEDATA_TEXT).ToString
                Case IMAGEDATA_TYPE.IMAGE '印刷データマスター(イメージ)

                    ' DirectCast to Byte means the alignment column must hold a Byte value. The
                    ' three centred or middle alignments treat the field as a memo image.
                    Select Case DirectCast(layoutRow(PD_IMAGEDATA_ALIGN), Byte)
                        Case IMAGEALIGN_TYPE.IMAGE_CENTER_MIDDLE, _
                             IMAGEALIGN_TYPE.IMAGE_CENTER, _
                             IMAGEALIGN_TYPE.IMAGE_MIDDLE
                            Try

                                Dim rowsArray As DataRow()
                                ' The memo number is the first five characters of the print field,
                                ' parsed as an integer, so "00042…" matches Mem_No='42'. A field
                                ' shorter than five characters, a non-numeric prefix or no
                                ' matching memo row throws and returns Nothing.
                                rowsArray = PD_DATATABLE_MEMO.Select("Mem_No='" + _
                                                                     Int32.Parse(PD_DATAROW_PRINT(PD_FNO(S_DATANO)).ToString.Substring(0, 5)).ToString() + _
                                                                     "'")
                                sImageFile = rowsArray(0)("Mem_File").ToString
                                ' In VB, comparing a String to Nothing is also true for the empty
                                ' string, so a blank Mem_File returns Nothing as well.
                                If sImageFile = Nothing Then
                                    Return Nothing
                                Else

                                    ' A path that PF_FILEEXISTS rejects clears the ByRef
                                    ' S_FILECHECK flag and returns the "FileNothing" marker. This
                                    ' lets the caller tell a missing file apart from missing data.
                                    If Not (PF_FILEEXISTS(sImageFile)) Then
                                        S_FILECHECK = False
                                        Return "FileNothing"
                                    Else

                                        Return sImageFile
                                    End If
                                End If
                            Catch ex_findImage
                                Return Nothing
                            End Try

                        Case Else
                            ' Sections 0, 1, 7, 13 and 14 read from the current print row. The
                            ' paired sections below read from a group table row. Any other section
                            ' falls through to the final Return Nothing.
                            Select Case S_SECTION
                                Case 0, 1, 7, 13, _
                                     14
                                    Select Case S_DATANO
                                        ' Data numbers 0, 501, 999 and 511–515 are mapped to fixed
                                        ' columns instead of going through PD_FNO.
                                        Case 0
                                            '伝票番号のテキスト出力
                                            Return PD_DATAROW_PRINT(PD_DATAFIELD_DNO).ToString

                                        Case 501, 999
                                            '和締時は和締番号　それ以外は枠枚数のテキスト出力
                                            Return PD_DATAROW_PRINT(PD_DATAFIELD_WNO).ToString

                                        Case 511
                                            'ヤマト区分けNoのテキスト出力
                                            Return PD_DATAROW_PRINT("KuwakeNo").ToString

                                        Case 512
                                            '１０桁伝票Noのテキスト出力
                                            Return PD_DATAROW_PRINT("PrintNo").ToString

                                        Case 513
                                            '区切り文字のテキスト出力
                                            Return PD_DATAROW_PRINT("Kugiri").ToString

                                        Case 514
                                            'ヤマトコードのテキスト出力
                                            Return PD_DATAROW_PRINT("YamatoCode").ToString

                                        Case 515
                                            'ヤマト区分け区分のテキスト出力
                                            Return PD_DATAROW_PRINT("KuwakeKubun").ToString

                                        Case Else
                                            ' For every other data number, PD_FNO(S_DATANO)
                                            ' chooses the column to read from the current print
                                            ' row.
                                            Dim dataObj = PD_DATAROW_PRINT(PD_FNO(S_DATANO))
                                            Try
                                                ' The value is formatted by its runtime type. A
                                                ' DBNull value takes Case Else, and its ToString
                                                ' gives an empty string.
                                                Select Case dataObj.GetType().ToString()
                                                    Case "System.Boolean"

                                                        ' True prints a check mark. False matches no Return,
                                                        ' so control leaves every Select and reaches the
                                                        ' final Return Nothing.
                                                        If "True" = (dataObj.ToString()) Then Return "✔"
                                                    Case "System.DateTime"

                                                        ' The F_Type of this data number's mask row chooses
                                                        ' the format. "日付" prints date only; any other type
                                                        ' prints date and time.
                                                        If "日付" = (PD_DATATABLE_MASKALL.Rows(F_ArrayNo)("F_Type").ToString()) Then

                                                            Return DateTime.Parse(dataObj.ToString()).ToString("yyyy/MM/dd")
                                                        Else

                                                            Return DateTime.Parse(dataObj.ToString()).ToString("yyyy/MM/dd HH:mm:ss")
                                                        End If
                                                    Case Else
                                                        Return dataObj.ToString()
                                                End Select

                                            Catch ex_findImage
                                                Return Nothing
                                            End Try
                                            dataObj = Nothing

                                    End Select

                                ' Sections are paired from the outside in: 2/12 use group 0, 3/11
                                ' group 1, 4/10 group 2, 5/9 group 3, 6/8 group 4. The row index
                                ' comes from the same slot of S_IROWGROUP. For example, section 11
                                ' with data number 7 reads
                                ' S_TABLEGROUP(1).Rows(S_IROWGROUP(1))("F007").
                                Case 2, 12

                                    Try
                                        ' Missing group arrays, an out-of-range row or an absent
                                        ' column throw here, and the handler returns Nothing.
                                        Return S_TABLEGROUP(0).Rows(S_IROWGROUP(0))(sFno).ToString
                                    Catch ex_findImage
                                        Return Nothing
                                    End Try

                                Case 3, 11

                                    Try
                                        Return S_TABLEGROUP(1).Rows(S_IROWGROUP(1))(sFno).ToString
                                    Catch ex_findImage
                                        Return Nothing
                                    End Try

                                Case 4, 10

                                    Try
                                        Return S_TABLEGROUP(2).Rows(S_IROWGROUP(2))(sFno).ToString
                                    Catch ex_findImage
                                        Return Nothing
                                    End Try

                                Case 5, 9

                                    Try
                                        Return S_TABLEGROUP(3).Rows(S_IROWGROUP(3))(sFno).ToString
                                    Catch ex_findImage
                                        Return Nothing
                                    End Try

                                Case 6, 8

                                    Try
                                        Return S_TABLEGROUP(4).Rows(S_IROWGROUP(4))(sFno).ToString
                                    Catch ex_findImage
                                        Return Nothing
                                    End Try

                            End Select
                    End Select
                Case IMAGEDATA_TYPE.LINETEXT '印刷データマスター(明細テキスト)
                    ' Detail-text items need the detail table. Without it they print nothing.
                    If PD_DATALINE_PRINT Is Nothing Then Return Nothing
                    ' A positive line number reads that fixed detail row. S_LINENO 3 reads row
                    ' index 2, using the same type formatting as header fields.
                    If S_LINENO > 0 Then
                        Try
                            Dim dataLineObj = PD_DATALINE_PRINT.Rows(SLine)(PD_FNO(S_DATANO))
                            Select Case dataLineObj.GetType().ToString()
                                Case "System.Boolean"

                                    If "True" = (dataLineObj.ToString()) Then Return "✔"
                                Case "System.DateTime"

                                    If "日付" = (PD_DATATABLE_MASKALL.Rows(F_ArrayNo)("F_Type").ToString()) Then

                                        Return DateTime.Parse(dataLineObj.ToString()).ToString("yyyy/MM/dd")
                                    Else

                                        Return DateTime.Parse(dataLineObj.ToString()).ToString("yyyy/MM/dd HH:mm:ss")
                                    End If
                                Case Else
                                    Return dataLineObj.ToString()
                            End Select
                            dataLineObj = Nothing

                        Catch ex_findImage
                            Return Nothing
                        End Try
                    Else

                        ' With no line number, the code scans detail rows from the ByRef cursor
                        ' (at least 1) up to sLinesCount. It returns the first non-empty value for
                        ' this field, so repeated calls move down the detail lines.
                        For i As Integer = Math.Max(S_COUNTLINES, 1) To PD_SYSTEM_SETTING.sLinesCount

                            ' The loop stops when the cursor passes the lines per page or the row
                            ' count, or when i passes the row count.
                            If S_COUNTLINES > PD_SYSTEM_SETTING.sLinesCount Then Exit For
                            If S_COUNTLINES > PD_DATALINE_PRINT.Rows.Count Then Exit For
                            If i > PD_DATALINE_PRINT.Rows.Count Then Exit For

                            ' A String compared with Nothing is also false for the empty string,
                            ' so this branch only handles non-empty values.
                            If Nothing <> (PD_DATALINE_PRINT.Rows(i - 1)(PD_FNO(S_DATANO)).ToString()) Then

                                Dim dataLineObj = PD_DATALINE_PRINT.Rows(i - 1)(PD_FNO(S_DATANO))
                                Select Case dataLineObj.GetType().ToString()
                                    Case "System.Boolean"

                                        If "True" = (dataLineObj.ToString()) Then Return "✔"
                                    Case "System.DateTime"

                                        ' Here S_DATANO - 1 is written out. It is the same mask
                                        ' row as F_ArrayNo.
                                        If "日付" = (PD_DATATABLE_MASKALL.Rows(S_DATANO - 1)("F_Type").ToString()) Then

                                            Return DateTime.Parse(dataLineObj.ToString()).ToString("yyyy/MM/dd")
                                        Else

                                            Return DateTime.Parse(dataLineObj.ToString()).ToString("yyyy/MM/dd HH:mm:ss")
                                        End If
                                    Case Else
                                        Return dataLineObj.ToString()
                                End Select
                                dataLineObj = Nothing

                            Else

                                ' An empty field is judged by the rest of its row, ignoring the
                                ' key columns AutoNo, D_No, L_No and W_No. If any other column has
                                ' data, the row is a real line that is blank for this field, so
                                ' Nothing is returned without moving the cursor.
                                For j As Integer = 0 To PD_DATALINE_PRINT.Columns.Count - 1

                                    Select Case PD_DATALINE_PRINT.Columns(j).ColumnName
                                        Case "AutoNo", "D_No", "L_No", "W_No"
                                        Case Else
                                            If Nothing <> (PD_DATALINE_PRINT.Rows(i - 1)(j).ToString()) Then Return Nothing
                                    End Select
                                Next
                                ' A completely blank row advances the cursor, and the scan moves
                                ' on to the next i.
                                S_COUNTLINES += 1

                            End If
                        Next
                        ' Runs once after the loop ends without returning. For example, cursor 2,
                        ' sLinesCount 5, three rows, rows 2 and 3 blank: the cursor goes 2→3→4,
                        ' the third check exits at i=4, and the cursor ends at 5.
                        S_COUNTLINES += 1
                    End If

                ' Shipper items always read row 0 of PD_DATATABLE_NINUSHI. The Nothing check
                ' guards only Case Else. Cases 0 and 501/999 rely on the Catch when the table is
                ' missing.
                Case IMAGEDATA_TYPE.NINUSHI
                    Try
                        Select Case S_DATANO
                            Case 0
                                Return PD_DATATABLE_NINUSHI.Rows(0)(PD_DATAFIELD_NSDNO).ToString
                            Case 501, 999
                                Return PD_DATATABLE_NINUSHI.Rows(0)(PD_DATAFIELD_WNO).ToString
                            Case Else
                                If PD_DATATABLE_NINUSHI IsNot Nothing Then

                                    ' PD_NSFNO maps the data number to a shipper column, the
                                    ' counterpart of PD_FNO for the print row.
                                    Dim dataObj = PD_DATATABLE_NINUSHI.Rows(0)(PD_NSFNO(S_DATANO))
                                    Select Case dataObj.GetType().ToString()
                                        Case "System.Boolean"

                                            If "True" = (dataObj.ToString()) Then Return "✔"
                                        Case "System.DateTime"

                                            ' The date format still uses the shared mask row for
                                            ' this data number, F_ArrayNo.
                                            If "日付" = (PD_DATATABLE_MASKALL.Rows(F_ArrayNo)("F_Type").ToString()) Then

                                                Return DateTime.Parse(dataObj.ToString()).ToString("yyyy/MM/dd")
                                            Else

                                                Return DateTime.Parse(dataObj.ToString()).ToString("yyyy/MM/dd HH:mm:ss")
                                            End If
                                        Case Else
                                            Return dataObj.ToString()
                                    End Select
                                    dataObj = Nothing

                                End If

                        End Select
                    Catch ex_findImage
                        Return Nothing
                    End Try
                ' Unlike the image-aligned print field above, the memo number here is the data
                ' number itself.
                Case IMAGEDATA_TYPE.MEMO
                    Try
                        Dim rowsArray As DataRow()
                        rowsArray = PD_DATATABLE_MEMO.Select("Mem_No='" + _
                                                            S_DATANO.ToString() + _
                                                            "'")
                        ' CInt accepts any numeric alignment type, unlike the DirectCast to Byte
                        ' used for print-data images.
                        Select Case CInt(layoutRow(PD_IMAGEDATA_ALIGN))
                            Case IMAGEALIGN_TYPE.IMAGE_CENTER_MIDDLE, _
                                 IMAGEALIGN_TYPE.IMAGE_CENTER, _
                                 IMAGEALIGN_TYPE.IMAGE_MIDDLE
                                ' With image alignment the memo always yields a file path. If the
                                ' file is missing, the result is "FileNothing".
                                sImageFile = rowsArray(0)("Mem_File").ToString
                                If Not (PF_FILEEXISTS(sImageFile)) Then
                                    S_FILECHECK = False
                                    Return "FileNothing"
                                Else

                                    Return sImageFile
                                End If
                        End Select

                        ' For other alignments, a blank Mem_File means the memo's text is printed.
                        ' Otherwise the file path is returned after the existence check.
                        sImageFile = rowsArray(0)("Mem_File").ToString
                        If Nothing = sImageFile Then

                            Return rowsArray(0)("Mem_Text").ToString
                        Else
                            If Not (PF_FILEEXISTS(sImageFile)) Then
                                S_FILECHECK = False
                                Return "FileNothing"
                            Else
                                Return sImageFile
                            End If
                        End If
                    Catch exMemo As Exception
                        ' No matching memo row makes rowsArray(0) throw, so the item prints
                        ' nothing.
                        Return Nothing
                    End Try
                ' System items use reserved data numbers for page, sheet, database name and fixed
                ' routing fields.
                Case IMAGEDATA_TYPE.DATE
                    Select Case S_DATANO

                        Case 9
                            Return S_PAGENO.ToString()
                        Case 18
                            ' Total sheets is the page count divided by the imposition count,
                            ' rounded up. For example, 7 pages with 2 per sheet gives 3.5, printed
                            ' as "4".
                            Return Math.Ceiling(S_PAGES / INTMENSU).ToString("0")
                        Case 19
                            Return PD_SYSTEM_SETTING.sMdbName
                        Case 13
                            ' Data numbers 13–17 read fixed columns of the print row. If a column
                            ' is absent, they fall back to "000", "000000" or Nothing.
                            Try
                                Return PD_DATAROW_PRINT("KuwakeNo").ToString
                            Catch ex_findImage
                                Return "000"
                            End Try
                        Case 14
                            Try
                                Return PD_DATAROW_PRINT("PrintNo").ToString
                            Catch ex_findImage
                                Return "000000"
                            End Try
                        Case 15
                            Try
                                Return PD_DATAROW_PRINT("Kugiri").ToString
                            Catch ex_findImage
                                Return Nothing
                            End Try
                        Case 16
                            Try
                                Return PD_DATAROW_PRINT("KuwakeKubun").ToString
                            Catch ex_findImage
                                Return Nothing
                            End Try
                        Case 17
                            Try
                                Return PD_DATAROW_PRINT("YamatoCode").ToString
                            Catch ex_findImage
                                Return Nothing
                            End Try
                        Case 101
                            ' A zero serial prints nothing.
                            If S_PRNRENBAN = 0 Then Return Nothing
                            Return S_PRNRENBAN.ToString
                        Case 102
                            ' The first two characters of S_PRNRENSTR give the digit count. "05"
                            ' builds format "00000", so serial 42 prints "00042". A shorter or
                            ' non-numeric string throws and ends in Nothing.
                            Return S_PRNRENBAN.ToString(StrDup(CInt(S_PRNRENSTR.Substring(0, 2)), "0"))
                        Case 301 To 500
                            ' Numbers 301–500 are handed to PF_GETSERIALNO with the display-check
                            ' flag. Every other unreserved number goes to PF_TEISU.
                            Return PF_GETSERIALNO(S_DATANO, S_PRINTCHECK)
                        Case Else
                            Return PF_TEISU(S_DATANO)
                    End Select
                Case IMAGEDATA_TYPE.LINKTEXT
                    ' Link-text items return only the "Grp" marker. The caller resolves the actual
                    ' value.
                    Return "Grp"
                Case IMAGEDATA_TYPE.LINKFIELD
                    ' Only the last three digits select the column, so 2005 reads "S005". This
                    ' branch has no local Try, so a bad group index reaches the outer Catch.
                    S_DATANO = S_DATANO Mod 1000
                    Select Case S_SECTION
                        Case 2, 12
                            Return S_TABLEGROUP(0).Rows(S_IROWGROUP(0))("S" + S_DATANO.ToString("000")).ToString
                        Case 3, 11
                            Return S_TABLEGROUP(1).Rows(S_IROWGROUP(1))("S" + S_DATANO.ToString("000")).ToString
                        Case 4, 10
                            Return S_TABLEGROUP(2).Rows(S_IROWGROUP(2))("S" + S_DATANO.ToString("000")).ToString
                        Case 5, 9
                            Return S_TABLEGROUP(3).Rows(S_IROWGROUP(3))("S" + S_DATANO.ToString("000")).ToString
                        Case 6, 8
                            Return S_TABLEGROUP(4).Rows(S_IROWGROUP(4))("S" + S_DATANO.ToString("000")).ToString
                        Case 0, 14
                            ' Sections 0 and 14 read the first row of group table 5. Other
                            ' unlisted sections return Nothing.
                            Return S_TABLEGROUP(5).Rows(0)("S" + S_DATANO.ToString("000")).ToString
                        Case Else
                            Return Nothing
                    End Select

                Case IMAGEDATA_TYPE.BITMAPTEXT, IMAGEDATA_TYPE.BITMAP
                    ' Bitmap items print the file named on the layout row, or "FileNothing" with
                    ' S_FILECHECK cleared.
                    If PF_FILEEXISTS(layoutRow(PD_IMAGEDATA_BITMAPFILE).ToString()) Then

                        Return layoutRow(PD_IMAGEDATA_BITMAPFILE).ToString()
                    Else

                        S_FILECHECK = False
                        Return "FileNothing"
                    End If
                ' Types 21–29 look up data in an external source. Both the outside-definition
                ' table and the link table must hold rows.
                Case 21 To 29
                    If PD_DATATABLE_OUTSIDE Is Nothing Then Return Nothing

                    If PD_DATATABLE_OUTSIDE.Rows.Count = 0 Then Return Nothing
                    If PD_DATATABLE_OUTLINK Is Nothing Then Return Nothing

                    If PD_DATATABLE_OUTLINK.Rows.Count = 0 Then Return Nothing
                    ' The data number packs two values: 12034 means key field F012 of the print
                    ' row and result column F034 of the query. The last digit of the type picks
                    ' the link entry, so type 23 uses the third entry.
                    Dim GetFile As Integer = S_DATANO \ 1000
                    Dim GetNo As Integer = S_DATANO Mod 1000
                    Dim Order As Integer = DirectCast(layoutRow(PD_IMAGEDATA_TYPE), Integer) Mod 10
                    Dim GetFileName As String = PD_DATAROW_PRINT("F" + GetFile.ToString("000")).ToString()
                    If Nothing = GetFileName Then Return Nothing

                    ' The link row for the key field lists comma-separated entries. An order
                    ' beyond the list length returns Nothing.
                    Dim MyFilter As DataRow() = PD_DATATABLE_OUTLINK.Select("SetFNo='" + GetFile.ToString + "'")
                    If MyFilter.Length = 0 Then Return Nothing

                    Dim LinkStr As String = MyFilter(0)("GetOutLink").ToString()
                    If Nothing = LinkStr Then Return Nothing

                    Dim Links As String() = LinkStr.Split(","c)
                    If Order > Links.Length Then Return Nothing
                    ' Each entry skips its first two characters and parses the rest as an integer,
                    ' so leading zeros are dropped before matching OutsideNo.
                    MyFilter = PD_DATATABLE_OUTSIDE.Select("OutsideNo='" + Int32.Parse(Links(Order - 1).Substring(2)).ToString + "'")
                    If MyFilter.Length = 0 Then Return Nothing
                    Dim OutSql As String = MyFilter(0)("getLink").ToString()
                    ' A positional "?" is appended to the stored SQL. The query must therefore end
                    ' where the key value belongs. The key value is then bound as an OleDb
                    ' parameter.
                    OutSql += "?"
                    Dim SqlAdapter As OleDbDataAdapter = New OleDbDataAdapter(OutSql, PD_connection_DATA)
                    SqlAdapter.SelectCommand.Parameters.AddWithValue("?", GetFileName)
                    Dim getDataTable As New DataTable
                    ' Fill opens the connection itself when it is closed and leaves it as it found
                    ' it.
                    SqlAdapter.Fill(getDataTable)
                    If getDataTable.Rows.Count = 0 Then
                        LinkStr = Nothing
                    Else
                        ' Only the first result row is used.
                        Dim dataObj = getDataTable.Rows(0)("F" + GetNo.ToString("000"))
                        If Nothing <> (dataObj.ToString()) Then
                            Select Case dataObj.GetType().ToString()
                                Case "System.Boolean"
                                    If "True" = (dataObj.ToString()) Then
                                        LinkStr = "✔"
                                    Else
                                        LinkStr = Nothing
                                    End If

                                Case "System.DateTime"

                                    ' Dates from the external query are always printed date only,
                                    ' without the mask-table check.
                                    LinkStr = DateTime.Parse(dataObj.ToString()).ToString("yyyy/MM/dd")

                                Case Else

                                    LinkStr = dataObj.ToString()

                            End Select
                        Else
                            LinkStr = Nothing
                        End If
                        dataObj = Nothing
                    End If

                    ' The adapter and table are disposed before returning, so only the string
                    ' leaves this branch.
                    getDataTable.Dispose()
                    SqlAdapter.Dispose()

                    Return LinkStr
                Case IMAGEDATA_TYPE.DUMMY

                    ' Dummy items keep a per-row counter in the ByRef layout table. Each call
                    ' counts up, and "DummySet" is returned when the count reaches the set number.
                    If layoutTable Is Nothing Then Return Nothing

                    Dim SetNum As Integer = Integer.Parse(layoutTable.Rows(iRowIdx)(PD_IMAGEDATA_DUMMYSET).ToString())

                    Dim current As Integer = Integer.Parse(layoutTable.Rows(iRowIdx)(PD_IMAGEDATA_DUMMYCOUNT).ToString())

                    Select Case S_DATANO
                        Case 0, 501, 999
                            ' With SetNum 3 the counter goes 0→1 and 1→2, returning Nothing each
                            ' time. On the third call 3 > 3 is false, so the counter resets to 0
                            ' and "DummySet" is returned.
                            If SetNum > current + 1 Then
                                layoutTable.Rows(iRowIdx)(PD_IMAGEDATA_DUMMYCOUNT) = current + 1
                                Return Nothing
                            Else
                                layoutTable.Rows(iRowIdx)(PD_IMAGEDATA_DUMMYCOUNT) = 0

                                Return "DummySet"
                            End If
                        Case Else
                            Dim dataObj = PD_DATAROW_PRINT("F" + S_DATANO.ToString("000"))

                            ' For field-based dummies, a non-empty field resets the counter. Only
                            ' consecutive records with this field empty count towards the set.
                            If Nothing <> dataObj.ToString() Then
                                layoutTable.Rows(iRowIdx)(PD_IMAGEDATA_DUMMYCOUNT) = 0
                                Return Nothing
                            End If

                            If SetNum > current + 1 Then
                                layoutTable.Rows(iRowIdx)(PD_IMAGEDATA_DUMMYCOUNT) = current + 1
                                Return Nothing
                            Else

                                layoutTable.Rows(iRowIdx)(PD_IMAGEDATA_DUMMYCOUNT) = 0
                                Return "DummySet"
                            End If
                    End Select
            End Select
        Catch ex
            ' Any unhandled failure, such as a bad cast, a missing column or a failed query,
            ' results in Nothing.
            Return Nothing

        End Try
        ' Paths that set no value end here: False booleans, unlisted sections and exhausted
        ' detail-line scans.
        Return Nothing

    End Function
End Module
