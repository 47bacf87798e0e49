' Drives the print menu form's page navigation, test output and printer selection, all through
' fields shared across the partial class and the BasConst module. RetPageChange turns the sheet
' counter SPageCount into the data row SSetIndex and the page count SPrintPages that the page
' drawers read. It then redraws either the PictureBox bitmap or the preview control and updates
' the menu's page counter. ComboPrinter_Validated loads the chosen printer setting, colours the
' matching form-list row red when the printer cannot be used, and runs Preparetion. SFileOut
' writes one CSV line per data row and layout row, SLinkageOut hands off to a modal progress
' dialog, and SFieldID records column ordinals for later field lookups.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports System.Text.Encoding
Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form


    'ページを前または次に送る
    '(Next=True、Prev=False)
    Private Sub RetPageChange(Optional ByVal bolNext As Boolean = True)
        ' Total logical pages; starts from CS_TOTALPAGE, is replaced by pages-per-row times row
        ' count when CheckPageSet is off, and is later reused as the index of the first page on
        ' the target sheet.
        Dim iTargetPage As Integer = CS_TOTALPAGE
        Dim iPageTotal As Integer = 0

        ' Preview menu setting 1 disables paging entirely; reaching the first or last sheet below
        ' also returns without redrawing.
        If BasConst.PD_SYSTEM_SETTING.sPreviewMenu = 1 Then Exit Sub

        If SKushizashi = False Then
            '現在のページの位置を求める
            If CheckPageSet.Checked = False Then
                iTargetPage = CInt(TextPages.Text) * BasConst.PD_DATATABLE_PRINT.Rows.Count
            End If

            If bolNext = True Then
                ' Sheet count is total pages over slots per sheet, rounded up: 3 rows at 2 pages
                ' with SImpositionV=2 and SImpositionH=2 give ceiling(6/4)=2 sheets.
                If SPageCount < Math.Ceiling(iTargetPage / (SImpositionV * SImpositionH)) Then
                    SPageCount += 1
                Else
                    Exit Sub
                End If
            Else
                If SPageCount > 1 Then
                    SPageCount -= 1
                Else
                    Exit Sub
                End If
            End If

            iTargetPage = (SPageCount - 1) * SImpositionV * SImpositionH

            If CheckPageSet.Checked = False Then
                ' Adds each row's page count until the running total passes the sheet's first
                ' page; SSetIndex ends on that row, or on the last row if the total never passes.
                ' Continuing the example, sheet 2 starts at page 4, totals run 2,4,6, so
                ' SSetIndex=2 and SPrintPages=6-4=2.
                For I = 0 To BasConst.PD_DATATABLE_PRINT.Rows.Count - 1
                    iPageTotal += CInt(TextPages.Text)
                    SSetIndex = I
                    If iTargetPage < iPageTotal Then Exit For
                Next I
                SPrintPages = iPageTotal - (SPageCount - 1) * SImpositionH * SImpositionV
            Else
                ' With CheckPageSet on, each row's page count comes from the column named by
                ' sPrintPagesField, which must parse as an integer; without that field every row
                ' uses TextPages, or 1 when it is blank.
                If BasConst.PD_SYSTEM_SETTING.sPrintPagesField <> "" Then
                    For I = 0 To BasConst.PD_DATATABLE_PRINT.Rows.Count - 1
                        iPageTotal += Integer.Parse(BasConst.PD_DATATABLE_PRINT.Rows(I)(BasConst.PD_SYSTEM_SETTING.sPrintPagesField).ToString())
                        SSetIndex = I
                        If iTargetPage < iPageTotal Then Exit For
                    Next I
                    SPrintPages = iPageTotal - (SPageCount - 1) * SImpositionH * SImpositionV
                Else
                    Dim ihani As Integer = 1
                    If TextPages.Text <> "" Then
                        ihani = Integer.Parse(TextPages.Text)
                    End If

                    For I = 0 To BasConst.PD_DATATABLE_PRINT.Rows.Count - 1
                        iPageTotal += ihani
                        SSetIndex = I
                        If iTargetPage < iPageTotal Then Exit For
                    Next I
                    SPrintPages = iPageTotal - (SPageCount - 1) * SImpositionH * SImpositionV
                End If
            End If
            '
        Else

            '現在のページの位置を求める
            If CheckPageSet.Checked = False Then
                iTargetPage = CInt(TextPages.Text) * BasConst.PD_DATATABLE_PRINT.Rows.Count
            End If

            If bolNext = True Then
                ' Here sheets come in groups of SKumisu, so the last allowed sheet is SKumisu
                ' times the number of groups needed to hold all pages.
                If SPageCount < (SKumisu * Math.Ceiling(iTargetPage / (SKumisu * SImpositionV * SImpositionH))) Then
                    '次の串指し
                    If SPageCount Mod SKumisu = 0 Then
                        SSetIndex = SPageCount * SImpositionV * SImpositionH
                    Else
                        SSetIndex += 1
                    End If
                    SPageCount += 1
                    SPrintPages = SPageCount
                Else
                    Exit Sub
                End If
            Else
                If SPageCount > 1 Then
                    '前の串指し
                    If (SPageCount - 1) Mod SKumisu = 0 Then
                        SSetIndex = SSetIndex - (SKumisu * SImpositionV * SImpositionH) + SKumisu - 1
                    Else
                        SSetIndex -= 1
                    End If
                    SPageCount -= 1
                    SPrintPages = SPageCount
                Else
                    Exit Sub
                End If
            End If
            '
        End If

        ' Setting 2 draws into the PictureBox bitmap; any other setting asks the preview control
        ' to render again.
        If BasConst.PD_SYSTEM_SETTING.sPreviewMenu = 2 Then

            Dim iPrintDoc As PrintDocument
            Try
                iPrintDoc = New PrintDocument()                                 'プレビュードキュメント
                iPrintDoc.PrintController = New StandardPrintController         'Aeroプレビューの回避
                iPrintDoc.PrinterSettings = SPrintDoc.PrinterSettings           'プリンター設定を引き継ぐ
                iPrintDoc.DefaultPageSettings = SPrintDoc.DefaultPageSettings   'ページ設定を引き継ぐ
                iPrintDoc.DocumentName = SFormName & " [" & BasConst.PD_APPTITLE & "]"    'ドキュメント名
            Catch ex As Exception

            End Try

            '描画されるPictureBoxコントロール1とピクチャーブクラス
            Dim oldImage As Image = PicturePrint.Image
            ' The new bitmap is assigned before the old one is disposed, so the PictureBox never
            ' refers to a disposed image.
            PicturePrint.Image = New Bitmap(CInt(SPaperSizeWidth * 0.254F / BasConst.PD_PIXELSMM_X), CInt(SPaperSizeHeight * 0.254F / BasConst.PD_PIXELSMM_X))
            If oldImage IsNot Nothing Then oldImage.Dispose()
            SFileCheck = True
            'ここで描画
            Dim g As Graphics = Graphics.FromImage(PicturePrint.Image)

            ' SListCheck picks the list layout drawer over the normal page drawer; only the
            ' Graphics is disposed afterwards, the bitmap stays on the PictureBox.
            If SListCheck = True Then
                SListPage(g)
            Else
                SPrintPage(g)
            End If
            g.Dispose()
        Else
            PrtPreview.InvalidatePreview()
        End If

        If CS_Syori = "All" Then
            ' The textPage item must read current/total with a slash; only the current part is
            ' rewritten, the total in s(1) decides PageDown, and PageUp is off only on sheet 1.
            Dim s() As String = FncMenu.Items("textPage").Text.Split("/"c)
            FncMenu.Items("textPage").Text = SPageCount.ToString & "/" & s(1)

            If SPageCount < CInt(s(1)) Then
                DirectCast(FncMenu.Items("PageDown"), ToolStripMenuItem).Enabled = True
            Else
                DirectCast(FncMenu.Items("PageDown"), ToolStripMenuItem).Enabled = False
            End If

            If SPageCount = 1 Then
                DirectCast(FncMenu.Items("PageUp"), ToolStripMenuItem).Enabled = False
            Else
                DirectCast(FncMenu.Items("PageUp"), ToolStripMenuItem).Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends in Shift_JIS to a fixed CSV path, so repeated runs accumulate lines; the folder must
    ''' already exist or the StreamWriter constructor throws.
    ''' </summary>
    Private Sub SFileOut()
        Dim strFilePath As String = "C:\SytemexData\_PrintCheck.csv"
        '書き込むファイルが既に存在している場合は、追記する
        Dim enc As Encoding = GetEncoding("Shift_JIS")
        Using sw As New StreamWriter(strFilePath, True, enc)

            Dim sNO As String
            Dim sNo_Bef As Integer = -1
            Dim sLine As String

            For I = 0 To BasConst.PD_DATATABLE_PRINT.Rows.Count - 1
                ' The current data row is published through BasConst.PD_DATAROW_PRINT before each
                ' layout pass.
                BasConst.PD_DATAROW_PRINT = BasConst.PD_DATATABLE_PRINT.Rows(I)
                'レイアウト分繰り返し
                For II = 0 To SLayoutTable.Rows.Count - 1
                    '空のイメージが無く、前のNoのものを逐次印刷する場合(同じイメージの間で)
                    sNO = SLayoutTable.Rows(II).Item("ImgDataNo").ToString
                    ' A blank ImgDataNo keeps the previous layout row's number, or -1 before any,
                    ' so image-less rows reuse the last image number; a non-blank value must be
                    ' stored as Integer for DirectCast to succeed.
                    If Nothing = sNO Then
                    Else
                        sNo_Bef = DirectCast(SLayoutTable.Rows(II).Item("ImgDataNo"), Integer)
                    End If
                    sLine = PF_PRINTDATAGET(SLayoutTable.Rows(II), sNo_Bef, 0, SPrintRenban, SRenbanStart, SPrintOrPreview, 0, Nothing, Nothing, SPageNumber, 0, II, SLayoutTable, SFileCheck, 1, 1)

                    sw.WriteLine(sLine)
                Next II
            Next I
            '閉じる
            sw.Close()
        End Using
    End Sub


    ''' <summary>
    ''' Acts only while the combo itself has focus, and only with a numeric form number and a real
    ''' setting number selected.
    ''' </summary>
    Private Sub ComboPrinter_Validated(sender As Object, e As EventArgs) Handles ComboPrinter.Validated
        ' Mono's close validates every control (Form.WmClose → ValidateChildren), .NET the focused one only; Mono
        ' validates a combo being left while it still has the focus.
        If Not ComboPrinter.Focused Then Exit Sub

        If Nothing = TextFormNo.Text Then Exit Sub
        If IsNumeric(TextFormNo.Text) = False Then Exit Sub
        If ComboPrinter.Text = "" Then Exit Sub
        ' This is the text a DataRowView item gives through ToString, so it is not a setting
        ' number.
        If ComboPrinter.Text = "System.Data.DataRowView" Then Exit Sub

        Dim iNO As String = ComboPrinter.Text
        Dim iPrinterTable As DataTable = ComboPrinter.DataSource

        ' Shows the Display text of the row whose SettingNo matches; TextPrinter is left unchanged
        ' when none matches.
        For I = 0 To iPrinterTable.Rows.Count - 1
            If iNO = iPrinterTable.Rows(I).Item("SettingNo").ToString Then
                TextPrinter.Text = iPrinterTable.Rows(I).Item("Display").ToString
                Exit For
            End If
        Next

        'プリント設定の指定
        SNnsCode = TextNinusiNo.Text
        SFormNo = Integer.Parse(TextFormNo.Text)
        ' Blank pages means one page per row; otherwise 5 rows with TextPages 2 give SPrintPages=2
        ' and SPages=10.
        If Nothing = TextPages.Text Then
            SPrintPages = 1
            SPages = BasConst.PD_DATATABLE_PRINT.Rows.Count
        Else
            SPrintPages = Integer.Parse(TextPages.Text)
            SPages = BasConst.PD_DATATABLE_PRINT.Rows.Count * SPrintPages
        End If

        '印刷用プリンター設定データ取得
        SPrinterTable = New DataTable
        ' List mode reads PLPrinter, otherwise PPPrinter; the form number was checked numeric and
        ' is embedded, while the setting number is bound to the positional ? placeholder OleDb
        ' uses.
        If SListCheck = True Then
            BasConst.PD_SQLWORK = "SELECT * FROM PLPrinter Where PFormNo=" & SFormNo.ToString & " And SettingNo=?"
        Else
            BasConst.PD_SQLWORK = "SELECT * FROM PPPrinter Where PFormNo=" & SFormNo.ToString & " And SettingNo=?"
        End If
        SWorkAdapter = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
        SWorkAdapter.SelectCommand.Parameters.AddWithValue("@SettingNo", CInt(iNO))
        SWorkAdapter.Fill(SPrinterTable)

        Dim col As System.Drawing.Color = Color.Black
        ' Rows(0) requires the query to return a row. A missing printer, empty stored driver data
        ' or FPropetySize failing each shows a message and marks the form red.
        If BasInsatu.PF_PRINTERCHECK(SPrinterTable.Rows(0).Item("PrinterName").ToString) = False Then
            'プリンターが存在しません
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("PrinterNot"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            col = Color.Red
        Else
            If Nothing = SPrinterTable.Rows(0).Item("DriverData").ToString Then
                'プリンターの内部設定が取得できませんでした
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrPrinterSettingGet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                col = Color.Red
            ElseIf FPropetySize(SPrinterTable.Rows(0).Item("DriverData"), SPrinterTable.Rows(0).Item("PrinterName").ToString) = False Then
                'プリンターが存在しません
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("PrinterNot"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                col = Color.Red
            End If
        End If

        ' Recolours every grid row with this form number, which also resets it to black once the
        ' checks pass.
        For I = 0 To GridFormList.RowCount - 1
            If SFormNo.ToString = GridFormList.Rows(I).Cells("FormNo").FormattedValue.ToString Then
                GridFormList.Rows(I).DefaultCellStyle.SelectionForeColor = col
                GridFormList(0, I).Style.ForeColor = col
                GridFormList(1, I).Style.ForeColor = col
            End If
        Next

        SSettingNo = CInt(iNO)

        '--------------------------------
        SPrintOrPreview = False '印刷
        'ページの準備
        Try
            ' A failure in Preparetion shows its message and returns before SCount is incremented.
            Preparetion(False)
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try


        Try
            'プリントプレビューイベント処理の為、
            '描画前に印刷処理を行えないようだ

            'PrintDocument.PrintPageイベントで描画するので
            SCount += 1
        Catch ex As Exception
            MsgBox("印刷プレビュードキュメントセットエラー" & Err.Description)
        End Try

    End Sub

    'リンク処理
    Private Sub SLinkageOut(ByVal iIdx As Integer)
        ' Opens the progress dialog in linkage mode for setting iIdx, covering all records unless
        ' CS_Syori is Single; ShowDialog blocks until the dialog closes.
        Dim pDlg As New dRProgres

        pDlg.CustomOwnerForm = Me
        pDlg.CustomSyori = "Linkage"
        pDlg.CsLinkageSetting = iIdx
        If CS_Syori <> "Single" Then
            pDlg.CsLinkageAll = True
        Else
            pDlg.CsLinkageAll = False
        End If

        '自動スタート
        pDlg.ShowDialog()

    End Sub

    Private Sub DrPrintMenu_PaddingChanged(sender As Object, e As EventArgs) Handles Me.PaddingChanged

    End Sub

    'データ列の位置を取得
    Private Async Sub SFieldID()
        ' The upper bound equals the MASKALL row count, so column F n lands at index n and n must
        ' not exceed that count; the array is created on the caller's thread before the await.
        BasConst.PD_FNO = New Integer(BasConst.PD_DATATABLE_MASKALL.Rows.Count) {}

        ' As an Async Sub it cannot be awaited: the caller continues once the task starts, and the
        ' ordinals are written from a pool thread.
        Await Task.Run(Sub()
                           For Each dCol As DataColumn In BasConst.PD_DATATABLE_PRINT.Columns
                               Select Case dCol.ColumnName
                                   Case "D_No"
                                       BasConst.PD_DATAFIELD_DNO = dCol.Ordinal
                                   Case "W_No"
                                       BasConst.PD_DATAFIELD_WNO = dCol.Ordinal
                                   Case Else
                                       ' Any other column named F plus a number maps that number
                                       ' to its ordinal, e.g. F12 at ordinal 5 sets PD_FNO(12)=5.
                                       If dCol.ColumnName.Substring(0, 1) = "F" Then
                                           If IsNumeric(dCol.ColumnName.Substring(1)) Then
                                               BasConst.PD_FNO(CInt(dCol.ColumnName.Substring(1))) = dCol.Ordinal
                                           End If
                                       End If
                               End Select
                           Next

                           ' Line table columns share the same PD_FNO slots, so an F column
                           ' present in both tables ends with the line table's ordinal.
                           If BasConst.PD_DATATABLE_LINES IsNot Nothing Then
                               For Each lCol As DataColumn In BasConst.PD_DATATABLE_LINES.Columns
                                   Select Case lCol.ColumnName
                                       Case "L_No"
                                           BasConst.PD_DATAFIELD_LNO = lCol.Ordinal
                                       Case Else
                                           If lCol.ColumnName.Substring(0, 1) = "F" Then
                                               If IsNumeric(lCol.ColumnName.Substring(1)) Then
                                                   BasConst.PD_FNO(CInt(lCol.ColumnName.Substring(1))) = lCol.Ordinal
                                               End If
                                           End If
                                   End Select
                               Next
                           End If
                       End Sub)
    End Sub
End Class
