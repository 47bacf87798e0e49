Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of the steps matters: settings row, then the cache, then a full delete and
    ''' re-insert of the format table, then RepNns, then the flags. RepNns depends on which rows
    ''' were actually inserted.
    ''' </summary>
    Private Sub SretSave()
        Dim sMsg As MsgBoxResult
        Dim iResult As Long
        Dim nSect As Single
        Dim iCnt As Integer
        Dim oFont As System.Drawing.Font
        Dim RetSelects() As DataRow = Nothing
        ' The prompt text comes from the message XML. Only a No answer cancels, and it does so
        ' before anything is written; any other result goes on to save.
        sMsg = basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run"))
        If MsgBoxResult.No = sMsg Then
            Exit Sub
        End If
        If S_LISTSETTING = True Then
            'ﾘｽﾄ設定時
            If Me.SlinesTotalCheck = False Then
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Save"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("LineTotal"))
                Exit Sub
            End If
            'PLTABLE登録
            PD_SQLWORK = "Update PLTable Set "
            ' Values are added without quotes, so each array element must already be text the
            ' database accepts as a number or boolean. Group, page and total use indexes 0 to 4
            ' for groups 1 to 5. Height indexes run 0 to 14 from AllHead to AllFoot, and the
            ' footers come in reverse group order: index 8 is Group5Foot and index 12 is
            ' Group1Foot.
            PD_SQLWORK = PD_SQLWORK + "Group1Item=" & S_LISTSECTION_GROUP(0) & ","
            PD_SQLWORK = PD_SQLWORK + "Group2Item=" & S_LISTSECTION_GROUP(1) & ","
            PD_SQLWORK = PD_SQLWORK + "Group3Item=" & S_LISTSECTION_GROUP(2) & ","
            PD_SQLWORK = PD_SQLWORK + "Group4Item=" & S_LISTSECTION_GROUP(3) & ","
            PD_SQLWORK = PD_SQLWORK + "Group5Item=" & S_LISTSECTION_GROUP(4) & ","
            PD_SQLWORK = PD_SQLWORK + "Group1Page=" & S_LISTSECTION_PAGE(0) & ","
            PD_SQLWORK = PD_SQLWORK + "Group2Page=" & S_LISTSECTION_PAGE(1) & ","
            PD_SQLWORK = PD_SQLWORK + "Group3Page=" & S_LISTSECTION_PAGE(2) & ","
            PD_SQLWORK = PD_SQLWORK + "Group4Page=" & S_LISTSECTION_PAGE(3) & ","
            PD_SQLWORK = PD_SQLWORK + "Group5Page=" & S_LISTSECTION_PAGE(4) & ","
            PD_SQLWORK = PD_SQLWORK + "TotalItem1=" & S_LISTSECTION_TOTAL(0) & ","
            PD_SQLWORK = PD_SQLWORK + "TotalItem2=" & S_LISTSECTION_TOTAL(1) & ","
            PD_SQLWORK = PD_SQLWORK + "TotalItem3=" & S_LISTSECTION_TOTAL(2) & ","
            PD_SQLWORK = PD_SQLWORK + "TotalItem4=" & S_LISTSECTION_TOTAL(3) & ","
            PD_SQLWORK = PD_SQLWORK + "TotalItem5=" & S_LISTSECTION_TOTAL(4) & ","
            PD_SQLWORK = PD_SQLWORK + "AllHead=" & S_LISTSECTION_HEIGHT(0) & ","
            PD_SQLWORK = PD_SQLWORK + "PageHead=" & S_LISTSECTION_HEIGHT(1) & ","
            PD_SQLWORK = PD_SQLWORK + "Group1Head=" & S_LISTSECTION_HEIGHT(2) & ","
            PD_SQLWORK = PD_SQLWORK + "Group2Head=" & S_LISTSECTION_HEIGHT(3) & ","
            PD_SQLWORK = PD_SQLWORK + "Group3Head=" & S_LISTSECTION_HEIGHT(4) & ","
            PD_SQLWORK = PD_SQLWORK + "Group4Head=" & S_LISTSECTION_HEIGHT(5) & ","
            PD_SQLWORK = PD_SQLWORK + "Group5Head=" & S_LISTSECTION_HEIGHT(6) & ","
            PD_SQLWORK = PD_SQLWORK + "Details=" & S_LISTSECTION_HEIGHT(7) & ","
            PD_SQLWORK = PD_SQLWORK + "Group5Foot=" & S_LISTSECTION_HEIGHT(8) & ","
            PD_SQLWORK = PD_SQLWORK + "Group4Foot=" & S_LISTSECTION_HEIGHT(9) & ","
            PD_SQLWORK = PD_SQLWORK + "Group3Foot=" & S_LISTSECTION_HEIGHT(10) & ","
            PD_SQLWORK = PD_SQLWORK + "Group2Foot=" & S_LISTSECTION_HEIGHT(11) & ","
            PD_SQLWORK = PD_SQLWORK + "Group1Foot=" & S_LISTSECTION_HEIGHT(12) & ","
            PD_SQLWORK = PD_SQLWORK + "PageFoot=" & S_LISTSECTION_HEIGHT(13) & ","
            ' The last SET item ends with a space rather than a comma, so the WHERE clause follows
            ' a valid list.
            PD_SQLWORK = PD_SQLWORK + "AllFoot=" & S_LISTSECTION_HEIGHT(14) & " "
            PD_SQLWORK = PD_SQLWORK + "Where FormNo=" & CS_FormNo
            ' Passes False as the third argument. The format-table statements further down pass
            ' True, and those run between an explicit open and close of PD_connection_DATA.
            iResult = basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            ' The cached print-menu table is refreshed only when the menu return code is neither
            ' of these two values. Within it, FormNo is compared as text, and only the first
            ' matching row is changed. If no row matches, the cache is left as it was.
            If PD_SYORI.sMenuRet <> "MS8101" And PD_SYORI.sMenuRet <> "MS8201" Then
                For iCnt = 0 To PD_DATATABLE_PRINTMENU.Rows.Count - 1
                    If CS_FormNo.ToString = PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("FormNo").ToString Then
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group1Item") = S_LISTSECTION_GROUP(0)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group2Item") = S_LISTSECTION_GROUP(1)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group3Item") = S_LISTSECTION_GROUP(2)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group4Item") = S_LISTSECTION_GROUP(3)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group5Item") = S_LISTSECTION_GROUP(4)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group1Page") = S_LISTSECTION_PAGE(0)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group2Page") = S_LISTSECTION_PAGE(1)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group3Page") = S_LISTSECTION_PAGE(2)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group4Page") = S_LISTSECTION_PAGE(3)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group5Page") = S_LISTSECTION_PAGE(4)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("TotalItem1") = S_LISTSECTION_TOTAL(0)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("TotalItem2") = S_LISTSECTION_TOTAL(1)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("TotalItem3") = S_LISTSECTION_TOTAL(2)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("TotalItem4") = S_LISTSECTION_TOTAL(3)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("TotalItem5") = S_LISTSECTION_TOTAL(4)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("AllHead") = S_LISTSECTION_HEIGHT(0)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("PageHead") = S_LISTSECTION_HEIGHT(1)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group1Head") = S_LISTSECTION_HEIGHT(2)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group2Head") = S_LISTSECTION_HEIGHT(3)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group3Head") = S_LISTSECTION_HEIGHT(4)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group4Head") = S_LISTSECTION_HEIGHT(5)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group5Head") = S_LISTSECTION_HEIGHT(6)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Details") = S_LISTSECTION_HEIGHT(7)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group5Foot") = S_LISTSECTION_HEIGHT(8)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group4Foot") = S_LISTSECTION_HEIGHT(9)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group3Foot") = S_LISTSECTION_HEIGHT(10)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group2Foot") = S_LISTSECTION_HEIGHT(11)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Group1Foot") = S_LISTSECTION_HEIGHT(12)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("PageFoot") = S_LISTSECTION_HEIGHT(13)
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("AllFoot") = S_LISTSECTION_HEIGHT(14)
                        Exit For
                    End If
                Next
            End If
        Else
            'ＰＰＴＡＢＬＥ登録
            PD_SQLWORK = "Update PPTable Set "
            ' Numeric fields are added without quotes. Text fields are quoted, with each
            ' apostrophe doubled.
            PD_SQLWORK = PD_SQLWORK + "FormPcnt=" & S_FORM_PCOUNT & ","

            PD_SQLWORK = PD_SQLWORK + "FormUpdate=" & S_FORM_UPDATE & ","
            ' In VB string comparison an empty string equals vbNullString, so both empty and
            ' Nothing store SQL Null. The cache at the matching column instead receives the
            ' field's own value.
            If S_FORM_UPDATENAME = vbNullString Then
                PD_SQLWORK = PD_SQLWORK + "UpdateName=Null,"
            Else
                PD_SQLWORK = PD_SQLWORK + "UpdateName='" & Replace(S_FORM_UPDATENAME, "'", "''") & "',"
            End If
            PD_SQLWORK = PD_SQLWORK + "Renban='" & Replace(S_FORM_RENBAN, "'", "''") & "',"
            PD_SQLWORK = PD_SQLWORK + "NextPrintNo=" & S_FORM_NEXTNO & ","
            PD_SQLWORK = PD_SQLWORK + "NextPrintCheck=" & S_FORM_NEXTCHECK.ToString & ","
            PD_SQLWORK = PD_SQLWORK + "Class='" & Replace(S_FORM_CLASS, "'", "''") & "', "
            PD_SQLWORK = PD_SQLWORK + "Required='" & Replace(S_FORM_REQUIRED, "'", "''") & "', "
            PD_SQLWORK = PD_SQLWORK + "LinkageSetting=" & S_FORM_LINKAGESETTING & ", "
            PD_SQLWORK = PD_SQLWORK + "OutputPrinter=" & S_FORM_LINKAGEPRINT & " "
            ' The leading space keeps "Where" apart from the previous value, which already ends in
            ' a space.
            PD_SQLWORK = PD_SQLWORK + " Where FormNo=" & CS_FormNo
            iResult = basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            ' The same cache rule applies as in list mode: only the first FormNo match is changed.
            If PD_SYORI.sMenuRet <> "MS8101" And PD_SYORI.sMenuRet <> "MS8201" Then
                For iCnt = 0 To PD_DATATABLE_PRINTMENU.Rows.Count - 1
                    If CS_FormNo.ToString = PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("FormNo").ToString Then
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("FormPcnt") = S_FORM_PCOUNT
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("FormUpdate") = S_FORM_UPDATE
                        ' The cache uses lower-case or mixed-case column names here. DataRow
                        ' lookup by name falls back to a case-insensitive match, so these resolve
                        ' to the same columns as the SQL names.
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("Updatename") = S_FORM_UPDATENAME
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("renban") = S_FORM_RENBAN
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("nextprintno") = S_FORM_NEXTNO
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("nextprintcheck") = S_FORM_NEXTCHECK
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("class") = S_FORM_CLASS
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("required") = S_FORM_REQUIRED
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("LinkageSetting") = S_FORM_LINKAGESETTING
                        PD_DATATABLE_PRINTMENU.Rows(iCnt).Item("OutputPrinter") = S_FORM_LINKAGEPRINT
                        Exit For
                    End If
                Next
            End If
        End If
        ' The connection stays open across the delete and every insert, and is closed after the
        ' loop.
        If PD_connection_DATA.State = ConnectionState.Closed Then
            PD_connection_DATA.Open()
        End If
        'FORMATデータクリア
        PD_SQLWORK = "Delete * From " & CS_FormatTable
        ' Every existing row of the format table is removed, so the table afterwards holds exactly
        ' the rows inserted below.
        iResult = basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, 0, True)

        '帳票設計データＤＢ格納
        Dim RepNns As Integer = 0
        Dim s As String
        Dim sValues As String

        ' Starts at 0 and latches to 1 once any inserted row has type 3. It is later written as
        ' RepNns.
        Dim ImgSaveRecord As Integer = 0
        ' The column list is built once and reused for every insert. Its order must match the
        ' order in which sValues appends values, so a new column has to be added at the same
        ' position in both.
        s = "INSERT INTO " & CS_FormatTable & vbCrLf
        s += " (ImgSect, " & vbCrLf
        s += "  ImgTop, " & vbCrLf
        s += "  ImgLeft, " & vbCrLf
        s += "  ImgHeight, " & vbCrLf
        s += "  ImgWidth, " & vbCrLf
        s += "  ImgFontName, " & vbCrLf
        s += "  ImgFontSize, " & vbCrLf
        s += "  ImgType, " & vbCrLf
        s += "  ImgDataNo, " & vbCrLf
        s += "  ImgLine, " & vbCrLf
        s += "  ImgAlign, " & vbCrLf
        s += "  ImgHenpei, " & vbCrLf 'V3.1.0.0～
        s += "  ImgKakudo, " & vbCrLf
        s += "  ImgBold, " & vbCrLf
        s += "  ImgText, " & vbCrLf
        s += "  ImgColor, " & vbCrLf
        s += "  ImgPich, " & vbCrLf
        s += "  ImgHuka, " & vbCrLf
        s += "  ImgSiki, " & vbCrLf
        s += "  ImgBarType, " & vbCrLf
        s += "  ImgBarHeight, " & vbCrLf
        s += "  ImgBarElementWidth, " & vbCrLf
        s += "  ImgBarBlackRatio, " & vbCrLf
        s += "  ImgBarWidth, " & vbCrLf
        s += "  ImgBarBarRatio, " & vbCrLf
        s += "  ImgBarCharGap, " & vbCrLf
        s += "  ImgBarRotate, " & vbCrLf
        s += "  ImgBarCheckSet, " & vbCrLf
        s += "  ImgBarMessageSet, " & vbCrLf
        s += "  ImgBarCharHeight, " & vbCrLf
        s += "  ImgBarCharWidth, " & vbCrLf
        s += "  ImgBarCode128Start, " & vbCrLf
        s += "  ImgBarItfShowBearer, " & vbCrLf
        s += "  ImgBarNw7Checksum, " & vbCrLf
        s += "  ImgBarFlatHeight, " & vbCrLf
        s += "  ImgBarStartStop, " & vbCrLf
        s += "  ImgBarYubinPoint, " & vbCrLf
        s += "  ImgBarQRModel, " & vbCrLf
        s += "  ImgBarQRVersion, " & vbCrLf
        s += "  ImgBarQRLevel, " & vbCrLf
        s += "  ImgBarQRMask, " & vbCrLf
        s += "  ImgFormat, " & vbCrLf
        s += "  ImgItalic, " & vbCrLf
        s += "  ImgUnderL, " & vbCrLf
        s += "  ImgStrike, " & vbCrLf

        s += "  ImgBmpFile, " & vbCrLf
        s += "  ImgBmpHeight, " & vbCrLf
        s += "  ImgBmpWidth, " & vbCrLf
        s += "  ImgAutoSet, " & vbCrLf
        s += "  ImgAutoWidth, " & vbCrLf
        s += "  ImgAutoLines, " & vbCrLf
        s += "  ImgAutoBegin, " & vbCrLf
        s += "  ImgGraphicType, " & vbCrLf
        s += "  ImgGraphicFill, " & vbCrLf
        s += "  ImgGraphicLine, " & vbCrLf
        s += "  ImgGraphicColor, " & vbCrLf
        s += "  ImgGraphicSlope, " & vbCrLf
        s += "  ImgLock, " & vbCrLf
        s += "  ImgZOrder, " & vbCrLf      'V3.1.0.0～
        s += "  ImgTransparent ) " & vbCrLf      'V3.1.0.0～

        ' Only rows with CtlDelete False are saved, sorted ascending by ImgZOrder, so rows are
        ' inserted in stacking order.
        RetSelects = S_DATATABLE_FORMAT.Select("CtlDelete = False", "ImgZOrder")
        For Each row As DataRow In RetSelects
            ' A row whose height or width is zero or negative is skipped. The exception is a
            ' Graphic with graphic type 0, which is skipped only when both are zero or negative.
            ' For example, such a graphic with height 0 and width 5 is kept, while a text row with
            ' width 0 is dropped.
            If CType(row(PD_IMAGEDATA_HEIGHT), Single) <= 0 OrElse CType(row(PD_IMAGEDATA_WIDTH), Single) <= 0 Then
                If CType(row(PD_IMAGEDATA_TYPE), Integer) = VP.CtlID.Graphic AndAlso CType(row(PD_IMAGEDATA_GRAPHICTYPE), Byte) = 0 Then
                    If CType(row(PD_IMAGEDATA_HEIGHT), Single) <= 0 AndAlso CType(row(PD_IMAGEDATA_WIDTH), Single) <= 0 Then
                        Continue For
                    End If
                Else
                    Continue For
                End If
            End If
            '値行作成
            sValues = "Values("
            If 0 > CType(row(PD_IMAGEDATAwCtlTop), Integer) Then
                row(PD_IMAGEDATA_TOP) = 0
            End If
            ' In list mode the section is derived from the top position rather than read from the
            ' row. In other modes the stored section and top are used as they are.
            If S_LISTSETTING = True Then
                'ﾘｽﾄ設定時
                nSect = CType(row(PD_IMAGEDATA_TOP), Single)
                ' SsetSection(nSect) is evaluated before nSect.ToString on the next line, so the
                ' top written is nSect's value after that call.
                sValues = sValues & SsetSection(nSect) & ", " & vbCrLf
                sValues = sValues & nSect.ToString & ", " & vbCrLf
            Else
                sValues = sValues & CType(row(PD_IMAGEDATA_SECTION), Integer) & ", " & vbCrLf    'セクション
                sValues = sValues & CType(row(PD_IMAGEDATA_TOP), Single) & ", " & vbCrLf  '位置上
            End If
            ' A negative left is clamped to 0 in the in-memory row too, so the edit table keeps
            ' the corrected value.
            If 0 > CType(row(PD_IMAGEDATA_LEFT), Single) Then
                row(PD_IMAGEDATA_LEFT) = 0
            End If
            sValues = sValues & CType(row(PD_IMAGEDATA_LEFT), Single) & ", " & vbCrLf  '位置左
            sValues = sValues & CType(row(PD_IMAGEDATA_HEIGHT), Single) & ", " & vbCrLf  '高さ
            sValues = sValues & CType(row(PD_IMAGEDATA_WIDTH), Single) & ", " & vbCrLf  '幅
            ' Font name, size, bold, italic, underline and strikeout all come from this Font
            ' object rather than from separate columns.
            oFont = CType(row(PD_IMAGEDATAwFont), System.Drawing.Font)
            ' A vertical GDI font is stored with an "@" prefix. A vertical font named Gothic is
            ' written as '@Gothic'.
            If oFont.GdiVerticalFont = True Then
                sValues = sValues & "'@" & oFont.Name & "', " & vbCrLf 'フォント名 
            Else
                sValues = sValues & "'" & oFont.Name & "', " & vbCrLf 'フォント名
            End If
            sValues = sValues & CStr(oFont.Size) & ", " & vbCrLf 'フォントサイズ
            sValues = sValues & CType(row(PD_IMAGEDATA_TYPE), Integer) & ", " & vbCrLf 'タイプ
            sValues = sValues & CType(row(PD_IMAGEDATA_DATANO), Integer) & ", " & vbCrLf   'データ番号
            sValues = sValues & CType(row(PD_IMAGEDATA_LINENO), Integer) & ", " & vbCrLf   '行番号
            sValues = sValues & CType(row(PD_IMAGEDATA_ALIGN), Byte) & ", " & vbCrLf  '配置
            ' This column is read by its literal name rather than through a PD_IMAGEDATA constant.
            sValues = sValues & CType(row("ImgHenpei"), Integer) & ", " & vbCrLf  '配置変倍 V3.1.0.0～
            sValues = sValues & CType(row(PD_IMAGEDATA_KAKUDO), Integer) & ", " & vbCrLf  '角度
            ' CStr of a Boolean yields True or False, which is written as an unquoted literal.
            sValues = sValues & CStr(oFont.Bold) & ", " & vbCrLf '太字
            ' The Like pattern tests for any apostrophe. Without one, Replace would change
            ' nothing, so both branches produce the same SQL text.
            If row(PD_IMAGEDATA_TEXT).ToString Like "*'*" Then
                sValues = sValues & "'" & row(PD_IMAGEDATA_TEXT).ToString.Replace("'", "''") & "', " & vbCrLf  'テキスト
            Else
                sValues = sValues & "'" & row(PD_IMAGEDATA_TEXT).ToString & "', " & vbCrLf  'テキスト
            End If
            ' The colour is stored as a signed ARGB integer. Opaque black, for example, becomes
            ' -16777216.
            sValues = sValues & CType(row(PD_IMAGEDATAwFontColor), System.Drawing.Color).ToArgb.ToString & ", " & vbCrLf 'フォント色
            sValues = sValues & CType(row(PD_IMAGEDATA_PICH), Single) & ", " & vbCrLf '文字ピッチ
            ' The begin and end strings share one column, joined by the marker "/~/". Begin "A"
            ' and end "B" are written as 'A/~/B', and anything that reads the column has to split
            ' on that marker.
            If row(PD_IMAGEDATAwStringBegin).ToString Like "*'*" OrElse row(PD_IMAGEDATAwStringEnd).ToString Like "*'*" Then
                sValues = sValues & "'" & row(PD_IMAGEDATAwStringBegin).ToString.Replace("'", "''") & "/~/" & row(PD_IMAGEDATAwStringEnd).ToString.Replace("'", "''") & "', " & vbCrLf '文字列始点
            Else
                sValues = sValues & "'" & row(PD_IMAGEDATAwStringBegin).ToString & "/~/" & row(PD_IMAGEDATAwStringEnd).ToString & "', " & vbCrLf '文字列始点

            End If
            ' The expression text is quoted with the same apostrophe doubling.
            If row(PD_IMAGEDATA_SIKI).ToString Like "*'*" Then
                sValues = sValues & "'" & row(PD_IMAGEDATA_SIKI).ToString.Replace("'", "''") & "', " & vbCrLf '式
            Else
                sValues = sValues & "'" & row(PD_IMAGEDATA_SIKI).ToString & "', " & vbCrLf '式
            End If
            'バーコード
            'ImgBarType
            sValues = sValues & CType(row("ImgBarType"), Byte) & ", " & vbCrLf 'バーコード種類
            'ImgBarHeight
            sValues = sValues & CType(row("ImgBarHeight"), Single) & ", " & vbCrLf 'バーコードの高さ
            'ImgBarElementWidth
            Try
                ' ImgBarElementWidth is first converted to Single.
                sValues = sValues & CType(row("ImgBarElementWidth"), Single) & ", " & vbCrLf 'EL.幅(MIL)
            Catch ex As Exception
                ' If the Single conversion throws, the value is retried as Integer. A failure here
                ' is not caught and ends the save partway through the inserts.
                sValues = sValues & CType(row("ImgBarElementWidth"), Integer) & ", " & vbCrLf 'EL.幅(MIL)
            End Try

            'ImgBarBlackRatio
            sValues = sValues & CType(row("ImgBarBlackRatio"), Single) & ", " & vbCrLf 'BK比率
            'ImgBarWidth
            sValues = sValues & CType(row("ImgBarWidth"), Single) & ", " & vbCrLf 'バーコードの幅(CM)
            'ImgBarBarRatio
            sValues = sValues & CType(row("ImgBarBarRatio"), Single) & ", " & vbCrLf 'バー比率（全体の高さ対比)
            'ImgBarCharGap
            sValues = sValues & CType(row("ImgBarCharGap"), Single) & ", " & vbCrLf 'キャラクタGAP(CM)
            'ImgBarRotate
            sValues = sValues & CType(row("ImgBarRotate"), Byte) & ", " & vbCrLf '図形回転
            'ImgBarCheckSet
            sValues = sValues & CType(row("ImgBarCheckSet"), Byte) & ", " & vbCrLf 'チェック文字付加
            'ImgBarMessageSet
            sValues = sValues & CType(row("ImgBarMessageSet"), Byte) & ", " & vbCrLf 'メッセージ付加
            'ImgBarCharHeight
            sValues = sValues & CType(row("ImgBarCharHeight"), Single) & ", " & vbCrLf 'キャラクタの高さ(CM)
            'ImgBarCharWidth
            sValues = sValues & CType(row("ImgBarCharWidth"), Single) & ", " & vbCrLf 'キャラクタ幅(6CHRのみ有効)(CM)
            'ImgBarCode128Start
            sValues = sValues & CType(row("ImgBarCode128Start"), Byte) & ", " & vbCrLf 'CODE128のスタート指定
            'ImgBarItfShowBearer
            sValues = sValues & CType(row("ImgBarItfShowBearer"), Byte) & ", " & vbCrLf 'ITFバー表示
            'ImgBarNw7Checksum
            sValues = sValues & CType(row("ImgBarNw7Checksum"), Byte) & ", " & vbCrLf 'NW7Cチェックサム付加 
            'ImgBarFlatHeight
            sValues = sValues & CType(row("ImgBarFlatHeight"), Byte) & ", " & vbCrLf 'マトリックス図形のフラットの高さ
            'ImgBarStartStop
            sValues = sValues & "'" & row("ImgBarStartStop").ToString.Replace("'", "''") & "', " & vbCrLf '開始終了文字
            'ImgBarYubinPoint
            sValues = sValues & CType(row("ImgBarYubinPoint"), Integer) & ", " & vbCrLf 'YUBIN 印字桁数
            'ImgBarQRModel
            sValues = sValues & CType(row("ImgBarQRModel"), Byte) & ", " & vbCrLf 'QRCODE仕様
            'ImgBarQRVersion
            sValues = sValues & CType(row("ImgBarQRVersion"), Byte) & ", " & vbCrLf 'QRCODEｻｲｽﾞ
            'ImgBarQRLevel
            sValues = sValues & CType(row("ImgBarQRLevel"), Byte) & ", " & vbCrLf 'QR誤り訂正ﾚﾍﾞﾙ
            'ImgBarQRMask
            sValues = sValues & CType(row("ImgBarQRMask"), Byte) & ", " & vbCrLf 'QRマスク
            'ImgFormat
            sValues = sValues & "'" & row("ImgFormat").ToString.Replace("'", "''") & "', " & vbCrLf '数値フォーマット
            ' These three font flags sit after ImgFormat to match the column list, not next to the
            ' bold flag.
            sValues = sValues & CStr(oFont.Italic) & ", " & vbCrLf 'ｲﾀﾘｯｸ
            sValues = sValues & CStr(oFont.Underline) & ", " & vbCrLf '下線
            sValues = sValues & CStr(oFont.Strikeout) & ", " & vbCrLf '打ち消し線 

            ' The bitmap file name is always passed through Replace, so any apostrophe is doubled.
            sValues = sValues & "'" & row(PD_IMAGEDATA_BITMAPFILE).ToString.Replace("'", "''") & "', " & vbCrLf  'ビットマップファイル名
            sValues = sValues & CType(row(PD_IMAGEDATA_BITMAPHEIGHT), Single) & ", " & vbCrLf  'ビットマップの高さ
            sValues = sValues & CType(row(PD_IMAGEDATA_BITMAPWIDTH), Single) & ", " & vbCrLf 'ビットマップの幅
            sValues = sValues & CType(row(PD_IMAGEDATA_AUTOSET), Byte) & ", " & vbCrLf '自動設定使用時の配置
            sValues = sValues & CType(row(PD_IMAGEDATA_AUTOWIDTH), Single) & ", " & vbCrLf '自動設定幅
            sValues = sValues & CType(row(PD_IMAGEDATA_AUTOLINES), Single) & ", " & vbCrLf '自動設定使用時行数
            sValues = sValues & "'" & row("ImgAutoBegin").ToString.Replace("'", "''") & "', " & vbCrLf '自動表示時開始文字列
            ' Graphic type is the same value the skip rule at the top of the loop tests for 0.
            sValues = sValues & CType(row(PD_IMAGEDATA_GRAPHICTYPE), Byte) & ", " & vbCrLf '図形種類
            'ImgFill
            sValues = sValues & CType(row("ImgGraphicFill"), Byte) & ", " & vbCrLf '図形塗りつぶし
            sValues = sValues & CType(row(PD_IMAGEDATA_GRAPHICLINE), Single) & ", " & vbCrLf  '図形線幅
            'ImgColor
            sValues = sValues & CType(row("ImgGraphicColor"), Integer) & ", " & vbCrLf    '図形色
            sValues = sValues & CType(row(PD_IMAGEDATA_GRAPHICSLOPE), Byte) & ", " & vbCrLf '斜線方向
            ' Lock and transparency are written as True or False literals.
            sValues = sValues & CType(row("ImgLock"), Boolean) & ", " & vbCrLf 'ロック
            sValues = sValues & CType(row("ImgZOrder"), Integer) & ", " & vbCrLf '重なり順     'V3.1.0.0～
            ' ImgTransparent is the last column, so its value closes the Values parenthesis
            ' instead of adding a comma.
            sValues = sValues & CType(row("ImgTransparent"), Boolean) & ") "   '透過色設定    'V3.1.0.0～

            ' Once the flag is 1 this check is bypassed, so the flag never returns to 0 within one
            ' save.
            If ImgSaveRecord = 0 Then
                If CType(row(PD_IMAGEDATA_TYPE), Integer) = 3 Then
                    ImgSaveRecord = 1
                End If
            End If

            ' One INSERT is executed per element: the shared column list s joined with this row's
            ' values.
            iResult = basOledb.PF_EXECUTENONQUERY(s & sValues, 0, True)
            RepNns += 1
        Next

        ' The connection is closed only if it is still open at this point.
        If PD_connection_DATA.State = ConnectionState.Open Then
            PD_connection_DATA.Close()
        End If

        ' RepNns goes to the same table as the first update: 1 if any inserted row had type 3,
        ' otherwise 0. Only the database is updated; the cached print-menu row does not receive
        ' RepNns.
        If S_LISTSETTING = True Then
            'ﾘｽﾄ設定時
            PD_SQLWORK = "Update PLTable Set " & _
                            " RepNns=" & ImgSaveRecord & _
                         " Where FormNo=" & CS_FormNo
            iResult = basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
        Else
            PD_SQLWORK = "Update PPTable Set " & _
                            "RepNns=" & ImgSaveRecord & _
                         " Where FormNo=" & CS_FormNo
            iResult = basOledb.PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
        End If
        ' These flags are reached only after a full save. The early exits at the prompt and the
        ' line-total check leave both unchanged.
        S_EDITCHECK = False
        CS_UpdateCheck = True
    End Sub
End Class
