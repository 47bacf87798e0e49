' Runs the print-menu form once it is shown. Shown picks the starting layout from customLayoutName
' or the first menu row, builds PD_DATATABLE_PRINT from S_DATATABLE_SELECT, attaches the input
' handlers, and, when autorun printing is on, prints each grid layout in turn. Entering a grid row
' or validating the printer combo recomputes the form number, print rows, printer table and page
' counts into shared S_ fields, which later printing and paging read. S_RET_PAGECHANGE steps
' S_PAGECOUNT through sheets of S_ImpV times S_ImpH pages and redraws the preview, either into a
' bitmap or through prtPreview. Mouse clicks zoom the preview bitmap, the printer combo is
' owner-drawn in two columns, and closing sets S_CLOSED and restores the owner's menu items.
Partial Public Class DrPrintMenuSimp
    Inherits System.Windows.Forms.Form

    Private Sub DrPrintMenu_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If S_CLOSED Then Exit Sub ' Mono raises Shown inside ShowDialog also after a close in Load (CellEnter's, for the list); .NET drops it.
        ' Menu return MS0601 skips layout selection and keeps the current textFormName. Other
        ' values seed textFormNo from the first menu row, or "0" when the menu table is empty.
        If PD_SYORI.sMenuRet <> "MS0601" Then
            If 0 < PD_DATATABLE_PRINTMENU.Rows.Count Then
                textFormNo.Text = PD_DATATABLE_PRINTMENU.Rows(0)("FormNo").ToString
            Else
                textFormNo.Text = "0"
            End If
            Dim wFind As Boolean = False
            ' This branch sets no grid cell, so the work gridFormList_CellEnter would do is done
            ' here directly: S_FORMIDX, textFormName and the S_GRID_CURRENTCHANGED call.
            If gridFormList.Visible = False Then
                ' In VB an empty string compares equal to Nothing, so an empty customLayoutName
                ' skips the search just as Nothing does.
                If Not customLayoutName = Nothing Then
                    For ios = 0 To PD_DATATABLE_PRINTMENU.Rows.Count - 1
                        If customLayoutName = PD_DATATABLE_PRINTMENU.Rows(ios)("FormName").ToString Then
                            textFormNo.Text = PD_DATATABLE_PRINTMENU.Rows(ios)("FormNo").ToString
                            textFormName.Text = customLayoutName
                            S_FORMIDX = ios
                            S_GRID_CURRENTCHANGED(ios)
                            wFind = True
                            Exit For
                        End If
                    Next
                End If
            Else
                If Not customLayoutName = Nothing Then
                    For ios = 0 To gridFormList.Rows.Count - 1
                        If customLayoutName = gridFormList.Rows(ios).Cells("FormName").FormattedValue.ToString Then
                            ' Moving CurrentCell is what drives gridFormList_CellEnter for the
                            ' matched row, which loads its name, index and print rows.
                            gridFormList.CurrentCell = gridFormList.Rows(ios).Cells("FormNo")
                            textFormNo.Text = gridFormList.Rows(ios).Cells("FormNo").FormattedValue
                            wFind = True
                            Exit For
                        End If
                    Next
                End If
                ' With no name match, the grid is placed on the row whose FormNo equals
                ' textFormNo, which is the first menu row's number or "0".
                If Not wFind Then
                    For ios = 0 To gridFormList.Rows.Count - 1
                        If textFormNo.Text = gridFormList.Rows(ios).Cells("FormNo").FormattedValue.ToString Then
                            gridFormList.CurrentCell = gridFormList.Rows(ios).Cells("FormNo")
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        Select Case PD_SYORI.sMenuRet
            Case "MS0601"
                ' For MS0601 the print rows are the S_DATATABLE_SELECT rows whose column named by
                ' sPrintLayoutName equals textFormName. S_IDXSTART..S_IDXEND then spans all of
                ' them, so 3 matching rows give 0..2. CopyToDataTable throws when no row matches.
                Dim wRows() As DataRow = S_DATATABLE_SELECT.Select(PD_SYSTEM_SETTING.sPrintLayoutName & " = '" _
                & textFormName.Text & "'")
                PD_DATATABLE_PRINT = wRows.CopyToDataTable()
                S_IDXSTART = 0
                S_IDXEND = PD_DATATABLE_PRINT.Rows.Count - 1
        End Select
        ' The handlers are attached only after the text and grid values above are set, so those
        ' assignments run without validation or double-click printing.
        AddHandler gridFormList.CellDoubleClick, AddressOf gridFormList_CellDoubleClick
        AddHandler textFormNo.Validated, AddressOf textFormNo_Validated
        AddHandler textFormNo.Enter, AddressOf textBox_Enter
        AddHandler textFormNo.KeyPress, AddressOf textBox_KeyPress
        AddHandler textPages.Validated, AddressOf textPages_Validated
        AddHandler textPages.TextChanged, AddressOf textPages_TextChanged
        AddHandler textPages.KeyPress, AddressOf textBox_KeyPress
        AddHandler textPages.Enter, AddressOf textBox_Enter
        AddHandler textNinusiNo.Validated, AddressOf textNinusiNo_Validated
        AddHandler textNinusiNo.Enter, AddressOf textBox_Enter
        AddHandler textNinusiNo.KeyPress, AddressOf textBox_KeyPress
        AddHandler textStart.Enter, AddressOf textBox_Enter
        AddHandler textStart.KeyPress, AddressOf textBox_KeyPress
        AddHandler textStep.Enter, AddressOf textBox_Enter
        AddHandler textStep.KeyPress, AddressOf textBox_KeyPress

        S_LOADOUT = True
        textFormNo.Focus()
        Select Case PD_SYSTEM_SETTING.sPreviewMenu
            Case 1
            Case 2
                ' In preview mode 2, wReal scales the S_PRELEFT..S_PRERIGHT by
                ' S_PRETOP..S_PREBOTTOM region to the panel, minus one scrollbar, on the tighter
                ' side. Example: client 600x800 and region 400x300 give 200 < 500, so the width is
                ' used: (600-17)/400 ≈ 1.46.
                Dim wVScroll As Integer = SystemInformation.VerticalScrollBarWidth
                Dim wHScroll As Integer = SystemInformation.HorizontalScrollBarHeight
                Dim wReal As Single = 0
                If panelPicture.ClientSize.Width - (S_PRERIGHT - S_PRELEFT) < panelPicture.ClientSize.Height - (S_PREBOTTOM - S_PRETOP) Then
                    wReal = (panelPicture.ClientSize.Width - wVScroll) / (S_PRERIGHT - S_PRELEFT)
                Else
                    wReal = (panelPicture.ClientSize.Height - wHScroll) / (S_PREBOTTOM - S_PRETOP)
                End If
                ' The panel is scrolled so that the top-left corner of the scaled region sits at
                ' the view origin.
                panelPicture.AutoScrollPosition = _
                New Point(S_PRELEFT * wReal, S_PRETOP * wReal)
        End Select

        ' A non-empty PD_FONTNOTHING is shown once here and is also appended to each autorun
        ' prompt below.
        If PD_FONTNOTHING <> "" Then
            MsgBox(PD_FONTNOTHING)
        End If
        ' In autorun, each grid row is made current in turn, which reloads its layout, and is then
        ' printed through S_FUNCTION_RET("PrintGo"). Row 0 prints without asking; every later row
        ' asks first.
        If "ON" = PD_AUTORUN_SETTING.sPrint Then
            For i As Integer = 0 To gridFormList.RowCount - 1
                gridFormList.CurrentCell = gridFormList(0, i)
                If 0 < i Then
                    Dim wGetXmlMsgBoxRet As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                                    "DspMessage", _
                                    Me.Name, _
                                    "Function", _
                                    "Item" & PF_XMLSTRING_INDEX("PrintGo"), _
                                    "MsgBox" & PF_XMLSTRING_INDEX("LayoutNext"), _
                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    ' _NAME_ in the XML message text is replaced by the row's first-cell value,
                    ' padded with one space on each side.
                    Select Case MsgBox(wGetXmlMsgBoxRet.sMSGTEXT.Replace("_NAME_", _
                                       " " & gridFormList.Rows(i).Cells(0).Value.ToString & " ") _
                                       & vbCrLf & PD_FONTNOTHING, _
                                       wGetXmlMsgBoxRet.sMSGSTYLE, _
                                       wGetXmlMsgBoxRet.sMSGTITLE)
                        ' No skips only this layout. Cancel ends the loop and turns off both
                        ' autorun print and shutdown, so the form stays open.
                        Case MsgBoxResult.No
                            Continue For
                        Case MsgBoxResult.Cancel
                            PD_AUTORUN_SETTING.sPrint = "OFF"
                            PD_AUTORUN_SETTING.sShutdown = "OFF"
                            Exit For
                    End Select
                End If
                S_FUNCTION_RET("PrintGo")
            Next
        Else
        End If
        ' This is reached after the autorun loop, so shutdown closes the form only after printing
        ' has finished or was never requested.
        If "ON" = PD_AUTORUN_SETTING.sShutdown Then
            S_FUNCTION_RET("Close")
        End If
    End Sub

    ''' <summary>
    ''' The zoom is the displayed width over the S_BMP width. A left click raises it by 0.05 below
    ''' 0.6 and by 0.2 from there up; any other button lowers it by the same steps. Example: a
    ''' 1000-px bitmap shown at 500 px is 0.5, and a left click makes it 0.55.
    ''' </summary>
    Private Sub picturePrint_MouseClick(sender As Object, e As MouseEventArgs)
        Try
            Dim wBWidth As Integer = picturePrint.Width
            Dim wBHeight As Integer = picturePrint.Height
            Dim wZoomRate As Single = 0
            wZoomRate = wBWidth / S_BMP.Width
            If e.Button = MouseButtons.Left Then
                If wZoomRate < 0.6 Then
                    wZoomRate = wZoomRate + 0.05F
                Else
                    wZoomRate = wZoomRate + 0.2F
                End If
            Else
                With panelPicture
                    ' Zooming out stops once the picture is smaller than the panel in both
                    ' directions.
                    If wBWidth < .Width AndAlso wBHeight < .Height Then Exit Sub
                    If wZoomRate < 0.6 Then
                        wZoomRate = wZoomRate - 0.05F
                    Else
                        wZoomRate = wZoomRate - 0.2F
                    End If
                End With
            End If
            ' The image is always rebuilt from S_BMP rather than from the currently scaled
            ' picture, so repeated zooms don't compound resampling.
            picturePrint.Image = FixedAspectRatioResizing(CInt(S_BMP.Width * wZoomRate), CInt(S_BMP.Height * wZoomRate))
        Catch ex As Exception
            MsgBox("picturePrint_MouseClick:" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Scales S_BMP by the smaller of the two requested ratios so its aspect ratio holds. Example:
    ''' a 1000x1400 source asked for 500x800 gives ratios 0.5 and 0.571, so the result is 500x700.
    ''' </summary>
    Private Function FixedAspectRatioResizing(ByVal finalWidth As Integer, ByVal finalHeight As Integer) As Image

        Dim ratioX As Single = CSng(finalWidth / S_BMP.Width)
        Dim ratioY As Single = CSng(finalHeight / S_BMP.Height)
        Dim ratio As Single = Math.Min(ratioX, ratioY)
        Dim newSize As Size = New Size(CInt(ratio * S_BMP.Width), CInt(ratio * S_BMP.Height))

        Dim newImage As Bitmap = New Bitmap(newSize.Width, newSize.Height)

        Dim g As Graphics = Graphics.FromImage(newImage)
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(S_BMP, 0, 0, newSize.Width, newSize.Height)
        g.Dispose()

        GC.Collect()

        Return newImage
    End Function

    ''' <summary>
    ''' Draws each printer entry from the bound DataTable as SettingNo at the left edge, then a gray
    ''' divider, then Display, starting at the width "999" measures in the combo font.
    ''' </summary>
    Private Sub comboPrinter_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles comboPrinter.DrawItem
        ' An index of -1 arrives when there is no item to draw.
        If e.Index < 0 Then Return
        Dim combo As ComboBox = CType(sender, ComboBox)
        Dim dt As DataTable = CType(combo.DataSource, DataTable)
        Dim drawPenColor As Pen = New Pen(Color.Gray)
        Dim drawBrush As Brush = New SolidBrush(e.ForeColor)
        Dim rect As Rectangle = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        ' Selected items get the highlight background, but the text brush still uses e.ForeColor.
        If (e.State And DrawItemState.Selected) = 0 Then
            e.Graphics.FillRectangle(SystemBrushes.Window, rect)
        Else
            e.Graphics.FillRectangle(SystemBrushes.Highlight, rect)
        End If
        e.Graphics.DrawString(Convert.ToString(dt.Rows(e.Index).Item("SettingNo")), _
                              e.Font, _
                              drawBrush, _
                              e.Bounds.X, _
                              e.Bounds.Y)
        Dim sender_Graphics As Graphics = combo.CreateGraphics
        Dim sizeF As SizeF = sender_Graphics.MeasureString("999", combo.Font)
        sender_Graphics.Dispose()
        Dim GyouNoWidth As Single = sizeF.Width
        e.Graphics.DrawLine(drawPenColor, GyouNoWidth, e.Bounds.Top, GyouNoWidth, e.Bounds.Bottom)
        e.Graphics.DrawString(Convert.ToString(dt.Rows(e.Index).Item("Display")), _
                              e.Font, _
                              drawBrush, _
                              GyouNoWidth, _
                              e.Bounds.Y)
        drawPenColor.Dispose()
        drawBrush.Dispose()
    End Sub

    Private Sub comboPrinter_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles comboPrinter.Leave
        S_MOUSECOMBO = False

    End Sub

    ''' <summary>
    ''' S_MOUSECOMBO is true only from a hover until the pointer leaves the combo or focus moves
    ''' away from it.
    ''' </summary>
    Private Sub comboPrinter_MouseHover(sender As Object, e As EventArgs) Handles comboPrinter.MouseHover
        S_MOUSECOMBO = True
    End Sub

    Private Sub comboPrinter_MouseLeave(sender As Object, e As EventArgs) Handles comboPrinter.MouseLeave
        S_MOUSECOMBO = False
    End Sub
    ''' <summary>
    ''' Steps the preview one sheet forward (the default) or back, then renders it. A sheet holds
    ''' S_ImpV*S_ImpH pages, and the last sheet is ceiling(total pages / pages per sheet). At either
    ''' end the call returns without redrawing.
    ''' </summary>
    Private Sub S_RET_PAGECHANGE(Optional bolNext As Boolean = True)
        Dim wEndPage As Integer = CS_TOTALPAGE '印刷終了ページ
        Dim wPage As Integer = 0
        Select Case PD_SYSTEM_SETTING.sPreviewMenu
            ' Preview mode 1 has no page stepping.
            Case 1
                Exit Sub

        End Select
        ' Without checkPageSet, the total is textPages per row times the row count, replacing
        ' CS_TOTALPAGE. Example: 2 pages x 5 rows = 10, and with 2x2 per sheet the last sheet is
        ' ceiling(10/4) = 3.
        If Not checkPageSet.Checked Then
            wEndPage = CInt(textPages.Text) * PD_DATATABLE_PRINT.Rows.Count
        End If
        If bolNext Then '次へ
            If S_PAGECOUNT < Math.Ceiling(wEndPage / (S_ImpV * S_ImpH)) Then
                S_PAGECOUNT += 1
            Else
                Exit Sub
            End If
        Else
            If 1 < S_PAGECOUNT Then
                S_PAGECOUNT -= 1
            Else
                Exit Sub
            End If
        End If
        ' wEndPage is reused as the number of pages before the new sheet, so sheet 2 at 2x2 starts
        ' after 4 pages.
        wEndPage = (S_PAGECOUNT - 1) * S_ImpV * S_ImpH
        If Not checkPageSet.Checked Then '指定グリッドがなくてテキストボックス
            ' Row page counts are summed until the total passes that start. S_SETINDEX ends on the
            ' row holding the sheet's first page, and S_PRINTPAGES is how far that row reaches
            ' past the start. Example: 2 pages per row and a start of 4 give totals 2, 4, 6, so
            ' the loop stops at row 2 with S_PRINTPAGES = 2.
            For i As Integer = 0 To PD_DATATABLE_PRINT.Rows.Count - 1
                wPage += CInt(textPages.Text)
                S_SETINDEX = i
                If wEndPage < wPage Then
                    Exit For
                End If
            Next
            S_PRINTPAGES = wPage - (S_PAGECOUNT - 1) * S_ImpH * S_ImpV
        Else
            ' With checkPageSet, each row's page count comes from the column named by
            ' sPrintPagesField.
            If "" <> PD_SYSTEM_SETTING.sPrintPagesField Then
                For i As Integer = 0 To PD_DATATABLE_PRINT.Rows.Count - 1
                    wPage += CInt(PD_DATATABLE_PRINT.Rows(i)(PD_SYSTEM_SETTING.sPrintPagesField))
                    S_SETINDEX = i
                    If wEndPage < wPage Then
                        Exit For
                    End If
                Next
                S_PRINTPAGES = wPage - (S_PAGECOUNT - 1) * S_ImpH * S_ImpV
            Else '指定なし　テキストボックス　テキストが数値であればその数値を１ページ
                ' With no such column, every row counts textPages pages, or 1 when the box is
                ' empty.
                Dim wPrintPage As Integer = 1
                If textPages.Text <> "" Then
                    wPrintPage = Integer.Parse(textPages.Text)
                End If
                For i As Integer = 0 To PD_DATATABLE_PRINT.Rows.Count - 1
                    wPage += wPrintPage
                    S_SETINDEX = i
                    If wEndPage < wPage Then
                        Exit For
                    End If
                Next
                S_PRINTPAGES = wPage - (S_PAGECOUNT - 1) * S_ImpH * S_ImpV
            End If

        End If
        ' Mode 2 renders the sheet into a new bitmap sized to the paper. PaperSize is in
        ' hundredths of an inch; times 0.254 gives millimetres, which are then divided by
        ' PD_PIXELSMM_X. Width and height are swapped for landscape.
        If 2 = PD_SYSTEM_SETTING.sPreviewMenu Then
            Dim wPrDoc As New Printing.PrintDocument
            wPrDoc.PrintController = New Printing.StandardPrintController
            Try '縦横が合わないようにプレビューファイル作成
                ' If copying the form's printer or page settings fails, the error is ignored and
                ' the new document keeps its own defaults.
                wPrDoc.PrinterSettings = S_PRINTDOC.PrinterSettings
                wPrDoc.DefaultPageSettings = S_PRINTDOC.DefaultPageSettings
                wPrDoc.DocumentName = S_FORMNAME & " [" & PD_APPTITLE & "]"
            Catch ex As Exception

            End Try
            If wPrDoc.PrinterSettings.DefaultPageSettings.Landscape = False Then
                picturePrint.Image = New Bitmap(CInt(wPrDoc.PrinterSettings.DefaultPageSettings.PaperSize.Width * 0.254F / PD_PIXELSMM_X), _
                                                CInt(wPrDoc.PrinterSettings.DefaultPageSettings.PaperSize.Height * 0.254F / PD_PIXELSMM_X))
            Else
                picturePrint.Image = New Bitmap(CInt(wPrDoc.PrinterSettings.DefaultPageSettings.PaperSize.Height * 0.254F / PD_PIXELSMM_X), _
                                                CInt(wPrDoc.PrinterSettings.DefaultPageSettings.PaperSize.Width * 0.254F / PD_PIXELSMM_X))
            End If
            ' S_FILECHECK is set before S_PRINTPAGE draws onto the bitmap's Graphics.
            S_FILECHECK = True
            Dim wGrh As Graphics = Graphics.FromImage(picturePrint.Image)
            S_PRINTPAGE(wGrh)
            wGrh.Dispose()
        Else
            ' Other modes leave rendering to prtPreview, which is only invalidated here.
            prtPreview.InvalidatePreview()
        End If
    End Sub

    ''' <summary>
    ''' Appends one line per layout item per print row to a fixed Shift_JIS CSV path, each built by
    ''' PF_PRINTDATAGET while PD_DATAROW_PRINT holds the current row. Finally closes the writer even
    ''' when a row throws.
    ''' </summary>
    Private Sub S_FILEOUT()
        Dim wFileName As String = "C:\SytemexData\_PrintCheck.csv"
        Dim wEncode As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim wFile As New System.IO.StreamWriter(wFileName, True, wEncode)
        Try
        Dim objsText As String = Nothing
        Dim objnBaseImgNo As Integer = -1
        Dim wDataOUT As String = Nothing
        For i As Integer = 0 To PD_DATATABLE_PRINT.Rows.Count - 1
            PD_DATAROW_PRINT = PD_DATATABLE_PRINT.Rows(i)
            For ir As Integer = 0 To S_LAYOUTTABLE.Rows.Count - 1
                objsText = S_LAYOUTTABLE.Rows(ir)("ImgDataNo").ToString
                ' An empty ImgDataNo equals Nothing in VB, so objnBaseImgNo keeps the last
                ' non-empty value for the rows after it, starting from -1.
                If Nothing <> objsText Then '背景画像No
                    objnBaseImgNo = CInt(objsText)
                End If
                wDataOUT = Nothing
                wDataOUT = PF_PRINTDATAGET(S_LAYOUTTABLE.Rows(ir), objnBaseImgNo, 0, S_PRNRENBAN, S_PRNRENSTR, S_PRINTCHECK, 0, Nothing, Nothing, S_PAGENO, 0, ir, S_LAYOUTTABLE, S_FILECHECK, 1, 1)
                wFile.WriteLine(wDataOUT)
            Next
        Next
        Finally
            wFile.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the chosen printer setting. It shows the setting's Display text, loads the PPPrinter
    ''' rows for S_FORMNO and that SettingNo, recomputes S_PAGES and S_PRINTPAGES, and then calls
    ''' S_PREPARETION.
    ''' </summary>
    Private Sub comboPrinter_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles comboPrinter.Validated
        ' Nothing happens when the form number is empty or non-numeric, or when the combo text is
        ' empty or equals the DataRowView type name.
        If textFormNo.Text = Nothing Then Exit Sub
        If IsNumeric(textFormNo.Text) = False Then Exit Sub
        If comboPrinter.Text = "" Then Exit Sub
        If comboPrinter.Text = "System.Data.DataRowView" Then Exit Sub
        Dim wSettingNo As String = comboPrinter.Text
        Dim wComboTable As DataTable = CType(comboPrinter.DataSource, DataTable)
        iEnd_i = wComboTable.Rows.Count - 1
        For i = 0 To iEnd_i
            If wSettingNo = wComboTable.Rows(i)("SettingNo").ToString Then
                textPrinter.Text = wComboTable.Rows(i)("Display").ToString
                Exit For
            End If
        Next

        '-------------------------------------------------


        PD_SQLWORK = "SELECT * FROM PPPrinter Where PFormNo=?" & _
                 " And SettingNo = ?"
        ' OleDb binds ? markers by position, so the parameters must be added in this order; their
        ' @ names play no part in matching.
        S_PRINTERTABLE = New DataTable
        S_ADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        S_ADP.SelectCommand.Parameters.AddWithValue("@PFormNo", S_FORMNO)
        S_ADP.SelectCommand.Parameters.AddWithValue("@SettingNo", CInt(wSettingNo))
        S_ADP.Fill(S_PRINTERTABLE)
        S_ADP.Dispose()
        '-------------------------------------------------
        S_NNSCODE = textNinusiNo.Text
        ' An empty textPages counts 1 page per row. Example: 5 rows give S_PAGES 5, while
        ' textPages 3 gives 15.
        If Nothing = textPages.Text Then
            S_PRINTPAGES = 1
            S_PAGES = PD_DATATABLE_PRINT.Rows.Count
        Else
            S_PRINTPAGES = Integer.Parse(textPages.Text)
            S_PAGES = PD_DATATABLE_PRINT.Rows.Count * S_PRINTPAGES
        End If
        S_SETTINGNO = CInt(wSettingNo)
        S_PRINTCHECK = False
        ' Errors from S_PREPARETION are swallowed, so the counter step after it still runs.
        Try
            S_PREPARETION(False)
        Catch ex As Exception

        End Try
        Try
            S_CNT += 1
        Catch ex As Exception
            MsgBox("印刷プレビュードキュメントセットエラー" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the dRProgres dialog modally in Linkage mode for setting iIdx. Every customSyori other
    ''' than "Single" requests all linkages.
    ''' </summary>
    Private Sub S_LINKAGEOUT(iIdx As Integer)
        Dim DRPROG As New dRProgres
        DRPROG.CustomOwnerForm = Me
        DRPROG.CustomSyori = "Linkage"
        DRPROG.CsLinkageSetting = iIdx
        If customSyori <> "Single" Then
            DRPROG.CsLinkageAll = True
        Else
            DRPROG.CsLinkageAll = False
        End If
        DRPROG.ShowDialog()
    End Sub

    ''' <summary>
    ''' Makes the entered row's layout current. The name comes from the row's first cell, S_FORMIDX
    ''' and textFormNo from the matching menu row, and PD_DATATABLE_PRINT from the
    ''' S_DATATABLE_SELECT rows with that name.
    ''' </summary>
    Private Sub gridFormList_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles gridFormList.CellEnter
        Dim gridList As DataGridView = CType(sender, DataGridView)
        ' Header cells report a row index of -1.
        If 0 > e.RowIndex Then Exit Sub
        textFormName.Text = gridList.Rows(e.RowIndex).Cells(0).Value.ToString
        gridList = Nothing
        Dim wRows() As DataRow
        iEnd_i = PD_DATATABLE_PRINTMENU.Rows.Count - 1
        For i = 0 To iEnd_i
            If textFormName.Text = PD_DATATABLE_PRINTMENU.Rows(i)("FormName").ToString Then
                S_FORMIDX = i
                textFormNo.Text = PD_DATATABLE_PRINTMENU.Rows(i)("FormNo").ToString
                Exit For
            End If
        Next

        wRows = S_DATATABLE_SELECT.Select(PD_SYSTEM_SETTING.sPrintLayoutName & " = '" _
        & textFormName.Text & "'")
        PD_DATATABLE_PRINT = wRows.CopyToDataTable()

        ' A negative S_FORMIDX is treated as having no layout. After the message, the form is
        ' closed when FRList owns it, and in either case the first menu row becomes current.
        If 0 > S_FORMIDX Then
            Dim DspMessageRet As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, _
                            "DspMessage", _
                            Me.Name, _
                            "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrLayoutSet"), _
                            Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(DspMessageRet.sMSGTEXT & vbCrLf & PD_FONTNOTHING, DspMessageRet.sMSGSTYLE, DspMessageRet.sMSGTITLE)
            If "FRList" = customOwnerName Then
                Me.Close()
            End If
            S_FORMIDX = 0
            textFormNo.Text = PD_DATATABLE_PRINTMENU.Rows(0)("FormNo").ToString
            textFormName.Text = PD_DATATABLE_PRINTMENU.Rows(0)("FormName").ToString
        End If
        Try
            ' Failures in S_GRID_CURRENTCHANGED are shown as a message instead of propagating.
            S_GRID_CURRENTCHANGED(S_FORMIDX)
        Catch ex As Exception
            MsgBox("gridFormList_CellEnter:" & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' A double-click prints the current layout. This handler is attached in Shown rather than
    ''' through Handles.
    ''' </summary>
    Private Sub gridFormList_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)
        S_FUNCTION_RET("PrintGo")
    End Sub

    ''' <summary>
    ''' Restores the owner's menu items from "name=value" entries. The text "False", as an item's
    ''' Enabled is written, disables an item, and an entry without "=" throws.
    ''' </summary>
    Private Sub DrPrintMenuSimp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' S_CLOSED makes a Shown event that arrives after closing return at once.
        S_CLOSED = True
        ' Entries are restored to the FRLines menu when that is the owner, and to the FMMain menu
        ' otherwise.
        If "FRLines" = customOwnerName Then
            For i As Integer = 0 To SFncEnabled.Length - 1
                Dim sMENUenabled() As String = SFncEnabled(i).Split(New String() {"="}, StringSplitOptions.None)
                Dim bMenuEnabled As Boolean
                ' The comparison ignores case, so "False" and "false" both disable the item; any
                ' other text enables it.
                If String.Equals(sMENUenabled(1), "false", StringComparison.OrdinalIgnoreCase) Then
                    bMenuEnabled = False
                Else
                    bMenuEnabled = True
                End If
                FRLines.FncMenu.Items(sMENUenabled(0)).Enabled = bMenuEnabled
            Next
        Else
            For i As Integer = 0 To SFncEnabled.Length - 1
                Dim sMENUenabled() As String = SFncEnabled(i).Split(New String() {"="}, StringSplitOptions.None)
                Dim bMenuEnabled As Boolean
                If String.Equals(sMENUenabled(1), "false", StringComparison.OrdinalIgnoreCase) Then
                    bMenuEnabled = False
                Else
                    bMenuEnabled = True
                End If
                FMMain.FncMenu.Items(sMENUenabled(0)).Enabled = bMenuEnabled
            Next
        End If
    End Sub

End Class
