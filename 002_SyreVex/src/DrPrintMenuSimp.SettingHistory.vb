' Applies a stored printer setup to the shared S_PRINTDOC, marks printed rows as processed, writes
' print history into the DHData and DHDataLines tables, and draws a single preview page.
' S_LOADPRINTERSETTING reads row 0 of S_PRINTERTABLE and either applies its raw driver bytes or
' matches its paper and source by name, then rebuilds custom paper sizes from the printable area.
' S_NAMECHECK and S_HISTORYREC both work on the shared row range S_IDXSTART to S_IDXEND, and
' PD_SYORI.sMenuRet chooses their branch. S_HISTORYREC uses PD_connection_DATA and
' PD_command_DATA, opening the connection when it is closed and closing it at the end of each
' successful branch. S_SINGLE_PRINTPREVIEW is a PrintPage handler that draws through S_PRINTPAGE
' and shows its messages after drawing.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports SyreVex.basXML
Imports SyreVex.basOledb

Partial Public Class DrPrintMenuSimp
    Inherits System.Windows.Forms.Form

    'プリンタの設定を読込テーブルの状態で設定する
    Private Sub S_LOADPRINTERSETTING(ByVal intFormNo As Integer, ByVal intSettingNo As Integer)
        ' S_NUMBERLING is reset before any exit, so it is zero on every path, including when the
        ' table is empty or the user answers Yes to the prompt below.
        S_NUMBERLING = 0
        ' Memory is placed here only when F_PROPETYSIZE accepts the stored driver bytes; on every
        ' other path it stays IntPtr.Zero.
        Dim pDevMode As IntPtr = IntPtr.Zero

        ' Each extent is the hard margin plus the printable area's offset plus its size, all in
        ' the hundredths of an inch that PageSettings reports.
        Dim dblpaperXOrg As Double = 0.0
        Dim dblpaperYOrg As Double = 0.0

        ' Only row 0 of S_PRINTERTABLE is read; an empty table leaves the printer settings
        ' untouched.
        If S_PRINTERTABLE.Rows.Count > 0 Then
            ' A DBNull DriverData gives "", which VB's = treats as equal to Nothing, so nothing is
            ' applied; a byte array's ToString is its type name, so stored bytes always take the
            ' Else branch.
            If Nothing = S_PRINTERTABLE.Rows.Item(0).Item("DriverData").ToString Then
            Else
                'プリンターの設定を行う
                Dim bufdata As Byte() =
                   CType(S_PRINTERTABLE.Rows.Item(0).Item("DriverData"), Byte())

                ' When F_PROPETYSIZE returns True, the DEVMODE bytes are applied and orientation
                ' comes from them; when it returns False, the named path below is used and it sets
                ' Landscape from S_LANDSCAPE.
                If F_PROPETYSIZE(bufdata, S_PRINTDOC.PrinterSettings.PrinterName) Then
                    ' SetHdevmode reads the DEVMODE through a global memory handle, so the managed
                    ' bytes are copied into unmanaged memory first.
                    pDevMode = Marshal.AllocHGlobal(bufdata.Length)
                    Marshal.Copy(bufdata, 0, pDevMode, bufdata.Length)
                    Try
                        S_PRINTDOC.PrinterSettings.SetHdevmode(pDevMode)
                    Catch ex As NotImplementedException
                        ' Where SetHdevmode is not implemented (Mono) no DEVMODE is ever applied, so the
                        ' named settings below are used unasked.
                        GoTo NAMEDSETTING
                    End Try

                    'プリンタ設定からサイズにかんする情報をゲットしてある
                    With S_PRINTDOC.DefaultPageSettings
                        'Long型→Double  2019/04/01
                        dblpaperXOrg = CDbl(.HardMarginX) + CDbl(.PrintableArea.X)
                        ' Example: HardMarginX 25, PrintableArea.X 25 and Width 800 give 850,
                        ' which CInt passes to PaperSize as the width.
                        dblpaperXOrg = dblpaperXOrg + CDbl(.PrintableArea.Width)

                        dblpaperYOrg = CDbl(.HardMarginY) + CDbl(.PrintableArea.Y)
                        dblpaperYOrg = dblpaperYOrg + CDbl(.PrintableArea.Height)

                        ' Only these three cases replace the paper: RawKind 256, RawKind 257 with
                        ' Custom kind, or any other Custom kind. Each gets a size built from the
                        ' computed extents, and every other paper is kept as the driver gave it.
                        If .PaperSize.RawKind = 256 Then
                            .PaperSize =
                                 New PaperSize("架空ユーザー", CInt(dblpaperXOrg), CInt(dblpaperYOrg)) With {
                                    .RawKind = 256
                                }
                        Else
                            ' RawKind 257 is kept only when the kind is also Custom; a non-Custom
                            ' 257 paper is left unchanged.
                            If .PaperSize.RawKind = 257 AndAlso .PaperSize.Kind = PaperKind.Custom Then
                                .PaperSize =
                                     New PaperSize(.PaperSize.PaperName, CInt(dblpaperXOrg), CInt(dblpaperYOrg)) With {
                                        .RawKind = 257
                                    }
                            Else
                                ' A Custom paper whose RawKind is neither 256 nor 257 is rebuilt
                                ' with RawKind 258 and keeps its own name.
                                If .PaperSize.Kind = PaperKind.Custom Then
                                    .PaperSize =
                                         New PaperSize(.PaperSize.PaperName, CInt(dblpaperXOrg), CInt(dblpaperYOrg)) With {
                                            .RawKind = 258
                                        }
                                End If
                            End If
                        End If
                    End With
                Else
                    'レコードが異なったら
                    If S_MSGPROPETY <> CShort(S_PRINTERTABLE.Rows.Item(0).Item("PFormNo")) Then
                        ' S_MSGPROPETY holds the last PFormNo that was prompted, so the message
                        ' appears once per form number and not on every load. Yes calls
                        ' S_RET_PRINTER and leaves; any other answer goes on to the named
                        ' settings.
                        S_MSGPROPETY = CShort(S_PRINTERTABLE.Rows.Item(0).Item("PFormNo"))
                        If MsgBoxResult.Yes =
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form",
                                          "MsgBox" & PF_XMLSTRING_INDEX("PropetySize"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then

                            S_RET_PRINTER()
                            Exit Sub
                        End If
                    End If

NAMEDSETTING:
                    ' From here, settings are matched by name against what the current printer
                    ' reports, not applied from raw bytes.
                    Dim transName As String = S_PRINTERTABLE.Rows.Item(0).Item("papername").ToString

                    ' If no paper name matches, the stored size in millimetres (PaperWidht/
                    ' PaperHeight) is used. If no source name matches, the current source stays.
                    S_PRINTDOC.DefaultPageSettings.PaperSize = New PaperSize(transName, CInt(S_PRINTERTABLE.Rows.Item(0).Item("PaperWidht") / 0.254F), CInt(S_PRINTERTABLE.Rows.Item(0).Item("PaperHeight") / 0.254F))
                    ' The first printer size with the same name replaces the size built from
                    ' millimetres, so the driver's own PaperSize object and kind are used.
                    For Each setPaperItem As PaperSize In S_PRINTDOC.PrinterSettings.PaperSizes
                        If setPaperItem.PaperName = transName Then
                            S_PRINTDOC.DefaultPageSettings.PaperSize = setPaperItem
                            Exit For
                        End If
                    Next
                    ' transName is reused for the tray name; it has no link to the paper name
                    ' matched above.
                    transName = S_PRINTERTABLE.Rows.Item(0).Item("sourcename").ToString

                    For Each setPaperItem As PaperSource In S_PRINTDOC.PrinterSettings.PaperSources
                        If setPaperItem.SourceName = transName Then
                            S_PRINTDOC.DefaultPageSettings.PaperSource = setPaperItem
                            Exit For
                        End If
                    Next
                    ' Orientation is set before the extents are read below, so they are measured
                    ' with this orientation in effect.
                    S_PRINTDOC.DefaultPageSettings.Landscape = S_LANDSCAPE

                    'プリンタ設定からサイズにかんする情報をゲットしてある
                    With S_PRINTDOC.DefaultPageSettings
                        'Long型→Double  2019/04/01
                        dblpaperXOrg = CDbl(.HardMarginX) + CDbl(.PrintableArea.X)
                        ' The same formula as on the driver-data path, now applied to the size and
                        ' tray that were matched by name.
                        dblpaperXOrg = dblpaperXOrg + CDbl(.PrintableArea.Width)

                        dblpaperYOrg = CDbl(.HardMarginY) + CDbl(.PrintableArea.Y)
                        dblpaperYOrg = dblpaperYOrg + CDbl(.PrintableArea.Height)

                        ' The same choice between 256, 257 and other Custom sizes as above, with
                        ' one added check in the last case.
                        If .PaperSize.RawKind = 256 Then
                            .PaperSize =
                                 New PaperSize("架空ユーザー", CInt(dblpaperXOrg), CInt(dblpaperYOrg)) With {
                                    .RawKind = 256
                                }
                        Else
                            If .PaperSize.RawKind = 257 AndAlso .PaperSize.Kind = PaperKind.Custom Then
                                .PaperSize =
                                     New PaperSize(.PaperSize.PaperName, CInt(dblpaperXOrg), CInt(dblpaperYOrg)) With {
                                        .RawKind = 257
                                    }
                            Else
                                ' A printer that reports no printable area (CUPS under Mono lists
                                ' its sizes as Custom with an empty area) keeps the size chosen
                                ' above instead of a 0 x 0 paper.
                                If .PaperSize.Kind = PaperKind.Custom AndAlso 0 < .PrintableArea.Width Then
                                    .PaperSize =
                                         New PaperSize(.PaperSize.PaperName, CInt(dblpaperXOrg), CInt(dblpaperYOrg)) With {
                                            .RawKind = 258
                                        }
                                End If
                            End If
                        End If
                    End With
                End If
            End If

        Else
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Marks rows as handled. For menu "MS0601" it writes the PrintCheck text into the matching
    ''' rows of PD_DATATABLE_LIST. For other menus it puts the Processed text in front of the
    ''' layout-name column of the reserve rows in the shared range and saves them. Any exception
    ''' ends the method without a message.
    ''' </summary>
    Private Sub S_NAMECHECK()
        Dim strTemp As String
        Dim strText As String
        ' The layout name is used as a column name below, so a Nothing or empty name (VB's =
        ' treats both alike) stops before any lookup.
        If PD_SYSTEM_SETTING.sPrintLayoutName = Nothing Then Exit Sub
        strTemp = PD_SYSTEM_SETTING.sPrintLayoutName
        ' This Processed text is used only by the Case Else branch; "MS0601" replaces it with the
        ' PrintCheck text.
        strText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("Processed"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        Try
            Select Case PD_SYORI.sMenuRet
                Case "MS0601"
                    If PD_DATATABLE_LIST Is Nothing Then Exit Sub
                    If PD_DATATABLE_LIST.Rows.Count = 0 Then Exit Sub
                    strText = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("PrintCheckText"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                    ' An empty customIndexPrint means no subset was chosen, so every list row is
                    ' checked; otherwise only the row indices it lists are checked.
                    If customIndexPrint.Length = 0 Then
                        For i As Integer = 0 To PD_DATATABLE_LIST.Rows.Count - 1
                            ' A row is marked only when its layout-name column matches the form
                            ' name shown in textFormName.
                            If textFormName.Text = PD_DATATABLE_LIST.Rows(i).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString Then
                                PD_DATATABLE_LIST.Rows(i).Item("PrintCheck") = strText
                            End If
                        Next
                    Else
                        For i As Integer = 0 To customIndexPrint.Length - 1
                            If textFormName.Text = PD_DATATABLE_LIST.Rows(customIndexPrint(i)).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString Then
                                PD_DATATABLE_LIST.Rows(customIndexPrint(i)).Item("PrintCheck") = strText
                            End If
                        Next
                    End If

                    PD_DATATABLE_LIST.Rows(0).EndEdit()
                Case Else
                    If PD_DATATABLE_RESERVE Is Nothing Then Exit Sub
                    If PD_DATATABLE_RESERVE.Rows.Count = 0 Then Exit Sub

                    ' The text is put in front of the current value, so a second call over the
                    ' same range adds it a second time.
                    For i As Integer = S_IDXSTART To S_IDXEND
                        PD_DATATABLE_RESERVE.Rows(i).Item(strTemp) =
                         strText & PD_DATATABLE_RESERVE.Rows(i).Item(strTemp).ToString
                    Next
                    PD_DATATABLE_RESERVE.Rows(0).EndEdit()

                    ' The command builder has to exist when Update runs so the adapter can build
                    ' UPDATE statements from its select command; it is disposed only after Update.
                    Dim updateCmd As OleDbCommandBuilder =
                    New OleDbCommandBuilder(PDADAPTER_RESERVE)
                    PDADAPTER_RESERVE.Update(PD_DATATABLE_RESERVE)
                    updateCmd.Dispose()
            End Select

        Catch ex As Exception
        End Try
    End Sub
    '印刷履歴を作成する
    Private Sub S_HISTORYREC(ByVal sRecString As String, ByVal sRecField As String)
        ' Copies the printed rows into the history tables DHData and DHDataLines. Menu "MS0201"
        ' does this with set-based Jet SQL against the attached work database. Other menus go row
        ' by row through a DataTable, and the sRecField column gets sRecString. Any failure shows
        ' one ErrHistoryRec message.
        Dim nWNO As Int32
        Dim strNO As String = ""
        Dim strLineTableName As String = ""
        Dim strMaskLineName As String = ""
        Dim strDBLTable As String = Nothing
        Dim strDBLField As String = Nothing

        Dim strWNO As String

        ' Line tables are handled only when DRDataLines exists; sReserve then picks the reserve or
        ' work line table.
        Dim bolDBL As Boolean = PF_TABLEEXISTS("DRDataLines", 1, Nothing, False)

        If bolDBL Then               '２行ヘッダー存在している?
            If PD_SYORI.sReserve Then
                strLineTableName = "DRDataLines"
            Else
                strLineTableName = "DWDataLines"
            End If
        End If

        ' For "MS0601", sLinesCheck alone decides: it turns line handling on with DSDataLines or
        ' off, whatever the check above found.
        Select Case PD_SYORI.sMenuRet
            Case "MS0601"
                If PD_SYSTEM_SETTING.sLinesCheck Then                  'リストか?
                    strLineTableName = "DSDataLines"
                    bolDBL = True
                Else
                    bolDBL = False
                End If
        End Select

        Try
            ' The order matters: existing heads are updated, lines are updated and inserted, and
            ' only then are new heads inserted. The line insert picks W_No values that have no
            ' DHData head yet, so after the head insert none would match.
            If "MS0201" = PD_SYORI.sMenuRet Then
                strWNO = Nothing
                If S_ARRYID Is Nothing Then
                    ' S_ARRYID, when set, lists chosen row indices in place of the contiguous
                    ' range; either way the result has the form ",12,15".
                    For i As Integer = S_IDXSTART To S_IDXEND
                        strWNO &= "," & PD_DATATABLE_PRINT.Rows.Item(i).Item("W_No").ToString
                    Next
                Else
                    For i As Integer = 0 To S_ARRYID.Length - 1
                        strWNO &= "," & PD_DATATABLE_PRINT.Rows.Item(S_ARRYID(i)).Item("W_No").ToString
                    Next
                End If
                ' Drops the leading comma, so ",12,15" becomes "12,15". With an empty range strWNO
                ' stays Nothing, Substring throws, and the Catch shows the ErrHistoryRec message.
                strWNO = strWNO.Substring(1)

                'データテーブル更新処理
                If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                ' The bracketed "[folder_work.mdb].[DWData]" is Jet syntax that reads a table from
                ' another database file through this connection.
                PD_SQLWORK = "UPDATE DHData INNER JOIN [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWData] ON [DHData].[W_No] = " & "[DWData].[W_No] SET DHData.Print_Date = Now(), DHData.D_No = [DWData].[D_No]"
                For intI As Integer = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                    ' Field names are "F" plus F_No with three digits; for example, F_No 7 gives
                    ' F007.
                    strNO = "F" & CInt(PD_DATATABLE_MASKBAS.Rows(intI).Item("F_No")).ToString("000")
                    PD_SQLWORK &= ", DHData." & strNO & " = [DWData].[" & strNO & "]"
                Next
                If strWNO <> Nothing Then
                    PD_SQLWORK &= " Where DWData.W_No In (" & strWNO & ")"
                End If

                'SQLを実行する
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()

                If bolDBL Then           '２行ヘッダー存在している?

                    ' Line rows are matched on both L_No and W_No, so each line updates only its
                    ' own counterpart.
                    PD_SQLWORK = "UPDATE DHDataLines INNER JOIN [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWDataLines] ON " & "(DHDataLines.L_No = DWDataLines.L_No) AND " & "(DHDataLines.W_No = DWDataLines.W_No) SET "
                    For i As Integer = 0 To PD_DATATABLE_MASKDBL.Rows.Count - 1
                        ' The list starts right after SET, so a comma goes only between items.
                        If i <> 0 Then
                            PD_SQLWORK &= ", "
                        End If
                        strNO = "F" & CInt(PD_DATATABLE_MASKDBL.Rows(i).Item("F_No")).ToString("000")
                        PD_SQLWORK &= "DHDataLines." & strNO & " = [DWDataLines].[" & strNO & "]"
                    Next
                    If strWNO <> Nothing Then
                        PD_SQLWORK &= " Where DWDataLines.W_No In (" & strWNO & ")"
                    End If

                    'SQLを実行する
                    PD_command_DATA.CommandText = PD_SQLWORK
                    PD_command_DATA.ExecuteNonQuery()
                    ' Lines are inserted only for heads missing from DHData: the left join leaves
                    ' DHData.AutoNo null for them.
                    PD_SQLWORK = "INSERT INTO DHDataLines ( W_No, D_No, L_No"

                    For intI As Integer = 0 To PD_DATATABLE_MASKDBL.Rows.Count - 1

                        strNO = "F" & CInt(PD_DATATABLE_MASKDBL.Rows(intI).Item("F_No")).ToString("000")
                        PD_SQLWORK &= ", " & strNO

                    Next
                    PD_SQLWORK &= " ) Select DWDataLines.W_No, "

                    PD_SQLWORK &= "DWDataLines.D_No, DWDataLines.L_No"

                    For i As Integer = 0 To PD_DATATABLE_MASKDBL.Rows.Count - 1
                        strNO = "F" & CInt(PD_DATATABLE_MASKDBL.Rows(i).Item("F_No")).ToString("000")
                        PD_SQLWORK &= ", DWDataLines." & strNO
                    Next

                    PD_SQLWORK &= " From ([" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWData] "
                    PD_SQLWORK &= "Left Join DHData On DWData.W_No = DHData.W_No) "
                    PD_SQLWORK &= "Inner Join [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWDataLines] On DWData.W_No = DWDataLines.W_No "
                    PD_SQLWORK &= "Where DHData.AutoNo Is Null "
                    If strWNO <> Nothing Then
                        PD_SQLWORK &= "And (DWData.W_No In (" & strWNO & ")) "
                    End If
                    PD_SQLWORK &= "Order By DWDataLines.W_No,DWDataLines.L_No"

                    'SQLを実行する
                    PD_command_DATA.CommandText = PD_SQLWORK
                    PD_command_DATA.ExecuteNonQuery()
                End If

                ' The right join with AutoNo Is Null keeps only work rows with no DHData head, so
                ' heads updated above are not inserted again.
                PD_SQLWORK = "INSERT INTO DHData ( Print_Date, W_No, D_No"
                For i As Integer = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                    strNO = "F" & CInt(PD_DATATABLE_MASKBAS.Rows(i).Item("F_No")).ToString("000")
                    PD_SQLWORK &= ", " & strNO
                Next
                PD_SQLWORK &= " ) Select Now() As Print_Date, DWData.W_No, DWData.D_No"
                For i As Integer = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                    strNO = "F" & CInt(PD_DATATABLE_MASKBAS.Rows(i).Item("F_No")).ToString("000")
                    PD_SQLWORK &= ", DWData." & strNO
                Next
                PD_SQLWORK &= " FROM DHData RIGHT JOIN [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[DWData] ON DHData.W_No = DWData.W_No WHERE DHData.AutoNo  Is Null "
                If strWNO <> Nothing Then
                    PD_SQLWORK &= " And (DWData.W_No In (" & strWNO & ")) "
                End If
                PD_SQLWORK &= "Order By DWData.W_No"
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()

                If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()

            Else
                'データのアタッチ
                Dim oleda As New OleDbDataAdapter
                Dim olecm As New OleDbCommandBuilder
                Dim tbl As New DataTable
                Dim row As DataRow = Nothing
                Dim myCaptions(PD_DATATABLE_PRINT.Columns.Count - 1) As String
                ' A one-element array marks "not yet filled"; it is replaced from the first
                ' fetched table at the check below.
                Dim curCaptions(0) As String
                Dim curIndex As Integer = -1
                Dim useIndex As Integer = -1
                ' intNextStop is the next row index at which a fresh block of DHData is fetched.
                Dim intNextStop As Integer = S_IDXSTART
                For i As Integer = 0 To PD_DATATABLE_PRINT.Columns.Count - 1
                    myCaptions(i) = PD_DATATABLE_PRINT.Columns.Item(i).ColumnName
                Next

                'DHDataのデータテーブルを一括作成

                Dim tblRead As DataTable = PD_DATATABLE_PRINT
                If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                For i As Integer = S_IDXSTART To S_IDXEND

                    nWNO = CInt(tblRead.Rows.Item(i).Item("W_No"))
                    ' Each fetch covers indices i to i + 100, capped at S_IDXEND. With S_IDXSTART
                    ' = 0, the first query covers rows 0 to 100, and the next, at i = 100, covers
                    ' rows 100 to 200.
                    If i = intNextStop Then
                        intNextStop += 100
                        strWNO = Nothing
                        For intcnt As Integer = i To intNextStop
                            If (intcnt > S_IDXEND) Then Exit For
                            strWNO &= "," & tblRead.Rows.Item(intcnt).Item("W_No").ToString
                        Next

                        PD_SQLWORK = "Select * From DHData Where W_No In (" & strWNO.Substring(1) & ")"

                        oleda = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        olecm = New OleDbCommandBuilder(oleda)
                        tbl = New DataTable

                        ' Fill takes the columns from the select, so tbl has the DHData columns
                        ' even when no rows match.
                        oleda.Fill(tbl)
                    End If

                    ' Column names are taken once, from the first block, and later rows are mapped
                    ' by these positions.
                    If curCaptions.Length = 1 Then
                        ReDim curCaptions(tbl.Columns.Count - 1)
                        For onColumn As Integer = 0 To tbl.Columns.Count - 1
                            curCaptions(onColumn) = tbl.Columns(onColumn).ColumnName
                        Next
                    End If

                    ' The row is found by comparing W_No as text, because the fetched value and
                    ' nWNO may differ in type.
                    curIndex = Array.IndexOf(curCaptions, "W_No")
                    useIndex = -1
                    If tbl.Rows.Count > 0 Then
                        For intJ As Integer = 0 To tbl.Rows.Count - 1
                            If tbl.Rows(intJ).Item(curIndex).ToString = nWNO.ToString Then
                                useIndex = intJ
                                Exit For
                            End If
                        Next
                    End If

                    ' For an existing head, each print column except the listed key and status
                    ' columns is copied by name. DHData must have each one, or the assignment
                    ' throws into the Catch.
                    If -1 < useIndex Then

                        tbl.Rows(useIndex).BeginEdit()
                        For j As Integer = 0 To tblRead.Columns.Count - 1
                            Dim strTemp As String = tblRead.Columns(j).ColumnName

                            If strTemp = "AutoNo" OrElse strTemp = "Kugiri" OrElse strTemp = "KuwakeNo" OrElse strTemp = "PrintNo" OrElse strTemp = "PrintCheck" Then
                                Continue For
                            End If

                            If strTemp = sRecField Then
                                tbl.Rows(useIndex).Item(sRecField) = sRecString
                            ElseIf strTemp = "Print_Date" Then
                                ' On updates Print_Date is written as "yyyy/MM/dd" text, while new
                                ' rows below get the full DateTime from Now.
                                tbl.Rows(useIndex).Item("Print_Date") =
                                     Now.ToString("yyyy/MM/dd")
                            Else
                                tbl.Rows(useIndex).Item(tblRead.Columns(j).ColumnName) =
                                     tblRead.Rows(i).Item(j)
                            End If
                        Next
                        tbl.Rows(useIndex).EndEdit()
                    Else
                        row = tbl.NewRow
                        For j As Integer = 0 To myCaptions.Length - 1
                            Dim strTemp As String = myCaptions(j)
                            ' PrintCheck is not skipped here, but it is copied only when DHData
                            ' has a column of that name (curIndex > -1).
                            If strTemp = "AutoNo" OrElse strTemp = "Kugiri" OrElse strTemp = "KuwakeNo" OrElse strTemp = "PrintNo" Then
                                Continue For
                            End If

                            If strTemp = sRecField Then
                                row.Item(sRecField) = sRecString
                            ElseIf strTemp = "Print_Date" Then
                                row.Item("Print_Date") = Now
                            Else
                                curIndex = Array.IndexOf(curCaptions, myCaptions(j))
                                If curIndex > -1 Then row.Item(curIndex) = tblRead.Rows(i).Item(j)
                            End If
                        Next
                        tbl.Rows.Add(row)
                    End If
                    ' Update runs on every row, so each change is saved before the next fetch
                    ' replaces tbl.
                    oleda.Update(tbl)

                    If bolDBL Then               '２行ヘッダー存在している?
                        ' A head found in DHData means its lines already exist and are updated; a
                        ' new head gets its lines inserted.
                        If -1 < useIndex Then          'head
                            strMaskLineName = PD_MASKLIST_LINE
                            strDBLField = ""
                            ' Turns the comma list in PD_MASKLIST_LINE into SET pairs; for
                            ' example, "F001,F002" gives DHDataLines.F001 =
                            ' [table].[F001],DHDataLines.F002 = [table].[F002].
                            While strMaskLineName <> ""
                                If "" <> strDBLField Then
                                    strDBLField &= ","
                                End If
                                If Not strMaskLineName.Contains(",") Then
                                    strDBLTable = strMaskLineName
                                    strMaskLineName = ""
                                Else
                                    strDBLTable = strMaskLineName.Substring(0,
                                                                        strMaskLineName.IndexOf(","))
                                    strMaskLineName =
                                        strMaskLineName.Substring(strMaskLineName.IndexOf(",") + 1)
                                End If
                                strDBLField &= "DHDataLines." & strDBLTable & " = [" & strLineTableName & "].[" & strDBLTable & "]"

                            End While

                            ' The work line table is joined to DHDataLines on both L_No and W_No
                            ' and limited to this one W_No.
                            PD_SQLWORK = "UPDATE [" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb].[" & strLineTableName & "] INNER JOIN DHDataLines "
                            PD_SQLWORK &=
                                 "ON (" & strLineTableName & ".L_No = DHDataLines.L_No) "
                            PD_SQLWORK &= "And (" &
                                          strLineTableName &
                                          ".W_No = DHDataLines.W_No) SET "
                            PD_SQLWORK &= strDBLField & " "
                            PD_SQLWORK &= " Where " & strLineTableName & ".W_No = " & CStr(nWNO)

                        Else                          'no head
                            ' Inserts this W_No's lines from the work database file named with
                            ' Jet's IN clause, using the same column list for target and source.
                            PD_SQLWORK = "Insert Into DHDataLines (W_No,D_No,L_No," &
                                         PD_MASKLIST_LINE &
                                         ") "

                            PD_SQLWORK &= "Select W_No,D_No,L_No," & PD_MASKLIST_LINE & " From " &
                                          strLineTableName &
                                          " In '" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb' "

                            PD_SQLWORK &= " Where W_No=" & CStr(nWNO)
                        End If
                        'SQLを実行する
                        PD_command_DATA.CommandText = PD_SQLWORK
                        PD_command_DATA.ExecuteNonQuery()
                    End If
                Next
                If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
                tblRead = Nothing
            End If
        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrHistoryRec"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try


    End Sub


    Private Sub S_SINGLE_PRINTPREVIEW(sender As Object, e As PrintPageEventArgs)
        ' CInt runs before the Try, so start text that is not a number raises out of the handler
        ' and does not reach the messages below.
        S_PRNRENBAN = CInt(textStart.Text)
        ' S_FILECHECK starts True; the NotImageFile message appears only if it is False after
        ' drawing and S_PRINTCHECK is also False.
        S_FILECHECK = True
        PD_FONTNOTHING = ""

        ' An empty Renban on the form's row falls back to "000".
        S_PRNRENSTR = PD_DATATABLE_PRINTMENU.Rows.Item(S_FORMIDX).Item("Renban").ToString
        If S_PRNRENSTR = "" Then S_PRNRENSTR = "000"

        Try
            ' S_PAGENO counts up on every call and is not reset in this handler.
            S_PAGENO += 1

            S_PRINTPAGE(e.Graphics)
            ' Each call draws exactly one page and ends the document.
            e.HasMorePages = False

            If Not S_PRINTCHECK Then
                If Not S_FILECHECK Then

                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form",
                                 "MsgBox" & PF_XMLSTRING_INDEX("NotImageFile"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            ' An error shows two boxes: the raw description first, then the ErrPreviewSet message.
            MsgBox("S_SINGLE_PRINTPREVIEW:" & Err.Description)
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrPrintMenu", "Form",
                         "MsgBox" & PF_XMLSTRING_INDEX("ErrPreviewSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try

        If PD_FONTNOTHING <> "" Then
            Dim ploXML As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form",
                         "MsgBox" & PF_XMLSTRING_INDEX("FontNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Mono: shown once the page is made; Mono's preview makes its pages again on each repaint until they are
            ' made, so a box opened here opened another on every repaint behind it.
            Dim sFonts As String = PD_FONTNOTHING
            ' BeginInvoke posts the box to the form's message queue, so it opens after the handler
            ' returns and does not block drawing.
            BeginInvoke(Sub() MsgBox(ploXML.sMSGTEXT & vbCrLf & sFonts, ploXML.sMSGSTYLE, ploXML.sMSGTITLE))
        End If
    End Sub
End Class
