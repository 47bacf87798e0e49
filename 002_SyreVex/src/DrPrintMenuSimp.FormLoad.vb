' Prepares a print-menu form when it loads and routes its function-strip commands. On load it
' records each item of the calling window's function strip as "Name=Enabled" in SFncEnabled and
' disables it, picks one of three preview surfaces, reads captions from the message XML, places
' the form over the main window and fills its fields from the shared print table. For the batch
' menu "MS0601" it builds a grid of layout names with row counts and, when auto-run printing is
' on, prints each layout in turn through S_RET_PRINTGO. Menu clicks pass the clicked item's Tag to
' S_FUNCTION_RET, which either prints the index range or closes the form. F_PROPETYSIZE checks a
' stored byte buffer against the size the printer driver reports, caching that size per printer
' name.
Imports System.Linq
Imports System.Data.SqlClient
Imports System.Data
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports VB = Microsoft.VisualBasic

Partial Public Class DrPrintMenuSimp
    Inherits System.Windows.Forms.Form

    Public WithEvents textPages As System.Windows.Forms.TextBox
    Public WithEvents labelPrinter As System.Windows.Forms.Label
    Public WithEvents labelStep As System.Windows.Forms.Label
    Public WithEvents labelStart As System.Windows.Forms.Label
    Public WithEvents labelNinusiNo As System.Windows.Forms.Label
    Public WithEvents labelPages As System.Windows.Forms.Label
    Public WithEvents labelFormNo As System.Windows.Forms.Label
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents textPrinter As System.Windows.Forms.TextBox
    Public WithEvents textFormName As System.Windows.Forms.TextBox
    Public WithEvents labelFormName As System.Windows.Forms.Label
    Public WithEvents labelLayout As System.Windows.Forms.Label

    Public Property customIndexPrint As Integer()

    ''' <summary>
    ''' Returns True when bPropety is no longer than the DEVMODE size the driver reports for
    ''' sPrnNam, and False for a null buffer. The size is fetched only when the printer name differs
    ''' from S_PROPETYNAME; a repeat call for the same printer reuses S_PROPETYSIZE without opening
    ''' it. Example: with a reported size of 220, a 220-byte buffer passes and a 240-byte buffer
    ''' fails.
    ''' </summary>
    Private Function F_PROPETYSIZE(bPropety As Byte(), sPrnNam As String) As Boolean
        If bPropety Is Nothing Then
            Return False
        End If
        Dim nSize As Integer
        nSize = 0

        If S_PROPETYNAME <> sPrnNam Then
            Dim pd As New Printing.PrintDocument
            Dim hPrinter As IntPtr = IntPtr.Zero
            pd.PrinterSettings.PrinterName = sPrnNam
            Try
                ' When OpenPrinter fails, the cache is left untouched, so the next call for this
                ' printer tries again.
                If OpenPrinter(sPrnNam, hPrinter, IntPtr.Zero) = False Then
                    Return False

                End If
            Catch ex As DllNotFoundException
                ' No winspool on this host (Mono): no driver DEVMODE to measure the data against. It is
                ' let through; S_LOADPRINTERSETTING then applies the named paper, tray and orientation.
                Return True
            End Try

            ' The name is cached before the size is read, so whatever DocumentProperties returns
            ' is kept for this printer, including a negative result; against a negative size any
            ' buffer, even an empty one, fails the length test below.
            S_PROPETYNAME = sPrnNam
            ' With a null output buffer and mode 0, DocumentProperties returns the byte count of
            ' the driver's full DEVMODE, including its private data.
            nSize = DocumentProperties(Me.Handle, hPrinter, sPrnNam,
                                       IntPtr.Zero, IntPtr.Zero, 0)
            ' Only the size is kept, so the printer handle is released right after measuring.
            ClosePrinter(hPrinter)
            S_PROPETYSIZE = nSize

        Else
            nSize = S_PROPETYSIZE
        End If
        If bPropety.Length > nSize Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' KeyPreview is set in Load, so these keys reach the form before the focused control. Numpad
    ''' digits and F5 are matched but do nothing here; Enter, Up and Down go to PS_FORMKEYDOWN; F10
    ''' is marked handled so the control does not receive it; F12 closes the form.
    ''' </summary>
    Private Sub DrPrintMenu_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.NumPad0, Keys.NumPad1, Keys.NumPad2, Keys.NumPad3, Keys.NumPad4
            Case Keys.NumPad5, Keys.NumPad6, Keys.NumPad7, Keys.NumPad8, Keys.NumPad9
            Case System.Windows.Forms.Keys.Enter, System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Up
                PS_FORMKEYDOWN(e, Me)
            Case Keys.F5
            Case Keys.F10
                e.Handled = True
            Case Keys.F12
                Me.Close()
        End Select
    End Sub
    Private Sub DrPrintMenu_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'FNCﾒﾆｭｰ無効追加
        Dim i As Integer
        ' With FRLines as owner, each strip item is saved as "Name=Enabled" (for example
        ' "F1=True") and then disabled, so that strip cannot be used while this form is open.
        If customOwnerName = "FRLines" Then
            ReDim SFncEnabled(FRLines.FncMenu.Items.Count - 1)
            For i = 0 To FRLines.FncMenu.Items.Count - 1
                SFncEnabled(i) = FRLines.FncMenu.Items.Item(i).Name & "=" & FRLines.FncMenu.Items.Item(i).Enabled
                FRLines.FncMenu.Items.Item(i).Enabled = False
            Next

        Else
            ' Under Mono ShowDialog has disabled the main window, whose strip then reads disabled: nothing is kept or
            ' turned off (kept as off, the close left the owner's strip off for good).
            ReDim SFncEnabled(If(FMMain.Enabled, FMMain.FncMenu.Items.Count, 0) - 1)

            ' When FMMain is disabled, the array above was sized with an upper bound of -1, so it
            ' is empty and this loop never runs; with 8 items on an enabled FMMain it runs 0 to 7.
            For i = 0 To SFncEnabled.Length - 1
                SFncEnabled(i) = FMMain.FncMenu.Items.Item(i).Name & "=" & FMMain.FncMenu.Items.Item(i).Enabled
                FMMain.FncMenu.Items.Item(i).Enabled = False
            Next

        End If
        '-----------------------------------
        '  初期処理
        '-----------------------------------
        Me.Name = "DrPrintMenuSimp"
        S_PRINTCHECK = False
        Me.Font = PD_FONT_PMENU
        ' Needed so DrPrintMenu_KeyDown receives keystrokes before the child controls do.
        KeyPreview = True
        ' sPreviewMenu picks the preview surface: 1 keeps neither, 2 keeps only the picture box,
        ' and any other value keeps the PrintPreviewControl at a fixed zoom of 1.
        Select Case PD_SYSTEM_SETTING.sPreviewMenu
            Case 1
                prtPreview.Dispose()
                picturePrint.Dispose()
                panelPicture.Dispose()
            Case 2
                prtPreview.Dispose()
            Case Else
                prtPreview.AutoZoom = False
                prtPreview.Zoom = 1
                picturePrint.Dispose()
                panelPicture.Dispose()
                ' Internal private field of PrintPreviewControl
                _type = GetType(PrintPreviewControl)
                ' The private field and method are looked up once and held in _finfo and _minfo;
                ' GetField and GetMethod return Nothing when PrintPreviewControl has no member
                ' with that name.
                _finfo = _type.GetField("position",
                        Reflection.BindingFlags.NonPublic Or
                        Reflection.BindingFlags.Instance Or
                        Reflection.BindingFlags.ExactBinding)
                '  Internal private method of PrintPreviewControl
                _minfo = _type.GetMethod("SetPositionNoInvalidate",
                        Reflection.BindingFlags.NonPublic Or
                        Reflection.BindingFlags.Instance Or
                        Reflection.BindingFlags.ExactBinding)
        End Select

        '---------------------------------------------------
        '各コントロールの初期設定
        '---------------------------------------------------
        'ラベル(ヘッダー)
        Select Case PD_SYSTEM_SETTING.sSyskbn
            ' System type 3 takes its caption under the "RP" key; every other type uses the key
            ' built from customSyori.
            Case 3
                Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("RP"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Case Else
                Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX(customSyori), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        End Select
        PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, "Print")
        ' The "No" caption is the default; it is replaced by the "CD" caption further down when
        ' the mask table gives a field length.
        labelNinusiNo.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelNinusiNo"), "Text" & PF_XMLSTRING_INDEX("No"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        ''ボタン集
        Try
            ' Any exception while setting up the strip is swallowed, so the form still loads,
            ' possibly without click handlers. The result of PF_MENUSTRIPSET is not acted on.
            fncMenu.Font = Me.Font
            If PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu, True) = False Then
            End If
            ' Only top-level menu items and their direct drop-down menu items are wired;
            ' separators and other item types are skipped. Every wired item goes to fncMenu_Click,
            ' which acts on its Tag.
            For Each setMenu As ToolStripItem In fncMenu.Items
                If (TypeOf setMenu Is ToolStripMenuItem) = False Then
                    Continue For
                End If
                AddHandler setMenu.Click,
                    AddressOf fncMenu_Click
                For Each setMenuItem As ToolStripItem In DirectCast(setMenu, System.Windows.Forms.ToolStripMenuItem).DropDownItems
                    If (TypeOf setMenuItem Is ToolStripMenuItem) = False Then
                        Continue For
                    End If
                    AddHandler setMenuItem.Click,
                        AddressOf fncMenu_Click
                Next
            Next
        Catch ex As Exception
        End Try

        '========================================================
        'PrintMenulocation
        'イニシャライズ
        '========================================================
        Dim hSize As Size
        ' When the form is larger than the main window's client area, it is shrunk to fit and
        ' scrolling is turned on; AutoSize is switched off so the size does not grow back.
        hSize = FMMain.ClientSize
        Dim ptMainStAt As System.Drawing.Point
        ' Screen position of the main window's client area, used as the origin for every placement
        ' below.
        ptMainStAt = FMMain.PointToScreen(FMMain.ClientRectangle.Location)
        If Me.Height > hSize.Height Then
            Me.AutoSize = False
            Me.Height = hSize.Height
            Me.VScroll = True
        End If
        If Me.Width > hSize.Width Then
            Me.AutoSize = False
            Me.Width = hSize.Width
            Me.HScroll = True
        End If
        '位置,レンジの変更
        Select Case PD_SYSTEM_SETTING.sPrintMenuLocation
            ' Worked example: main client at screen (100,50), 1000x700, with a 400x300 form:
            ' right-top gives (700,50), right-bottom (700,450), right-middle (700,250), centre
            ' (400,250).
            Case 1
                '右上
                Me.Location = New System.Drawing.Point(ptMainStAt.X + hSize.Width - Me.Width, ptMainStAt.Y)
            Case 2
                '右下
                Me.Location = New System.Drawing.Point(ptMainStAt.X + hSize.Width - Me.Width, ptMainStAt.Y + hSize.Height - Me.Height)
            Case 3
                '右中
                Me.Location = New System.Drawing.Point(ptMainStAt.X + hSize.Width - Me.Width, ptMainStAt.Y + CInt((hSize.Height - Me.Height) * 0.5))
            Case Else
                '中央
                Me.Location = New System.Drawing.Point(ptMainStAt.X + CInt((hSize.Width - Me.Width) * 0.5), ptMainStAt.Y + CInt((hSize.Height - Me.Height) * 0.5))
        End Select
        PS_PRINTNNSGET(textNinusiNo.Text)
        '印刷ﾛｰﾄﾞ
        S_LOADOUT = True
        ' The print range starts as the caller's customIndexStart..customIndexEnd; PrintGo resets
        ' it to the same values before printing.
        S_IDXSTART = customIndexStart
        S_IDXEND = customIndexEnd
        Dim sPrinterNAME As String
        sPrinterNAME = ""

        sPrinterNAME = "PPPrinter"

        'テキストにデータ入力
        '指示No
        If customNinusiNo > -1 Then
            textNinusiNo.Text = customNinusiNo.ToString
        Else
            textNinusiNo.Text = Nothing
        End If
        ' The current print row is the first row of the range; an out-of-range customIndexStart
        ' throws here.
        PD_DATAROW_PRINT = PD_DATATABLE_PRINT.Rows(customIndexStart)

        ''指示No_CD
        '名寄CD判断
        If PD_SYSTEM_SETTING.sNinusiCDField <> "" Then
            Dim nIndex As Integer
            Dim sTYPE As String
            Dim sLENG As String
            ' The first two characters of sNinusiCDField are skipped and the rest is parsed as a
            ' row index into PD_DATATABLE_MASKALL, so "AB3" selects row 3; a non-numeric remainder
            ' throws.
            nIndex = Integer.Parse(PD_SYSTEM_SETTING.sNinusiCDField.Substring(2).ToString)
            sTYPE = PD_DATATABLE_MASKALL.Rows(nIndex).Item("F_Type").ToString
            ' A field typed "数値" is right-aligned; every other type is left-aligned.
            Select Case sTYPE
                Case "数値"
                    textNinusiNo.TextAlign = HorizontalAlignment.Right
                Case Else
                    textNinusiNo.TextAlign = HorizontalAlignment.Left
            End Select
            '長さ
            sLENG = PD_DATATABLE_MASKALL.Rows(nIndex).Item("F_Leng").ToString
            ' VB treats Nothing as an empty string here, so an empty F_Leng skips sizing. With
            ' "10", the box accepts 10 characters and is as wide as 11 characters in the form
            ' font.
            If sLENG <> Nothing Then
                textNinusiNo.MaxLength = CInt(sLENG)
                textNinusiNo.Width = PF_FORM_STRINGSIZE(Me, Me.Font, CInt(sLENG) + 1, "").Width
                labelNinusiNo.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelNinusiNo"), "Text" & PF_XMLSTRING_INDEX("CD"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            End If
        End If
        ' These two menu codes hide the history checkbox.
        Select Case PD_SYORI.sMenuRet
            Case "MS0301", "MS0401"
                Me.checkHistory.Visible = False
        End Select

        checkSearch.Visible = True
        checkPrintCheck.Visible = False


        'イベント紐付け
        If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
        ' Click handlers follow the surface kept above: 0 wires the preview control and 2 wires
        ' the picture box. Other values get no handler, even though the Case Else branch above
        ' keeps the preview control.
        Select Case PD_SYSTEM_SETTING.sPreviewMenu
            Case 0
                AddHandler Me.prtPreview.MouseClick, AddressOf prtPreview_MouseClick
            Case 2
                AddHandler Me.picturePrint.MouseClick, AddressOf picturePrint_MouseClick

        End Select
        With comboPrinter
            .DrawMode = DrawMode.OwnerDrawFixed
            .DropDownStyle = ComboBoxStyle.DropDown
        End With

        Select Case PD_SYORI.sMenuRet
            Case "MS0601"
                '一括印刷
                S_DATATABLE_SELECT = New DataTable
                S_DATATABLE_SELECT = PD_DATATABLE_PRINT.Copy
                Call S_GridFormList()
                ' These lines override the height and width that S_GridFormList has just set: the
                ' height fills the form below the grid less 55 pixels, and the width matches
                ' textPrinter.
                gridFormList.Height = Me.Size.Height - gridFormList.Location.Y - 55
                gridFormList.Width = textPrinter.Width
                labelLayout.Visible = True
                gridFormList.Visible = True
                checkPrintCheck.Visible = True
                checkPrintCheck.Checked = True
            Case Else
                labelLayout.Visible = False
                gridFormList.Visible = False
        End Select
        '自動印刷実行
        If PD_AUTORUN_SETTING.sPrint = "ON" Then
            ' Each grid row (one layout) is made current and then printed over the whole print
            ' table. From the second row on, the user is asked first: Cancel turns off auto mode,
            ' auto-print and shutdown and stops; No skips that layout; any other answer prints it.
            For i = 0 To gridFormList.RowCount - 1
                gridFormList.CurrentCell = gridFormList(0, i)
                '2明細目以降
                If i > 0 Then
                    With PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                         "DspMessage", Me.Name,
                                         "Function", "Item" & PF_XMLSTRING_INDEX("PrintGo"),
                                         "MsgBox" & PF_XMLSTRING_INDEX("fRListNextFormRun"),
                                         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        ' The _NAME_ placeholder is replaced by the layout name from the grid's
                        ' first column, padded with one space on each side.
                        Select Case MsgBox(.sMSGTEXT.Replace("_NAME_", " " & gridFormList.Rows(i).Cells(0).Value.ToString & " ") & vbCrLf & PD_FONTNOTHING,
                                           .sMSGSTYLE, .sMSGTITLE)
                            Case MsgBoxResult.Cancel
                                PD_AUTORUN_SETTING.sAutoMode = ""
                                PD_AUTORUN_SETTING.sPrint = "OFF"
                                PD_AUTORUN_SETTING.sShutdown = "OFF"
                                Exit For
                            Case MsgBoxResult.No
                                Continue For
                        End Select
                    End With
                End If
                ' Each run covers every row of the print table; with 25 rows, that is 0 to 24.
                S_IDXSTART = 0
                S_IDXEND = PD_DATATABLE_PRINT.Rows.Count - 1
                S_RET_PRINTGO(False, 0)
            Next 'データグリッドビューの行数

        End If
        ' After a Cancel above, sShutdown is already "OFF", so the form stays open.
        If PD_AUTORUN_SETTING.sShutdown = "ON" Then S_FUNCTION_RET("Close")
    End Sub
    ''' <summary>
    ''' Fills gridFormList with one row per distinct layout name and its row count. Rows of the
    ''' print table are sorted by the layout column and consecutive equal names are counted; for
    ''' example, sorted names A, A, B give (A,2) and (B,1). An empty print table throws at the
    ''' first-row read.
    ''' </summary>
    Private Sub S_GridFormList()
        Dim GridTable As New DataTable
        'columns
        Dim strColumns As String
        strColumns = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("FormName"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        Dim strCntColumn As String
        strCntColumn = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("DataCount"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        GridTable.Columns.Add(strColumns, Type.GetType("System.String"))
        GridTable.Columns.Add(strCntColumn, Type.GetType("System.Int32"))
        'Rows
        Dim namePrev As String
        Dim cntLayout As Integer
        Dim drNewLayout As DataRow
        Dim drLayouts() As DataRow
        ' A null filter selects all rows; sorting by the layout column places equal names next to
        ' each other, which the run-counting loop depends on.
        drLayouts = PD_DATATABLE_PRINT.Select(Nothing, PD_SYSTEM_SETTING.sPrintLayoutName)

        namePrev = drLayouts(0).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString
        cntLayout = 0


        For i As Integer = 0 To drLayouts.Count - 1

            ' A name change ends the current run: the previous name and its count are written out,
            ' and counting restarts for the new name.
            If namePrev <> drLayouts(i).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString Then
                drNewLayout = GridTable.NewRow()
                drNewLayout.Item(strColumns) = namePrev
                drNewLayout.Item(strCntColumn) = cntLayout
                GridTable.Rows.Add(drNewLayout)

                cntLayout = 0
                namePrev = drLayouts(i).Item(PD_SYSTEM_SETTING.sPrintLayoutName).ToString

            End If
            cntLayout = cntLayout + 1
            ' During the first run namePrev is the first sorted name, so an empty customLayoutName
            ' becomes that name.
            If "" = customLayoutName Then
                customLayoutName = namePrev
            End If
        Next

        ' The loop only writes a run when the name changes, so the final run is added here.
        drNewLayout = GridTable.NewRow()
        drNewLayout.Item(strColumns) = namePrev
        drNewLayout.Item(strCntColumn) = cntLayout
        GridTable.Rows.Add(drNewLayout)

        gridFormList.DataSource = GridTable
        Dim GridFormListWidth As Integer
        GridFormListWidth = 0
        With gridFormList
            'フォント
            .Font = New Font(PD_FONT_LIST.Name, 10)
            'ヘッダー文字サイズ
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' Header height is 1.2 times the font height; the product is converted implicitly to
            ' an integer.
            .ColumnHeadersHeight = .Font.Height * 1.2
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .RowTemplate.Height = .Font.Height

            'datagridviewに行追加、変更、削除を無効にする
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .ReadOnly = True
            ' The count column is three font heights wide. The name column takes the remaining
            ' grid width, less the first cell's left offset (the row header) and 5 pixels.
            .Columns.Item(1).Width = .Font.Height * 3
            .Columns.Item(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Item(0).Width = (.Width - .Columns.Item(1).Width) - .GetCellDisplayRectangle(0, .CurrentCell.RowIndex, False).Left - 5
            .Height = ClientSize.Height - .Top
            For i As Integer = 0 To .ColumnCount - 1
                GridFormListWidth = GridFormListWidth + .Columns(i).Width
            Next
            GridFormListWidth = GridFormListWidth + .RowHeadersWidth
            ' The final width is the column widths plus the row header, plus room for a vertical
            ' scrollbar and a 10-pixel margin.
            .Width = GridFormListWidth + SystemInformation.VerticalScrollBarWidth + 10
        End With
    End Sub
    Private Sub fncMenu_Click(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' Each wired item's Tag selects the action; a Tag other than "PrintGo" or "Close" does
        ' nothing, and an item without a Tag throws here.
        S_FUNCTION_RET(DirectCast(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        ' Exceptions from either action are reported to the user by the Catch below.
        Try

            Select Case strRetSyori
                Case "PrintGo"
                    ' Before printing, any previous S_ARRYID is cleared and the range is reset to
                    ' the caller's indices.
                    textFormNo.Focus()
                    S_ARRYID = Nothing
                    S_IDXSTART = customIndexStart
                    S_IDXEND = customIndexEnd
                    Select Case PD_SYORI.sMenuRet
                        ' The batch menu repeats the auto-run loop from Load, except that Cancel
                        ' only stops the loop and leaves the auto-run settings unchanged.
                        Case "MS0601"
                            For i As Integer = 0 To gridFormList.RowCount - 1
                                gridFormList.CurrentCell = gridFormList(0, i)
                                '2明細目以降
                                If i > 0 Then
                                    With PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                                         "DspMessage", Me.Name,
                                                         "Function", "Item" & PF_XMLSTRING_INDEX("PrintGo"),
                                                         "MsgBox" & PF_XMLSTRING_INDEX("fRListNextFormRun"),
                                                         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                                        Select Case MsgBox(.sMSGTEXT.Replace("_NAME_", " " & gridFormList.Rows(i).Cells(0).Value.ToString & " ") & vbCrLf & PD_FONTNOTHING,
                                                           .sMSGSTYLE, .sMSGTITLE)
                                            Case MsgBoxResult.Cancel
                                                Exit For
                                            Case MsgBoxResult.No
                                                Continue For
                                        End Select
                                    End With
                                End If
                                S_IDXSTART = 0
                                S_IDXEND = PD_DATATABLE_PRINT.Rows.Count - 1
                                S_RET_PRINTGO(False, 0)
                            Next 'データグリッドビューの行数
                        Case Else
                            ' Other menus print the single range customIndexStart..customIndexEnd.
                            Call S_RET_PRINTGO(False, 0)
                    End Select

                Case "Close"
                    ' Close is followed by an explicit Dispose of the form.
                    Me.Close()
                    MyBase.Dispose()

            End Select
        Catch ex As Exception
            '例外が発生した時の処理
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        End Try
    End Sub
End Class
