Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one text line per data row, plus an optional header line, then closes and disposes
    ''' this progress form. The user can stop it part way through with S_CANCEL, and the rows
    ''' written up to that point stay in the file.
    ''' </summary>
    Private Sub Sretsavetext()

        Dim strFileName As String = CustomSetFileName
        ' The error log sits beside the output file, with "_Err" and a timestamp inserted before
        ' the extension, so "out.csv" becomes "out_Err<timestamp>.csv". The file name must contain
        ' a period, because LastIndexOf returns -1 otherwise and Substring then throws.
        Dim strFileNameErr As String = strFileName.Substring(0, strFileName.LastIndexOf("."c)) + "_Err" + Now.ToString("yyyyMMddhhmmss") + strFileName.Substring(strFileName.LastIndexOf("."c))

        Dim bolLine As Boolean = False
        Dim iCol As Integer

        ' Any map row with a FLine above zero means some columns come from detail lines, so the
        ' lines table has to be loaded. FLine must hold an integer, or CInt throws.
        For i As Integer = 0 To CustomDatatable.Rows.Count - 1
            If 0 < CInt(CustomDatatable.Rows(i).Item("FLine").ToString) Then
                bolLine = True
                Exit For
            End If
        Next i

        iCol = (BasConst.PD_DATATABLE_DATA.Rows.Count) - 1
        If CustomHeaderCheck = True Then
            iCol = iCol + 1
        End If

        ' The bar counts data rows 1..Count, and the loop below sets it to i + 1, so its value
        ' stays inside that range.
        Me.progressBar1.Minimum = 1
        Me.progressBar1.Maximum = BasConst.PD_DATATABLE_DATA.Rows.Count
        Me.progressBar1.Value = 1
        Me.progressBar1.Visible = True

        Dim strSource As String = ""
        Dim FieldNum As Integer = 0
        Dim strRet As String = ""
        Dim strRow As String = ""
        Dim strKugiriMoji As String = ""
        Dim strQuotation As String = """"

        Dim intCount As Integer = 0
        Dim intStartRow As Integer = 0      'マップ設定のデータ行数
        '区切り文字と引用符の設定

        strKugiriMoji = CustomKugiriMoji
        strQuotation = CustomQuotation

        Dim writefile As StreamWriter
        Dim styleEncode As System.Text.Encoding
        ' "Unicode" selects UTF-16; any other value is passed to GetEncoding as an encoding name,
        ' and an unknown name throws before the file is opened.
        Select Case CustomEncode
            Case "Unicode"
                styleEncode = System.Text.Encoding.Unicode
            Case Else
                styleEncode = System.Text.Encoding.GetEncoding(CustomEncode)
        End Select

        ' The True argument makes the writer append, so running the export twice on one file adds
        ' the rows again after the earlier output.
        writefile = New StreamWriter(strFileName, True, styleEncode)

        Using writefile
            '-------------------------------------------------------------------------------
            '	ヘッダー出力
            '-------------------------------------------------------------------------------
            If True = CustomHeaderCheck Then
                ' The header joins the FDsp display names with the separator and, unlike the data
                ' fields, does not wrap them in the quotation character.
                strRet = ""
                With CustomDatatable
                    For i As Integer = 0 To .Rows.Count - 1
                        If "" <> strRet Then
                            strRet = strRet + strKugiriMoji
                        End If
                        strRet = strRet + .Rows(i).Item("FDsp").ToString
                    Next
                End With

                Try
                    writefile.Write(strRet + vbCrLf)
                Catch ex As Exception
                    System.IO.File.AppendAllText(strFileNameErr, intCount.ToString + "行目," + Err.Description + vbCrLf, styleEncode)
                End Try

                ' After the header intCount is 1, so the first data row is logged as 2 and its
                ' number matches its line in the file; without a header, numbering starts at 1.
                intCount = intCount + 1
            End If

            '-------------------------------------------------------------------------------
            '	データ出力
            '-------------------------------------------------------------------------------

            If True = bolLine Then
                ' The menu code picks the lines table and connection. MS0401 and MS0301 read from
                ' the data database, and every other code reads DWDataLines from the work
                ' database.
                BasConst.PD_DATATABLE_LINES = New DataTable()
                Select Case BasConst.PD_SYORI.sMenuRet
                    Case "MS0401"
                        BasConst.PD_SQLWORK = "Select * From DMDataLines"
                        BasConst.PDADAPTER_LINES = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                        BasConst.PDADAPTER_LINES.Fill(BasConst.PD_DATATABLE_LINES)
                    Case "MS0301"
                        BasConst.PD_SQLWORK = "Select * From DHDataLines"
                        BasConst.PDADAPTER_LINES = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                        BasConst.PDADAPTER_LINES.Fill(BasConst.PD_DATATABLE_LINES)
                    Case Else
                        BasConst.PD_SQLWORK = "Select * From DWDataLines"
                        BasConst.PDADAPTER_LINES = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_WORK)
                        BasConst.PDADAPTER_LINES.Fill(BasConst.PD_DATATABLE_LINES)
                End Select
            End If

            Dim lineRows() As DataRow

            For i As Integer = 0 To BasConst.PD_DATATABLE_DATA.Rows.Count - 1

                ' Every 100 rows the message loop is pumped, so the progress bar repaints and a
                ' cancel click can set S_CANCEL before the next check.
                intStartRow = intStartRow + 1

                If 100 = intStartRow Then                                               'Jet対応
                    intStartRow = 0
                    Application.DoEvents()
                End If

                If S_CANCEL = True Then                ' ｜S　　中止が指示されたか？
                    Exit For                            ' ｜Y　　ループを抜ける
                End If                                  ' 

                Me.progressBar1.Value = i + 1        ' ﾌﾟﾛｸﾞﾚｽﾊﾞｰのメーター更新

                If True = bolLine Then

                    ' Only MS0401 links detail lines by D_No; every other menu code, MS0301
                    ' included, links them by W_No. The lines come back sorted by L_No, so their
                    ' array index is the line order.
                    Select Case BasConst.PD_SYORI.sMenuRet
                        Case "MS0401"
                            lineRows = BasConst.PD_DATATABLE_LINES.Select("D_No = " + BasConst.PD_DATATABLE_DATA.Rows(i).Item("D_No").ToString, "L_No")
                        Case Else
                            lineRows = BasConst.PD_DATATABLE_LINES.Select("W_No = " + BasConst.PD_DATATABLE_DATA.Rows(i).Item("W_No").ToString, "L_No")
                    End Select

                    strRow = ""
                    With CustomDatatable
                        For j As Integer = 0 To .Rows.Count - 1


                            If "" <> strRow Then
                                strRow = strRow + strKugiriMoji
                            End If


                            ' 行の位置を指定.

                            FieldNum = CInt(.Rows(j).Item("FLine").ToString) - 1
                            ' FLine 0 gives FieldNum -1, which means the field comes from the data
                            ' row itself. FLine 3 gives index 2, the third detail line in L_No
                            ' order.
                            strSource = .Rows(j).Item("FName").ToString



                            ' フィールド出力
                            If 0 > FieldNum Then
                                ' 日付 values that parse as dates are written as yyyy/MM/dd, and 日時
                                ' values as yyyy/MM/dd HH:mm:ss. Values that do not parse, and all
                                ' other types, are written as their plain string.
                                Select Case .Rows(j).Item("FType").ToString
                                    Case "日付"
                                        If IsDate(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString) Then
                                            strRow = strRow + strQuotation + Format(CDate(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString), "yyyy/MM/dd") + strQuotation
                                        Else
                                            strRow = strRow + strQuotation + BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString + strQuotation
                                        End If
                                    Case "日時"
                                        If IsDate(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString) Then
                                            strRow = strRow + strQuotation + Format(CDate(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString), "yyyy/MM/dd HH:mm:ss") + strQuotation
                                        Else
                                            strRow = strRow + strQuotation + BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString + strQuotation
                                        End If
                                    Case Else
                                        strRow = strRow + strQuotation + BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString + strQuotation
                                End Select
                            Else
                                If lineRows.Length < FieldNum + 1 Then
                                    strRow = strRow + strQuotation + strQuotation
                                Else
                                    Select Case .Rows(j).Item("FType").ToString
                                        Case "日付"
                                            If IsDate(lineRows(FieldNum).Item(strSource).ToString) Then
                                                strRow = strRow + strQuotation + Format(CDate(lineRows(FieldNum).Item(strSource).ToString), "yyyy/MM/dd") + strQuotation
                                            Else
                                                strRow = strRow + strQuotation + lineRows(FieldNum).Item(strSource).ToString + strQuotation
                                            End If
                                        Case "日時"
                                            If IsDate(lineRows(FieldNum).Item(strSource).ToString) Then
                                                strRow = strRow + strQuotation + Format(CDate(lineRows(FieldNum).Item(strSource).ToString), "yyyy/MM/dd HH:mm:ss") + strQuotation
                                            Else
                                                strRow = strRow + strQuotation + lineRows(FieldNum).Item(strSource).ToString + strQuotation
                                            End If
                                        Case Else
                                            strRow = strRow + strQuotation + lineRows(FieldNum).Item(strSource).ToString + strQuotation
                                    End Select
                                End If
                            End If
                        Next j
                    End With
                Else
                    ' With no line-mapped fields, every column comes from the data row, and this
                    ' is the only branch that zero-pads.
                    strRow = ""
                    With CustomDatatable
                        For j As Integer = 0 To .Rows.Count - 1


                            strSource = .Rows(j).Item("FName").ToString
                            If "" <> strRow Then
                                strRow = strRow + strKugiriMoji
                            End If


                            ' マップ設定に存在のないフィールド出力
                            Select Case .Rows(j).Item("FType").ToString
                                Case "日付"
                                    If IsDate(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString) Then
                                        strRow = strRow + strQuotation + Format(CDate(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString), "yyyy/MM/dd") + strQuotation
                                    Else
                                        strRow = strRow + strQuotation + BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString + strQuotation
                                    End If
                                Case "日時"
                                    If IsDate(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString) Then
                                        strRow = strRow + strQuotation + Format(CDate(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString), "yyyy/MM/dd HH:mm:ss") + strQuotation
                                    Else
                                        strRow = strRow + strQuotation + BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString + strQuotation
                                    End If
                                Case Else
                                    ' PrintNo is left-padded with zeros up to CustomZeroPad
                                    ' characters, so "42" with a width of 6 becomes "000042".
                                    ' Values already at or over the width are written unchanged.
                                    If strSource = "PrintNo" AndAlso 0 < CustomZeroPad Then

                                        If Len(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString) < CustomZeroPad Then
                                            strRow = strRow + strQuotation + StrDup(CustomZeroPad - Len(BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString), "0") + BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString + strQuotation
                                        Else
                                            strRow = strRow + strQuotation + BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString + strQuotation
                                        End If
                                    Else
                                        strRow = strRow + strQuotation + BasConst.PD_DATATABLE_DATA.Rows(i).Item(strSource).ToString + strQuotation
                                    End If
                            End Select
                        Next j
                    End With
                End If

                ' The counter is raised before the write, so a logged failure carries the line
                ' number of the row that failed.
                intCount = intCount + 1
                Try
                    writefile.Write(strRow + vbCrLf)
                Catch ex As Exception
                    System.IO.File.AppendAllText(strFileNameErr, intCount.ToString + "行目," + Err.Description + vbCrLf, styleEncode)
                End Try

            Next i
        End Using

        ' Closing the form returns control to its caller once the Using block has flushed and
        ' closed the file.
        Me.Close()

        MyBase.Dispose()
    End Sub
    ''' <summary>
    ''' Recreates the import work tables from the field map and fills the ByRef outputs the caller
    ''' uses for numbering. When the map has no line fields, bolLineTbl chooses whether a key-only
    ''' lines table is created anyway. bolLineChk must be sized above the largest FLine in the map.
    ''' </summary>
    Private Sub Sgetaddtbl(ByRef bolDNo As Boolean, ByRef intDNo As Integer, ByRef intSetDNo As Integer, ByRef iMatch As Integer, ByRef bolWNo As Boolean, ByRef intWNo As Integer, ByRef bolLine As Boolean, ByRef bolLineChk() As Boolean, ByRef bolLineTbl As Boolean)

        ' Both shared connections are opened if they are closed, because the commands below run on
        ' both of them.
        If BasConst.PD_connection_DATA.State = ConnectionState.Closed Then
            BasConst.PD_connection_DATA.Open()
        End If

        If BasConst.PD_connection_WORK.State = ConnectionState.Closed Then
            BasConst.PD_connection_WORK.Open()
        End If


        '-------------------------------------------
        '　フィールド名設定

        Dim strCreateTemp As String = Nothing                   '   【作業用】ﾜｰｸﾃｰﾌﾞﾙ作成用変数（文字列型）
        ' Column definitions are built as ", Name TYPE" pieces in the same order as the map rows
        ' with FLine 0; fields named "Skip" get no column.
        Dim iCnt As Integer
        Dim objField As DataTable

        objField = CustomDatatable
        Dim iRow As DataRow() = objField.Select("FLine=0")
        For iCnt = 0 To iRow.Length - 1
            If "Skip" <> iRow(iCnt).Item("FName").ToString Then
                strCreateTemp = strCreateTemp + ", " + iRow(iCnt).Item("FName").ToString

                Select Case iRow(iCnt).Item("FType").ToString
                    Case "数値"
                        strCreateTemp = strCreateTemp + " FLOAT NULL"
                    Case "チェック"
                        strCreateTemp = strCreateTemp + " BIT DEFAULT 0"
                    Case "日付"
                        strCreateTemp = strCreateTemp + " DATETIME NULL"
                    Case "メモ"
                        strCreateTemp = strCreateTemp + " Text NULL"
                    Case Else
                        strCreateTemp = strCreateTemp + " Nvarchar(" + iRow(iCnt).Item("FLeng").ToString + ") NULL"
                End Select
            End If

        Next iCnt
        ' Substring(1) drops the leading comma. It also requires at least one non-Skip line-0
        ' field, because otherwise the string is still Nothing and this call throws.
        strCreateTemp = strCreateTemp.Substring(1)
        ' D_No is added when missing. Because this is a substring test, a column whose name only
        ' contains "D_No" also counts as present.
        If -1 = strCreateTemp.IndexOf("D_No") Then
            strCreateTemp = strCreateTemp + ", D_No" + " INTEGER"
        End If

        Dim iTemp As Integer = objField.Rows.Count - 1
        ' When numbering is on, the D_No seed comes from SSSetting.DataNo_Count and intSetDNo is
        ' 0. Otherwise intSetDNo becomes the index of the D_No row in the full map, and it keeps
        ' the caller's value if no such row exists.
        If True = CustomDNoCheck Then
            bolDNo = True

            BasConst.PD_command_DATA.CommandText = "Select DataNo_Count From SSSetting"
            intDNo = BasConst.PD_command_DATA.ExecuteScalar()
            intSetDNo = 0
            CustomDno = intDNo
        Else
            For iCnt = 0 To iTemp
                If "D_No" = objField.Rows(iCnt).Item("FName").ToString Then
                    intSetDNo = iCnt
                    Exit For
                End If
            Next
        End If

        ' In VB string comparison an empty string equals Nothing, so an empty match field also
        ' skips the search. iMatch is the index in the full map, not among the line-0 rows.
        If Nothing <> CustomMatchField Then
            For iCnt = 0 To iTemp
                If CustomMatchField = objField.Rows(iCnt).Item("FName").ToString Then
                    iMatch = iCnt
                    Exit For
                End If
            Next
        End If

        ' These four menu codes number records by W_No, seeded from SSSetting.WorkNo_Count. MS6701
        ' numbers them by Update_No instead; other codes add neither column.
        Select Case BasConst.PD_SYORI.sMenuRet
            Case "MS0101", "MS0201", "MS0301", "MS0601"
                bolWNo = True
                BasConst.PD_command_DATA.CommandText = "Select WorkNo_Count From SSSetting"
                intWNo = BasConst.PD_command_DATA.ExecuteScalar()

                CustomWno = intWNo

                If 0 = InStr(strCreateTemp, "W_No") Then
                    strCreateTemp = strCreateTemp + ", W_No" + " INTEGER"
                End If
            Case "MS6701"
                bolWNo = True
                Try
                    ' The next Update_No is one past the current maximum. If DYData has no rows
                    ' the maximum is null, which cannot be assigned to an Integer, so the catch
                    ' falls back to 1.
                    BasConst.PD_command_DATA.CommandText = "Select Max([Update_No]) + 1 As MXNO From DYData"
                    intWNo = BasConst.PD_command_DATA.ExecuteScalar()
                Catch ex As Exception
                    intWNo = 1
                End Try
                If -1 = strCreateTemp.IndexOf("Update_No") Then
                    strCreateTemp = strCreateTemp + ",Update_No" + " INTEGER"
                End If
        End Select

        '-------------------------------------------
        '　【作業用】ﾜｰｸﾃｰﾌﾞﾙ作成

        If basOledb.PF_TABLEEXISTS("WInport", giGR, Nothing, True) Then             '既存のテーブルの確認
            '            既存のテーブルを削除する
            BasConst.PD_command_WORK.CommandText = "Drop Table WInport"
            ' Dropping the table first lets the CREATE below succeed, and it also discards any
            ' rows left from the previous import.
            BasConst.PD_command_WORK.ExecuteNonQuery()
        End If

        ' AutoNo is an identity primary key, so each inserted row is numbered in insertion order.
        BasConst.PD_command_WORK.CommandText = "CREATE TABLE WInport (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY," + strCreateTemp + ")"
        BasConst.PD_command_WORK.ExecuteNonQuery()

        ' Map rows with an FLine above zero define the detail-line table, and bolLineChk records
        ' which line numbers carry at least one non-Skip field.
        iRow = objField.Select("FLine>0")
        If 0 < iRow.Length Then
            bolLine = True

            strCreateTemp = ""
            For iCnt = 0 To iRow.Length - 1
                If "Skip" <> iRow(iCnt).Item("FName").ToString Then
                    bolLineChk(iRow(iCnt).Item("FLine")) = True
                    ' The same field mapped on several lines gets one column.
                    If Not strCreateTemp.Contains(", " & iRow(iCnt).Item("FName").ToString & " ") Then
                        strCreateTemp = strCreateTemp + ", " + iRow(iCnt).Item("FName").ToString

                        Select Case iRow(iCnt).Item("FType").ToString
                            Case "数値"
                                strCreateTemp = strCreateTemp + " FLOAT NULL"
                            Case "チェック"
                                strCreateTemp = strCreateTemp + " BIT DEFAULT 0"
                            Case "日付"
                                strCreateTemp = strCreateTemp + " DATETIME NULL"
                            Case "メモ"
                                strCreateTemp = strCreateTemp + " Text NULL"
                            Case Else
                                strCreateTemp = strCreateTemp + " Nvarchar(" + iRow(iCnt).Item("FLeng").ToString + ") NULL"
                        End Select
                    End If
                End If

            Next iCnt
            ' The key columns are appended after the mapped ones, so every detail row carries L_No
            ' and D_No and, depending on the menu code, W_No or Update_No to link it to its
            ' record.
            strCreateTemp = strCreateTemp.Substring(1)

            strCreateTemp = strCreateTemp + ",L_No" + " INTEGER"
            strCreateTemp = strCreateTemp + ",D_No" + " INTEGER"
            Select Case BasConst.PD_SYORI.sMenuRet
                Case "MS0101", "MS0201", "MS0301", "MS0601"
                    strCreateTemp = strCreateTemp + ",W_No" + " INTEGER"
                Case "MS6701"
                    strCreateTemp = strCreateTemp + ",Update_No" + " INTEGER"
            End Select

            If basOledb.PF_TABLEEXISTS("WInportLines", giGR, Nothing, True) Then             '既存のテーブルの確認
                BasConst.PD_command_WORK.CommandText = "Drop Table WInportLines"
                BasConst.PD_command_WORK.ExecuteNonQuery()
            End If

            BasConst.PD_command_WORK.CommandText = "CREATE TABLE WInportLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY," + strCreateTemp + ")"
            BasConst.PD_command_WORK.ExecuteNonQuery()
        Else
            ' With no line-mapped fields, a lines table holding only key columns is created when
            ' the caller asks for one. If it doesn't, any existing WInportLines is left as it is.
            If True = bolLineTbl Then

                strCreateTemp = "D_No" + " INTEGER"
                strCreateTemp = strCreateTemp + ",L_No" + " INTEGER"
                Select Case BasConst.PD_SYORI.sMenuRet
                    Case "MS0101", "MS0201", "MS0301", "MS0601"
                        strCreateTemp = strCreateTemp + ",W_No" + " INTEGER"
                    Case "MS6701"
                        strCreateTemp = strCreateTemp + ",Update_No" + " INTEGER"
                End Select

                If basOledb.PF_TABLEEXISTS("WInportLines", giGR, Nothing, True) Then             '既存のテーブルの確認
                    BasConst.PD_command_WORK.CommandText = "Drop Table WInportLines"
                    BasConst.PD_command_WORK.ExecuteNonQuery()
                End If

                BasConst.PD_command_WORK.CommandText = "CREATE TABLE WInportLines (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY," + strCreateTemp + ")"
                BasConst.PD_command_WORK.ExecuteNonQuery()
            End If
        End If
    End Sub


End Class
