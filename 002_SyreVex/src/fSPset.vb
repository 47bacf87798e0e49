' Lists the print forms, or list forms when PD_SYORI.sMenuRet is "MS8201", in a grid built from
' the display-message XML, and runs the commands that create, rename, copy, lay out, delete,
' renumber and re-tune them. In "MS8201" mode the queries target PLTable, PLPrinter and
' PLImg#####, otherwise PPTable, PPPrinter and PPImg#####. A form number ties one master row to
' its printer-setting rows and to an image table named by prefix plus the number in five digits,
' so changing a number must move all three. S_GRIDLIST fills columns 2-3 from the
' DefaultCheck=True setting and columns 4-5 from a DefaultCheck=False one, painting them red when
' they cannot be used. Menu items reach S_FUNCTION_RET through fncMenu_Click by their Tag, and
' copy/paste of printer settings keeps its data in the S_COPY_ fields between two separate popup
' commands.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Xml


Friend Class fSPset
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Image table name built by S_RET_EDIT from "PPImg" or "PLImg" plus the five-digit form
    ''' number, e.g. "PLImg00012" for list form 12.
    ''' </summary>
    Dim strImgName As String

    ''' <summary>
    ''' Name of the grid control, read from the XML at load. Methods reach the grid through
    ''' Me.Controls(S_DGVITEM), so this must be set and the grid added before S_GRIDLIST or any
    ''' handler runs.
    ''' </summary>
    Dim S_DGVITEM As String = ""
    ''' <summary>
    ''' Set to True at the end of FormClosing so that the Deactivate raised while the form closes
    ''' leaves the main menu items enabled.
    ''' </summary>
    Dim S_CLOSECHEACK As Boolean = False
    Dim S_TBLDEF As DataTable
    Dim S_TBLSCD As DataTable
    ''' <summary>
    ''' Field initializers run when the form object is constructed, so PD_SYSTEM_SETTING must
    ''' already hold sDataFolder and sMdbName by then; the result is "&lt;data
    ''' folder&gt;_PrinterSetting\&lt;mdb name&gt;\".
    ''' </summary>
    Dim S_FOLDER As String = PD_SYSTEM_SETTING.sDataFolder & "_PrinterSetting\" & PD_SYSTEM_SETTING.sMdbName & "\"

    ''' <summary>
    ''' Printer name from the last driver copy. popMenu_Opening enables "DriverPasting" only while
    ''' this is non-empty, so it doubles as the flag that a driver copy exists.
    ''' </summary>
    Dim S_COPY_PRINTERNAME As String = ""
    Dim S_COPY_PAPERNAME As String = ""
    Dim S_COPY_SOURCENAME As String = ""
    ''' <summary>
    ''' Raw DEVMODE bytes copied from the DriverData column by S_RET_DRIVERGET and written back
    ''' unchanged by S_RET_DRIVERSET.
    ''' </summary>
    Dim S_COPY_DRIVER As Byte() = Nothing
    ''' <summary>
    ''' Detached copy of a whole printer-setting row taken by S_RET_PRINTERGET. "PrinterPasting" is
    ''' enabled only while this is not Nothing.
    ''' </summary>
    Dim S_COPY_ROW As DataRow = Nothing

    ''' <summary>
    ''' Every handle from OpenPrinter here is released with ClosePrinter right after the size query.
    ''' DocumentProperties called with fMode 0 and zero output and input pointers returns the byte
    ''' size of the driver's full DEVMODE, which is the number the stored blobs are compared
    ''' against.
    ''' </summary>
    <DllImport("winspool.drv", EntryPoint:="OpenPrinterW", CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Unicode, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function OpenPrinter(ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="ClosePrinter", CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Unicode, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function
    <DllImport("winspool.Drv", EntryPoint:="DocumentPropertiesW", CallingConvention:=CallingConvention.StdCall, CharSet:=CharSet.Unicode, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function DocumentProperties(ByVal hWnd As IntPtr, ByVal hPrinter As IntPtr, <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String, ByVal pDevModeOutput As IntPtr, ByVal pDevModeInput As IntPtr, ByVal fMode As Integer) As Integer
    End Function
    ''' <summary>
    ''' GlobalLock, GlobalUnlock and GlobalFree serve the HDEVMODE handles returned by
    ''' PrinterSettings.GetHdevmode in S_RET_PAPERRESET; the caller owns those handles and must
    ''' unlock and free each one.
    ''' </summary>
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GlobalLock(ByVal hmem As IntPtr) As IntPtr
    End Function
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GlobalFree(ByVal hmem As IntPtr) As Integer
    End Function
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GlobalUnlock(ByVal hMem As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Appends one CSV line for S_RET_DRIVERCHECK: form number, form name, printer name, the
    ''' driver's DEVMODE size, then the stored blob length. Example: a 1,200-byte blob on a driver
    ''' reporting 1,500 gives "3,Name,PrinterA,1500,1200". Nothing is written when the blob is
    ''' Nothing or the printer cannot be opened.
    ''' </summary>
    Private Sub S_PROPETYSIZEOUT(bPropety() As Byte, sPrnNam As String, sRptName As String, sRptNo As String)

        If bPropety Is Nothing Then Exit Sub

        Dim hPrinter As IntPtr = System.IntPtr.Zero
        Dim pPrintDoc As New PrintDocument

        pPrintDoc.PrinterSettings.PrinterName = sPrnNam

        If OpenPrinter(sPrnNam, hPrinter, System.IntPtr.Zero) Then

            ' With a zero output buffer and fMode 0 the call only measures; nothing is read from
            ' or written to the printer.
            Dim pDevModeSize As Integer = DocumentProperties(Me.Handle, hPrinter, sPrnNam, System.IntPtr.Zero, System.IntPtr.Zero, 0)

            ClosePrinter(hPrinter)

            ' The name is date-stamped and matches S_RET_DRIVERCHECK's path, so the header line
            ' written there and these lines land in the same daily file. The True argument opens
            ' it for appending.
            Dim strCsvPath As String = PD_SYSTEM_SETTING.sWorkFolder & "\_" & Now.ToString("yyyyMMdd") & "-ドライバプロパティサイズ比較.csv"
            Dim strRec As String = Nothing
            Using objWS As New System.IO.StreamWriter(strCsvPath, True, System.Text.Encoding.GetEncoding("shift_jis"))
                strRec = sRptNo & "," & sRptName & "," & sPrnNam & "," & pDevModeSize.ToString & "," & bPropety.Length.ToString
                objWS.WriteLine(strRec)
                objWS.Close()
            End Using


        End If


        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns True when the stored DEVMODE blob is no longer than the size the installed driver
    ''' reports, and False when the blob is Nothing, the printer cannot be opened, or the blob is
    ''' longer. S_GRIDLIST and S_RET_EDIT treat False as unusable settings: red cells, or a refused
    ''' layout edit.
    ''' </summary>
    Private Function F_PROPETYSIZE(bPropety() As Byte, sPrnNam As String) As Boolean

        If bPropety Is Nothing Then Return False

        Dim hPrinter As IntPtr = System.IntPtr.Zero
        Dim pPrintDoc As New PrintDocument

        pPrintDoc.PrinterSettings.PrinterName = sPrnNam

        Try
            If OpenPrinter(sPrnNam, hPrinter, System.IntPtr.Zero) Then

                Dim pDevModeSize As Integer = DocumentProperties(Me.Handle, hPrinter, sPrnNam, System.IntPtr.Zero, System.IntPtr.Zero, 0)

                ClosePrinter(hPrinter)

                ' Example: a 1,700-byte blob against a driver size of 1,500 returns False; equal
                ' lengths pass. If the size call fails and returns a negative number, any
                ' non-empty blob is longer and the check fails.
                If bPropety.Length > pDevModeSize Then Return False


            Else
                Return False

            End If
        Catch ex As DllNotFoundException
            ' No winspool on this host (Mono): no driver DEVMODE to measure the blob against, so it
            ' is let through; printing applies the row's named paper, tray and orientation.
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Produces the text for the "OS size" CSV column when no blob is stored: the driver's DEVMODE
    ''' size as digits, or a Japanese message when the printer is not installed or cannot be opened.
    ''' </summary>
    Private Function F_PROPETYGETSIZE(sPrnNam As String) As String

        If PF_PRINTERCHECK(sPrnNam) = False Then Return "プリンタがインストールされていません。"

        Dim hPrinter As IntPtr = System.IntPtr.Zero
        Dim pPrintDoc As New PrintDocument

        pPrintDoc.PrinterSettings.PrinterName = sPrnNam

        If OpenPrinter(sPrnNam, hPrinter, System.IntPtr.Zero) Then

            Dim pDevModeSize As Integer = DocumentProperties(Me.Handle, hPrinter, sPrnNam, System.IntPtr.Zero, System.IntPtr.Zero, 0)

            ClosePrinter(hPrinter)

            Return pDevModeSize.ToString

        Else

            Return "プリンタ情報が取得できません。"

        End If


    End Function

    ''' <summary>
    ''' Re-enables the top-level items of the shared main-window menu whenever this form becomes
    ''' active. The loop variable is typed ToolStripMenuItem, so every top-level item must be one.
    ''' </summary>
    Private Sub fSPset_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        Dim objMenuStrip As ToolStripMenuItem
        For Each objMenuStrip In FMMain.FncMenu.Items
            With objMenuStrip
                .Enabled = True
            End With
        Next objMenuStrip

    End Sub

    Private Sub fSPset_Deactivate(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate

        Dim objMenuStrip As ToolStripMenuItem

        ' Once FormClosing has set the flag, deactivation stops touching the menu; FormClosed then
        ' enables the items again.
        If S_CLOSECHEACK = True Then Exit Sub

        ' The menu built at load belongs to this form's commands, so its items are disabled while
        ' another window is active.
        For Each objMenuStrip In FMMain.FncMenu.Items
            With objMenuStrip
                .Enabled = False
            End With
        Next objMenuStrip

    End Sub

    ''' <summary>
    ''' Builds the form: window title, main menu, popup menu and grid columns from the XML, then the
    ''' first grid fill, event hookups and sizing. On Error Resume Next means any failing statement
    ''' is skipped and loading continues. A missing XML node, for example, leaves the title unset
    ''' instead of stopping the load.
    ''' </summary>
    Private Sub fmPset_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        Dim strMenuNO As String
        Dim strMenuNM As String

        Dim iMaxWidth As Integer = 0

        MdiParent = FMMain
        ' The window stays minimized while controls are created and the grid is filled, and is
        ' restored near the end of the load.
        WindowState = FormWindowState.Minimized

        Me.Font = PD_FONT_POPUP
        PS_DSPFONTSIZE(Me)

        ' "MS8201" selects the list variant of the title; any other value uses the form variant.
        ' The same test picks PL or PP tables throughout.
        If PD_SYORI.sMenuRet = "MS8201" Then

            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("List")).InnerText

            strMenuNO = "ﾘｽﾄNo"
            strMenuNM = "ﾘｽﾄ名"

        Else

            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("Form")).InnerText

            strMenuNO = "書式No"
            strMenuNM = "書式名"

        End If

        'Menu Setting
        If PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, "", FMMain.FncMenu, True) = False Then
            ' A failed menu build only shows this message; loading carries on with whatever items
            ' the menu has.
            Call MsgBox("Function Set Err")
        End If

        'Function set
        With FMMain.FncMenu
            ' Hooks fncMenu_Click to each top-level item and its direct drop-down items, but not
            ' to deeper levels. The handler reads the item's Tag as the command key, so each
            ' hooked item needs a Tag.
            For i As Integer = 0 To .Items.Count - 1
                '事象にFncMenu.Click()イベントハンドラ関数を関連付け指定
                AddHandler .Items(i).Click, AddressOf fncMenu_Click
                For j As Integer = 0 To CType(.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                    '事象にFncMenu.Click()イベントハンドラ関数を関連付け指定
                    AddHandler CType(.Items(i), ToolStripMenuItem).DropDownItems(j).Click, AddressOf fncMenu_Click
                Next
            Next i
        End With

        ' The menu form is closed while this form is open; FormClosed calls FMMenu.Show() to bring
        ' it back.
        FMMenu.Close()
        FMMenu.Dispose()

        '右クリックメニュー名称セット
        PF_POPMENUSET(popMenu, PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSPset", "PopMenu", "Item")

        '諸設定グリッド追加・設定
        S_DGVITEM = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView", "Name")

        ' The grid is a CS_DATAGRIDVIEW added under the XML-supplied name, so every later lookup
        ' by S_DGVITEM finds this instance.
        Dim ctlCustomGridView As CS_DATAGRIDVIEW = New CS_DATAGRIDVIEW
        ctlCustomGridView.Dock = DockStyle.Fill
        ctlCustomGridView.Name = S_DGVITEM
        Me.Controls.Add(ctlCustomGridView)

        With CType(Me.Controls(S_DGVITEM), DataGridView)

            .ScrollBars = ScrollBars.Both
            .Font = Me.Font

            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            ' Header height is 1.2 times the text height and row height is text height plus 4, so
            ' both follow the popup font set above.
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(.Font) * 1.2)
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray

            'Grid列セット
            .RowTemplate.Height = PF_TEXTHEIGHT(.Font) + 4

            'Column Cration
            Dim _xmlColumnList As XmlNodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "DataGridView", "Field")

            Dim _xmlColumnElement As XmlElement
            ' Each Field element becomes one column, in XML order. The code uses fixed indexes (0
            ' FormNo, 1 FormName, 2 PrinterName, 3 PaperName, 4 PrinterName2, 5 PaperName2) and
            ' also column names such as "Invisible", so the XML must keep that order and those
            ' names.
            For i As Integer = 0 To _xmlColumnList.Count - 1 Step 1

                _xmlColumnElement = _xmlColumnList(i)

                'Column Style Create
                Select Case _xmlColumnElement.GetAttribute("Style")
                    ' ComboBox columns take their choices from the Field's Item children.
                    ' DisplayStyle Nothing hides the drop-down button, so the cell looks like text
                    ' until it is edited.
                    Case "ComboBox"

                        Dim dgCombo As New DataGridViewComboBoxColumn
                        Dim xmlChildNodeList As XmlNodeList = _xmlColumnElement.GetElementsByTagName("Item")

                        For j As Integer = 0 To xmlChildNodeList.Count - 1 Step 1
                            dgCombo.Items.Add(xmlChildNodeList(j).InnerText)
                        Next
                        dgCombo.FlatStyle = FlatStyle.Flat
                        dgCombo.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                        .Columns.Add(dgCombo)


                    ' Any other or missing Style attribute becomes a plain text column.
                    Case Else

                        Dim dgText As New DataGridViewTextBoxColumn

                        .Columns.Add(dgText)

                End Select

                'Header Style
                With .Columns(i)
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                    ' Reads the Field's child elements by name: Name, Text, Mapping, Digit,
                    ' Alignment, ToolTip and ReadOnly. Unknown elements are ignored.
                    For j As Integer = 0 To _xmlColumnList(i).ChildNodes.Count - 1 Step 1
                        Select Case _xmlColumnList(i).ChildNodes(j).Name
                            Case "Name"
                                .Name = _xmlColumnList(i).ChildNodes(j).InnerText
                            Case "Text"
                                .HeaderText = _xmlColumnList(i).ChildNodes(j).InnerText
                            Case "Mapping"
                                .DataPropertyName = _xmlColumnList(i).ChildNodes(j).InnerText
                            Case "Digit"
                                ' A Digit of 0 hides the column. Otherwise the width is the pixel
                                ' size PF_FORM_STRINGSIZE returns for that many characters, and
                                ' visible widths add up in iMaxWidth to size the form. A
                                ' non-numeric Digit makes CInt fail, and On Error Resume Next
                                ' skips that statement.
                                If CInt(_xmlColumnList(i).ChildNodes(j).InnerText) = 0 Then
                                    .Visible = False
                                Else

                                    Dim szFont As Size = PF_FORM_STRINGSIZE(Me, CType(Me.Controls(S_DGVITEM), DataGridView).Font, CInt(_xmlColumnList(i).ChildNodes(j).InnerText))
                                    .Width = szFont.Width

                                    iMaxWidth += .Width
                                    .Visible = True
                                End If

                            Case "Alignment"

                                Select Case _xmlColumnList(i).ChildNodes(j).InnerText
                                    ' Alignment values are the Japanese characters for left,
                                    ' centre and right; any other value keeps the default
                                    ' alignment.
                                    Case "左"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    Case "中"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case "右"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                End Select

                            Case "ToolTip"
                                .ToolTipText = _xmlColumnList(i).ChildNodes(j).InnerText

                            Case "ReadOnly"


                                ' Only the text "1" makes a column read-only; any other value,
                                ' including empty, leaves it editable.
                                If _xmlColumnList(i).ChildNodes(j).InnerText = "1" Then
                                    .ReadOnly = True
                                Else
                                    .ReadOnly = False
                                End If

                        End Select

                        'Sort Disenable
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                    Next

                End With
            Next

        End With

        ' The first fill must come after column creation, because S_GRIDLIST writes cells by
        ' column name.
        S_GRIDLIST()

        '印刷設定
        With CType(Me.Controls(S_DGVITEM), DataGridView)
            ' Grid handlers are attached after the first fill, so the rows added during loading
            ' raise none of them.
            AddHandler .CellMouseDoubleClick, AddressOf grdRecd_DoubleClick
            AddHandler .KeyDown, AddressOf grdRecd_KeyDown
            AddHandler .CellMouseUp, AddressOf grdRecd_CellMouseUp

            ' The row-header width is added so the form can show every visible column without a
            ' horizontal scroll.
            iMaxWidth += .RowHeadersWidth
        End With


        '右クリックメニューイベント追加
        With popMenu
            ' Separators and other non-menu items in the popup are skipped by the TypeOf test;
            ' menu items and their direct drop-downs share fncMenu_Click with the main menu.
            For i As Integer = 0 To .Items.Count - 1 Step 1

                If TypeOf .Items(i) Is ToolStripMenuItem Then

                    AddHandler .Items(i).Click, AddressOf fncMenu_Click

                    For j As Integer = 0 To DirectCast(.Items(i), ToolStripMenuItem).DropDownItems.Count - 1

                        AddHandler DirectCast(.Items(i), ToolStripMenuItem).DropDownItems(j).Click, AddressOf fncMenu_Click

                    Next

                End If

            Next

        End With

        WindowState = FormWindowState.Normal

        ' Example: visible column widths adding up to 700 plus a 41-pixel row header give 741, so
        ' the form is 791 by 600. If the main window's client area is 700 wide, the width is cut
        ' to 600.
        Me.Size = New Size(iMaxWidth + 50, 600)
        If Me.Width > FMMain.ClientSize.Width Then Me.Width = FMMain.ClientSize.Width - 100
        Me.Location = New Point(10, 10)

        ' PD_PRINTIMAGE_COPY is cleared when this form opens and again when it closes.
        PD_PRINTIMAGE_COPY = Nothing

    End Sub

    ''' <summary>
    ''' Sets the popup items just before it opens. Copy commands are disabled on an empty cell or a
    ''' red one (missing driver data, missing printer or oversized blob). Paste commands depend only
    ''' on whether a copy has been taken. It relies on CurrentCell being set, which
    ''' grdRecd_CellMouseUp does before showing the menu.
    ''' </summary>
    Private Sub popMenu_Opening(sender As Object, e As CancelEventArgs) Handles popMenu.Opening
        With CType(Me.Controls(S_DGVITEM), DataGridView)

            If "" = .CurrentCell.FormattedValue.ToString OrElse Color.Red = .CurrentCell.Style.ForeColor Then
                popMenu.Items("DriverCopy").Enabled = False
                popMenu.Items("PrinterCopy").Enabled = False
            Else

                popMenu.Items("DriverCopy").Enabled = True
                popMenu.Items("PrinterCopy").Enabled = True
            End If

            ' Driver paste depends on S_COPY_PRINTERNAME alone, so copying a row with an empty
            ' printer name leaves it disabled.
            If "" = S_COPY_PRINTERNAME Then
                popMenu.Items("DriverPasting").Enabled = False
            Else
                popMenu.Items("DriverPasting").Enabled = True
            End If

            If S_COPY_ROW Is Nothing Then
                popMenu.Items("PrinterPasting").Enabled = False
            Else
                popMenu.Items("PrinterPasting").Enabled = True
            End If

        End With
    End Sub

    '**************************************************************
    '　印刷書式設定　新規
    '　印刷書式設定　変更
    '　印刷書式設定　編集
    '　印刷書式設定　印刷設定
    '　印刷書式設定　レイアウト設定
    '**************************************************************

    Private Sub S_RET_ADDNEW()

        ' Opens DsPrintFormNew in mode 0 to create a form. On OK it reloads the grid, selects the
        ' row whose column 0 equals the new FormNo (compared as text), and goes straight into the
        ' layout editor. Any exception is swallowed, so a failure just leaves the grid as it is.
        Try

            Dim DsPrintFormEdit As DsPrintFormNew = New DsPrintFormNew
            DsPrintFormEdit.CS_Syori = 0
            If DialogResult.OK = DsPrintFormEdit.ShowDialog(Me) Then
                '一覧再ロード
                S_GRIDLIST()
                'カレント行セット
                With CType(Me.Controls(S_DGVITEM), DataGridView)
                    With CType(Me.Controls(S_DGVITEM), DataGridView)
                        For i As Integer = 0 To .Rows.Count - 1
                            If .Rows(i).Cells(0).Value.ToString = DsPrintFormEdit.CS_DataRows("FormNo").ToString Then
                                .CurrentCell = .Rows(i).Cells(0)
                                Exit For
                            End If
                        Next
                    End With
                End With
                'レイアウト
                S_RET_EDIT()
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens dSPrintFormCopy on the current form. When it returns OK, customSyori "Change" moves
    ''' the form to the number and name the dialog returns, and "Copy" duplicates it under them.
    ''' Example of Change from 3 to 12: PPImg00003 is copied to PPImg00012 and dropped, PPPrinter
    ''' rows with PFormNo 3 get 12 and the new name, and the PPTable row FormNo 3 becomes 12.
    ''' </summary>
    Private Sub S_RET_CHANGE()

        Dim iFNO As Integer = 0
        Dim sFNAM As String = ""
        Dim ImgTable As String = ""
        Dim PrintTable As String = ""
        Dim PrintImgTable As String = ""
        Dim PrinterTable As String = ""
        Dim PrinterNewImgTable As String = ""

        ' With no rows there is no current row to read, so the method stops before opening the
        ' dialog.
        If CType(Me.Controls(S_DGVITEM), DataGridView).Rows.Count < 1 Then
            MessageBox.Show("印刷書式がありません。", PD_APPTITLE)
            Exit Sub
        End If

        Dim dSPCom As New dSPrintFormCopy

        '現在行の情報を取得
        With CType(Me.Controls(S_DGVITEM), DataGridView)
            ' Column 0 text is converted to Integer implicitly here, so it must hold a whole
            ' number.
            iFNO = .Rows(.CurrentRow.Index).Cells(0).Value.ToString()
            sFNAM = .Rows(.CurrentRow.Index).Cells(1).Value.ToString()
        End With

        'パラメータセット
        dSPCom.customFormNo = iFNO
        dSPCom.customFormName = sFNAM

        If DialogResult.OK = dSPCom.ShowDialog(Me) Then
            '変更
            Select Case dSPCom.customSyori
                Case "Change"
                    '変更
                    If iFNO <> dSPCom.customFormNo Then

                        PrintTable = "PPImg"
                        If PD_SYORI.sMenuRet = "MS8201" Then PrintTable = "PLImg"

                        PrintImgTable = PrintTable & Format(dSPCom.customFormNo, "00000")
                        ' Existence is taken before SELECT INTO. The move is abandoned if the
                        ' target table already existed, or if it still does not exist afterwards.
                        ' In both cases the old table and all rows stay as they were.
                        Dim bImgExists As Boolean = PF_TABLEEXISTS(PrintImgTable)
                        PD_SQLWORK = "SELECT * INTO " & PrintImgTable & " FROM " & PrintTable & Format(iFNO, "00000")
                        Call PF_EXECUTENONQUERY(PD_SQLWORK)
                        If bImgExists OrElse PF_TABLEEXISTS(PrintImgTable) = False Then
                            MessageBox.Show("レイアウトデータのコピーができませんでした。", PD_APPTITLE)
                            dSPCom.Dispose()
                            Exit Sub
                        End If

                        ' The copied table is given an AutoNo identity column and a primary key on
                        ' it when either is missing. Errors here are ignored, so the rename
                        ' continues.
                        Try
                            If PF_TABLE_FIELDCHECK(PrintTable & Format(dSPCom.customFormNo, "00000"), "AutoNo") = False Then
                                PD_SQLWORK = "ALTER TABLE " & PrintTable & Format(dSPCom.customFormNo, "00000") & " ADD COLUMN AutoNo INTEGER IDENTITY(1,1)"
                                PF_EXECUTENONQUERY(PD_SQLWORK)
                            End If
                            If PF_TABLE_PRIMARY(PrintTable & Format(dSPCom.customFormNo, "00000")) = False Then
                                PD_SQLWORK = "ALTER TABLE " & PrintTable & Format(dSPCom.customFormNo, "00000") & " ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                                PF_EXECUTENONQUERY(PD_SQLWORK)
                            End If
                        Catch ex As Exception

                        End Try

                        ' The old image table is dropped only after the copy has been confirmed.
                        PD_SQLWORK = "Drop Table " & PrintTable & Format(iFNO, "00000")
                        Call PF_EXECUTENONQUERY(PD_SQLWORK)

                    End If

                    PrinterTable = "PPPrinter"
                    If PD_SYORI.sMenuRet = "MS8201" Then PrinterTable = "PLPrinter"

                    ' Doubling single quotes keeps the name a valid SQL literal: a name A'B is
                    ' written as 'A''B'. The update matches on the old number, so every setting
                    ' row of the form is moved at once.
                    PD_SQLWORK = "Update " & PrinterTable & " Set PFormNo=" & dSPCom.customFormNo & ", PFormName='" & Replace(dSPCom.customFormName, "'", "''") & "'  Where PFormNo=" & iFNO
                    Call PF_EXECUTENONQUERY(PD_SQLWORK)

                    ImgTable = "PPTable"
                    If PD_SYORI.sMenuRet = "MS8201" Then ImgTable = "PLTable"

                    PD_SQLWORK = "Update " & ImgTable & " Set FormNo=" & dSPCom.customFormNo & ", FormName='" & Replace(dSPCom.customFormName, "'", "''") & "'  Where FormNo=" & iFNO
                    Call PF_EXECUTENONQUERY(PD_SQLWORK)
                    '一覧再ロード
                    S_GRIDLIST()
                    'カレントセット
                    With CType(Me.Controls(S_DGVITEM), DataGridView)
                        ' The loop has no Exit For, so if two rows held the same number the last
                        ' one would become current.
                        If 0 < .Rows.Count Then
                            For i As Integer = 0 To .Rows.Count - 1
                                If CInt(.Rows(i).Cells(0).Value.ToString) = dSPCom.customFormNo Then
                                    .CurrentCell = CType(Me.Controls(S_DGVITEM), DataGridView).Item(0, i)
                                End If
                            Next
                        End If
                    End With

                ' Copy leaves the source form in place and makes a new one: the image table is
                ' duplicated, every printer-setting row is re-inserted under the new number and
                ' name, and the master row is re-inserted the same way. Unlike Change, the target
                ' image table's existence is not checked first.
                Case "Copy"
                    'Imageコピー（変更）

                    PrintTable = "PPImg"
                    If PD_SYORI.sMenuRet = "MS8201" Then PrintTable = "PLImg"

                    PD_SQLWORK = "SELECT * INTO " & PrintTable & Format(dSPCom.customFormNo, "00000") & " FROM " & PrintTable & Format(iFNO, "00000")
                    Call PF_EXECUTENONQUERY(PD_SQLWORK)

                    Try
                        If PF_TABLE_FIELDCHECK(PrintTable & Format(dSPCom.customFormNo, "00000"), "AutoNo") = False Then
                            PD_SQLWORK = "ALTER TABLE " & PrintTable & Format(dSPCom.customFormNo, "00000") & " ADD COLUMN AutoNo INTEGER IDENTITY(1,1)"
                            PF_EXECUTENONQUERY(PD_SQLWORK)
                        End If
                        If PF_TABLE_PRIMARY(PrintTable & Format(dSPCom.customFormNo, "00000")) = False Then
                            PD_SQLWORK = "ALTER TABLE " & PrintTable & Format(dSPCom.customFormNo, "00000") & " ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                            PF_EXECUTENONQUERY(PD_SQLWORK)
                        End If
                    Catch ex As Exception

                    End Try

                    PrinterTable = "PPPrinter"
                    If PD_SYORI.sMenuRet = "MS8201" Then PrinterTable = "PLPrinter"

                    'プリンタ情報コピー（追加）
                    PD_SQLWORK = ""
                    ' INSERT ... SELECT copies every setting row of the source form, both the
                    ' default and the others, including the DriverData blob, so the copy prints
                    ' with the same drivers.
                    PD_SQLWORK &= "INSERT INTO " & PrinterTable & "( PFormNo, " & vbCrLf
                    PD_SQLWORK &= "                               PFormName, " & vbCrLf
                    PD_SQLWORK &= "                               SettingNo, " & vbCrLf
                    PD_SQLWORK &= "                               PrinterName, " & vbCrLf
                    PD_SQLWORK &= "                               PaperName, " & vbCrLf
                    PD_SQLWORK &= "                               SourceName, " & vbCrLf
                    PD_SQLWORK &= "                               MarginTop, " & vbCrLf
                    PD_SQLWORK &= "                               MarginLeft, " & vbCrLf
                    PD_SQLWORK &= "                               Landscape, " & vbCrLf
                    PD_SQLWORK &= "                               PaperHeight, " & vbCrLf
                    PD_SQLWORK &= "                               PaperWidht, " & vbCrLf
                    PD_SQLWORK &= "                               ImpositionVartical, " & vbCrLf
                    PD_SQLWORK &= "                               ImpositionHorizontal, " & vbCrLf
                    PD_SQLWORK &= "                               ImpositionCourse, " & vbCrLf
                    PD_SQLWORK &= "                               LabelSizeHeight, " & vbCrLf
                    PD_SQLWORK &= "                               LabelSizeWidth, " & vbCrLf
                    PD_SQLWORK &= "                               SpacingVartical, " & vbCrLf
                    PD_SQLWORK &= "                               SpacingHorizontal, " & vbCrLf
                    PD_SQLWORK &= "                               Rotation, " & vbCrLf
                    PD_SQLWORK &= "                               GridLine, " & vbCrLf
                    PD_SQLWORK &= "                               UserName, " & vbCrLf
                    PD_SQLWORK &= "                               DefaultCheck, " & vbCrLf
                    PD_SQLWORK &= "                               DriverData, " & vbCrLf
                    PD_SQLWORK &= "                               Kushizashi, " & vbCrLf
                    PD_SQLWORK &= "                               Kumisu ) " & vbCrLf
                    PD_SQLWORK &= "SELECT " & dSPCom.customFormNo & " AS PFormNo, " & vbCrLf
                    PD_SQLWORK &= "        '" & Replace(dSPCom.customFormName, "'", "''") & "' AS PFormName, " & vbCrLf
                    PD_SQLWORK &= "        SettingNo, " & vbCrLf
                    PD_SQLWORK &= "        PrinterName, " & vbCrLf
                    PD_SQLWORK &= "        PaperName, " & vbCrLf
                    PD_SQLWORK &= "        SourceName, " & vbCrLf
                    PD_SQLWORK &= "        MarginTop, " & vbCrLf
                    PD_SQLWORK &= "        MarginLeft, " & vbCrLf
                    PD_SQLWORK &= "        Landscape, " & vbCrLf
                    PD_SQLWORK &= "        PaperHeight, " & vbCrLf
                    PD_SQLWORK &= "        PaperWidht, " & vbCrLf
                    PD_SQLWORK &= "        ImpositionVartical, " & vbCrLf
                    PD_SQLWORK &= "        ImpositionHorizontal, " & vbCrLf
                    PD_SQLWORK &= "        ImpositionCourse, " & vbCrLf
                    PD_SQLWORK &= "        LabelSizeHeight, " & vbCrLf
                    PD_SQLWORK &= "        LabelSizeWidth, " & vbCrLf
                    PD_SQLWORK &= "        SpacingVartical, " & vbCrLf
                    PD_SQLWORK &= "        SpacingHorizontal, " & vbCrLf
                    PD_SQLWORK &= "        Rotation, " & vbCrLf
                    PD_SQLWORK &= "        GridLine, " & vbCrLf
                    PD_SQLWORK &= "        UserName, " & vbCrLf
                    PD_SQLWORK &= "        DefaultCheck, " & vbCrLf
                    PD_SQLWORK &= "        DriverData, " & vbCrLf
                    PD_SQLWORK &= "        Kushizashi, " & vbCrLf
                    PD_SQLWORK &= "        Kumisu " & vbCrLf
                    PD_SQLWORK &= "FROM " & PrinterTable & " " & vbCrLf
                    PD_SQLWORK &= "Where " & PrinterTable & ".PFormNo=" & iFNO
                    Call PF_EXECUTENONQUERY(PD_SQLWORK)

                    'Table情報コピー（追加）

                    '新たに追加するテーブルのカレント様式追加処理
                    '印刷レイアウトの場合
                    PrinterTable = "PPTable"
                    ' The list master (PLTable) copies its group, total and section columns. The
                    ' print master (PPTable) copies a shorter column set, so these two statements
                    ' must be kept in step with their own table's columns.
                    If PD_SYORI.sMenuRet = "MS8201" Then

                        PD_SQLWORK = ""
                        PD_SQLWORK &= "insert Into PLTable ( FormNo, " & vbCrLf
                        PD_SQLWORK &= "                                            FormName, " & vbCrLf
                        PD_SQLWORK &= "                                            FormPcnt, " & vbCrLf
                        PD_SQLWORK &= "                                            FormUpdate, " & vbCrLf
                        PD_SQLWORK &= "                                            Renban, " & vbCrLf
                        PD_SQLWORK &= "                                            RepNns, " & vbCrLf
                        PD_SQLWORK &= "                                            LstKbn, " & vbCrLf
                        PD_SQLWORK &= "                                            Class, " & vbCrLf
                        PD_SQLWORK &= "                                            AllHead, " & vbCrLf
                        PD_SQLWORK &= "                                            AllFoot, " & vbCrLf
                        PD_SQLWORK &= "                                            PageHead, " & vbCrLf
                        PD_SQLWORK &= "                                            PageFoot, " & vbCrLf
                        PD_SQLWORK &= "                                            Group1Head, " & vbCrLf
                        PD_SQLWORK &= "                                            Group1Foot, " & vbCrLf
                        PD_SQLWORK &= "                                            Group2Head, " & vbCrLf
                        PD_SQLWORK &= "                                            Group2Foot, " & vbCrLf
                        PD_SQLWORK &= "                                            Group3Head, " & vbCrLf
                        PD_SQLWORK &= "                                            Group3Foot, " & vbCrLf
                        PD_SQLWORK &= "                                            Group4Head, " & vbCrLf
                        PD_SQLWORK &= "                                            Group4Foot, " & vbCrLf
                        PD_SQLWORK &= "                                            Group5Head, " & vbCrLf
                        PD_SQLWORK &= "                                            Group5Foot, " & vbCrLf
                        PD_SQLWORK &= "                                            Details, " & vbCrLf
                        PD_SQLWORK &= "                                            Group1Item, " & vbCrLf
                        PD_SQLWORK &= "                                            Group1Page, " & vbCrLf
                        PD_SQLWORK &= "                                            Group2Item, " & vbCrLf
                        PD_SQLWORK &= "                                            Group2Page, " & vbCrLf
                        PD_SQLWORK &= "                                            Group3Item, " & vbCrLf
                        PD_SQLWORK &= "                                            Group3Page, " & vbCrLf
                        PD_SQLWORK &= "                                            Group4Item, " & vbCrLf
                        PD_SQLWORK &= "                                            Group4Page, " & vbCrLf
                        PD_SQLWORK &= "                                            Group5Item, " & vbCrLf
                        PD_SQLWORK &= "                                            Group5Page, " & vbCrLf
                        PD_SQLWORK &= "                                            TotalItem1, " & vbCrLf
                        PD_SQLWORK &= "                                            TotalItem2, " & vbCrLf
                        PD_SQLWORK &= "                                            TotalItem3, " & vbCrLf
                        PD_SQLWORK &= "                                            TotalItem4, " & vbCrLf
                        PD_SQLWORK &= "                                            TotalItem5, " & vbCrLf
                        PD_SQLWORK &= "                                            NextPrintCheck, " & vbCrLf
                        PD_SQLWORK &= "                                            NextPrintNo, " & vbCrLf
                        PD_SQLWORK &= "                                            UpdateName ) " & vbCrLf
                        PD_SQLWORK &= "Select " & dSPCom.customFormNo & " AS FormNo, " & vbCrLf
                        PD_SQLWORK &= "       '" & Replace(dSPCom.customFormName, "'", "''") & "' AS FormName, " & vbCrLf
                        PD_SQLWORK &= "       FormPcnt, " & vbCrLf
                        PD_SQLWORK &= "       FormUpdate, " & vbCrLf
                        PD_SQLWORK &= "       Renban, " & vbCrLf
                        PD_SQLWORK &= "       RepNns, " & vbCrLf
                        PD_SQLWORK &= "       LstKbn, " & vbCrLf
                        PD_SQLWORK &= "       Class, " & vbCrLf
                        PD_SQLWORK &= "       AllHead, " & vbCrLf
                        PD_SQLWORK &= "       AllFoot, " & vbCrLf
                        PD_SQLWORK &= "       PageHead, " & vbCrLf
                        PD_SQLWORK &= "       PageFoot, " & vbCrLf
                        PD_SQLWORK &= "       Group1Head, " & vbCrLf
                        PD_SQLWORK &= "       Group1Foot, " & vbCrLf
                        PD_SQLWORK &= "       Group2Head, " & vbCrLf
                        PD_SQLWORK &= "       Group2Foot, " & vbCrLf
                        PD_SQLWORK &= "       Group3Head, " & vbCrLf
                        PD_SQLWORK &= "       Group3Foot, " & vbCrLf
                        PD_SQLWORK &= "       Group4Head, " & vbCrLf
                        PD_SQLWORK &= "       Group4Foot, " & vbCrLf
                        PD_SQLWORK &= "       Group5Head, " & vbCrLf
                        PD_SQLWORK &= "       Group5Foot, " & vbCrLf
                        PD_SQLWORK &= "       Details, " & vbCrLf
                        PD_SQLWORK &= "       Group1Item, " & vbCrLf
                        PD_SQLWORK &= "       Group1Page, " & vbCrLf
                        PD_SQLWORK &= "       Group2Item, " & vbCrLf
                        PD_SQLWORK &= "       Group2Page, " & vbCrLf
                        PD_SQLWORK &= "       Group3Item, " & vbCrLf
                        PD_SQLWORK &= "       Group3Page, " & vbCrLf
                        PD_SQLWORK &= "       Group4Item, " & vbCrLf
                        PD_SQLWORK &= "       Group4Page, " & vbCrLf
                        PD_SQLWORK &= "       Group5Item, " & vbCrLf
                        PD_SQLWORK &= "       Group5Page, " & vbCrLf
                        PD_SQLWORK &= "       TotalItem1, " & vbCrLf
                        PD_SQLWORK &= "       TotalItem2, " & vbCrLf
                        PD_SQLWORK &= "       TotalItem3, " & vbCrLf
                        PD_SQLWORK &= "       TotalItem4, " & vbCrLf
                        PD_SQLWORK &= "       TotalItem5, " & vbCrLf
                        PD_SQLWORK &= "       NextPrintCheck, " & vbCrLf
                        PD_SQLWORK &= "       NextPrintNo, " & vbCrLf
                        PD_SQLWORK &= "       UpdateName " & vbCrLf
                        PD_SQLWORK &= "FROM PLTable " & vbCrLf
                        PD_SQLWORK &= "WHERE PLTable.FormNo=" & iFNO

                    Else
                        '印刷の場合
                        PD_SQLWORK = "INSERT INTO PPTable ( FormNo, FormName, FormPcnt, FormUpdate, Renban, RepNns, " _
                                        & "LstKbn, NextPrintNo, NextPrintCheck, UpdateName, Class ) " _
                                        & "SELECT " & dSPCom.customFormNo & " AS FormNo, '" _
                                                    & Replace(dSPCom.customFormName, "'", "''") & "' AS FormName, " _
                                            & "FormPcnt, FormUpdate, Renban, RepNns, " _
                                            & "LstKbn, NextPrintNo, NextPrintCheck, UpdateName, Class " _
                                        & "FROM PPTable WHERE PPTable.FormNo=" & iFNO

                    End If
                    Call PF_EXECUTENONQUERY(PD_SQLWORK)
                    ' As a new form (DsPrintFormNew), the copy gets the template's defaults that a form table the drop job
                    ' copied (SELECT INTO) lacks, without which it would not print (OutputPrinter) or would stop (LinkageSetting).
                    Using wCMD As New OleDb.OleDbCommand("Update " & If(PD_SYORI.sMenuRet = "MS8201", "PLTable", "PPTable") & " Set OutputPrinter = True, LinkageSetting = 0 Where FormNo = ?", PD_connection_DATA)
                        ' OleDb parameters bind by position, so this single "?" takes the new form
                        ' number. PD_connection_DATA must be closed here, because Open on an
                        ' already open OleDbConnection throws.
                        wCMD.Parameters.AddWithValue("?", dSPCom.customFormNo)
                        PD_connection_DATA.Open()
                        wCMD.ExecuteNonQuery()
                        PD_connection_DATA.Close()
                    End Using

                    '一覧再ロード
                    S_GRIDLIST()
                    'カレントセット
                    With CType(Me.Controls(S_DGVITEM), DataGridView)
                        ' The copy is selected by converting column 0 to Integer and comparing it
                        ' with the new number; the first match ends the search.
                        For i As Integer = 0 To .Rows.Count - 1
                            If CInt(.Rows(i).Cells(0).Value) = dSPCom.customFormNo Then
                                .CurrentCell = .Rows(i).Cells(0)
                                Exit For
                            End If
                        Next
                    End With

            End Select
        End If
        ' The dialog is disposed on every path except the early exit in Change, which disposes it
        ' before returning.
        dSPCom.Dispose()


    End Sub


    ''' <summary>
    ''' Opens the layout editor (FSFormat) for the current row, but only if the form's default
    ''' setting row exists, has DriverData, names an installed printer and passes F_PROPETYSIZE. It
    ''' also refuses when an editor with the same title is already open or the image table is
    ''' missing. A form with no default setting row returns without any message.
    ''' </summary>
    Private Sub S_RET_EDIT()
        Dim iFNO As Integer
        Dim PrintFormDefaultSelect As String
        Dim iDefault As Integer

        '書式一覧が0なら終了
        If CType(Me.Controls(S_DGVITEM), DataGridView).Rows.Count < 1 Then
            MessageBox.Show("印刷書式がありません。", PD_APPTITLE)
            Exit Sub
        End If

        '書式番号
        With CType(Me.Controls(S_DGVITEM), DataGridView)
            iFNO = .Rows(.CurrentRow.Index).Cells(0).Value
        End With

        PrintFormDefaultSelect = ""
        iDefault = 0

        Dim sPrinterTable As String = Nothing
        If PD_SYORI.sMenuRet = "MS8201" Then
            sPrinterTable = "PLPrinter"
            PD_SQLWORK = "SELECT * FROM PLPrinter Where DefaultCheck=True And PFormNo = " & iFNO
        Else
            sPrinterTable = "PPPrinter"
            PD_SQLWORK = "SELECT * FroM PPPrinter Where DefaultCheck=True And PFormNo = " & iFNO
        End If

        Dim tbl As New DataTable
        Dim oleDa As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        oleDa.Fill(tbl)
        ' The query keeps only DefaultCheck=True rows, so the first row is the default setting.
        If tbl.Rows.Count > 0 Then
            iDefault = tbl.Rows(0).Item("SettingNo").ToString

            ' VB compares a String with Nothing as if it were "", and a DBNull's ToString is "".
            ' An empty or null DriverData therefore takes this branch.
            If Nothing = tbl.Rows(0).Item("DriverData").ToString Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("SettingNothing"))
                Exit Sub
            ElseIf PF_PRINTERCHECK(tbl.Rows(0).Item("PrinterName").ToString) = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("PrinterNothing"))
                Exit Sub
            ElseIf F_PROPETYSIZE(tbl.Rows(0).Item("DriverData"), tbl.Rows(0).Item("PrinterName").ToString) = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("PropetySize"))
                Exit Sub
            End If
        Else
            Exit Sub
        End If


        Dim strChildFromDefault As String = ""

        If PD_SYORI.sMenuRet = "MS8201" Then
            strChildFromDefault = "リスト設定: "
        Else
            strChildFromDefault = "書式設定: "
        End If

        '現在のカレントセルより書式名を取得
        With CType(Me.Controls(S_DGVITEM), DataGridView)
            ' The title has the form "書式設定: [12] Name", or "リスト設定: ..." in list mode. It is the
            ' key used to detect a duplicate editor and is given to the editor as its Text.
            strChildFromDefault = strChildFromDefault & "[" & .Rows(.CurrentRow.Index).Cells(0).Value.ToString & "] " & .Rows(.CurrentRow.Index).Cells(1).Value.ToString
        End With

        ' A child window with the exact same title means this form is already being edited, so a
        ' second editor is not opened.
        For Each ChildForm As Form In FMMain.MdiChildren
            If ChildForm.Text = strChildFromDefault Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Edit"), "MsgBox" & PF_XMLSTRING_INDEX("Overlap"))
                Exit Sub
            End If
        Next

        Dim fSFRMT As New FSFormat

        ' If the grid is disabled, the editor object is created but never shown.
        If CType(Me.Controls(S_DGVITEM), DataGridView).Enabled Then

            ' This list window is minimized while the editor is in use.
            WindowState = FormWindowState.Minimized
            strImgName = "PPImg"
            If PD_SYORI.sMenuRet = "MS8201" Then strImgName = "PLImg"

            With CType(Me.Controls(S_DGVITEM), DataGridView)
                iFNO = .Rows(.CurrentRow.Index).Cells(0).Value
            End With
            ' Format pads to five digits: form 12 gives "PPImg00012", or "PLImg00012" in list
            ' mode.
            strImgName = strImgName & Format(iFNO, "00000")


            If PF_TABLEEXISTS(strImgName) = True Then

                With CType(Me.Controls(S_DGVITEM), DataGridView)
                    fSFRMT.CS_FormatTable = strImgName
                    fSFRMT.CS_FormNo = iFNO
                    fSFRMT.CS_FormName = .Rows(.CurrentRow.Index).Cells(1).Value.ToString
                End With
                fSFRMT.Owner = Me
                fSFRMT.Show()
                ' The title is set after Show, so it matches the string tested by the duplicate
                ' check above.
                fSFRMT.Text = strChildFromDefault
            Else
                MsgBox("レイアウトデータが不良です。" & vbCrLf & "削除してからもう一度作成してください！")
            End If

        End If
    End Sub

    Private Sub S_RET_DIGITCHECK()
        ' Shows dRProgres in "DigitCheck" mode with this form as its owner. Neither dialog result
        ' leads to further work here.
        Dim dRD As New dRProgres
        dRD.CustomSyori = "DigitCheck"
        dRD.CustomOwnerForm = Me
        If DialogResult.No = dRD.ShowDialog() Then Exit Sub

    End Sub

    ''' <summary>
    ''' Deletes forms: for each one the image table (if it exists), all its printer-setting rows and
    ''' its master row are removed, then its grid row. When whole rows are selected, each gets its
    ''' own confirmation. Otherwise the current row alone is deleted after one confirmation.
    ''' </summary>
    Private Sub S_RET_DELETE()
        Dim iRENBAN As Integer
        Dim sFILNAM As String
        Dim sTABLENAM As String
        Dim dgvGrid As DataGridView
        Dim dgvRow As DataGridViewRow
        Dim rc As PD_XML_MSGBOX_TYPE
        Dim sMSGTEXT As String

        '書式一覧が0なら終了
        If CType(Me.Controls(S_DGVITEM), DataGridView).Rows.Count < 1 Then
            MessageBox.Show("削除する書式がありません。", PD_APPTITLE)
            Exit Sub
        End If

        dgvGrid = CType(Me.Controls(S_DGVITEM), DataGridView)

        If 0 < dgvGrid.SelectedRows.Count Then
            ' A single message template is read once; _NO_ and _NAME_ are replaced per row into a
            ' separate string, so the template stays intact for the next row.
            rc = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("RunMulti"))

            ' Looping from the last selected index down keeps the lower indices valid while rows
            ' are removed from the grid, and so from SelectedRows.
            For j As Integer = dgvGrid.SelectedRows.Count - 1 To 0 Step -1
                dgvRow = dgvGrid.SelectedRows(j)

                '書式番号
                iRENBAN = dgvRow.Cells(0).Value.ToString
                '書式名
                sFILNAM = dgvRow.Cells(1).Value.ToString
                '削除確認
                sMSGTEXT = rc.sMSGTEXT.Replace("_NO_", iRENBAN)
                sMSGTEXT = sMSGTEXT.Replace("_NAME_", sFILNAM)

                ' Cancel stops the whole loop and keeps the forms already deleted; No skips only
                ' this row.
                Select Case MsgBox(sMSGTEXT, rc.sMSGSTYLE, rc.sMSGTITLE)
                    Case MsgBoxResult.Cancel
                        Exit Sub
                    Case MsgBoxResult.No
                        Continue For
                End Select

                sTABLENAM = "PPImg"
                If PD_SYORI.sMenuRet = "MS8201" Then sTABLENAM = "PLImg"
                sTABLENAM = sTABLENAM & iRENBAN.ToString("00000")

                ' The table is dropped only if it exists, but the printer and master deletes run
                ' either way, so a form with a missing image table can still be removed.
                If PF_TABLEEXISTS(sTABLENAM) = True Then
                    PD_SQLWORK = "Drop Table " & sTABLENAM
                    PF_EXECUTENONQUERY(PD_SQLWORK)
                End If

                '設定情報
                sTABLENAM = "PPPrinter"
                If PD_SYORI.sMenuRet = "MS8201" Then sTABLENAM = "PLPrinter"
                PD_SQLWORK = "Delete * From " & sTABLENAM & " Where PFormNo=" & iRENBAN
                PF_EXECUTENONQUERY(PD_SQLWORK)

                '書式マスタ削除
                sTABLENAM = "PPTable"
                If PD_SYORI.sMenuRet = "MS8201" Then sTABLENAM = "PLTable"
                PD_SQLWORK = "Delete * From " & sTABLENAM & " Where FormNo=" & iRENBAN
                PF_EXECUTENONQUERY(PD_SQLWORK)

                ' The grid row is removed directly rather than reloaded, so the other rows keep
                ' their numbers and colours.
                dgvGrid.Rows.Remove(dgvRow)
            Next
        Else

            ' No full rows are selected, so the row of the current cell is the one deleted.
            rc = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))
            '書式番号
            iRENBAN = dgvGrid.Rows(dgvGrid.CurrentCell.RowIndex).Cells(0).Value
            '書式名
            sFILNAM = dgvGrid.Rows(dgvGrid.CurrentCell.RowIndex).Cells(1).Value.ToString

            rc.sMSGTEXT = Replace(rc.sMSGTEXT, "_NO_", iRENBAN)
            rc.sMSGTEXT = Replace(rc.sMSGTEXT, "_NAME_", sFILNAM)

            '削除確認
            If vbNo = MsgBox(rc.sMSGTEXT, rc.sMSGSTYLE, rc.sMSGTITLE) Then
                Exit Sub
            End If

            sTABLENAM = "PPImg"
            If PD_SYORI.sMenuRet = "MS8201" Then sTABLENAM = "PLImg"
            sTABLENAM = sTABLENAM & Format(iRENBAN, "00000")
            If PF_TABLEEXISTS(sTABLENAM) = True Then
                PD_SQLWORK = "Drop Table " & sTABLENAM
                PF_EXECUTENONQUERY(PD_SQLWORK)
            End If

            '設定情報
            sTABLENAM = "PPPrinter"
            If PD_SYORI.sMenuRet = "MS8201" Then sTABLENAM = "PLPrinter"
            PD_SQLWORK = "Delete * From " & sTABLENAM & " Where PFormNo=" & iRENBAN
            PF_EXECUTENONQUERY(PD_SQLWORK)

            '書式マスタ削除
            sTABLENAM = "PPTable"
            If PD_SYORI.sMenuRet = "MS8201" Then sTABLENAM = "PLTable"
            PD_SQLWORK = "Delete * From " & sTABLENAM & " Where FormNo=" & iRENBAN
            PF_EXECUTENONQUERY(PD_SQLWORK)

            dgvGrid.Rows.Remove(dgvGrid.CurrentRow)
        End If

    End Sub

    Private Sub S_RET_PRINTER()

        ' Opens dSPrinterSettingList for the current form. On OK it reloads the grid and
        ' re-selects the form by the "FormNo" column. Errors are shown with Err.Description, which
        ' VB fills from the exception caught.
        Try
            If CType(Me.Controls(S_DGVITEM), DataGridView).Rows.Count < 1 Then
                MessageBox.Show("印刷書式がありません。", PD_APPTITLE)
                Exit Sub
            End If

            Dim dsPSList As New dSPrinterSettingList

            With CType(Me.Controls(S_DGVITEM), DataGridView)
                dsPSList.CS_FormNo = CInt(.Rows(.CurrentRow.Index).Cells(0).Value)
                dsPSList.CS_FormName = .Rows(.CurrentRow.Index).Cells(1).Value.ToString
            End With


            If DialogResult.OK = dsPSList.ShowDialog(Me) Then
                Dim sSETNAM As String = ""
                Dim sPAPNAM As String = ""
                Dim sSORNAM As String = ""

                '一覧再ロード
                S_GRIDLIST()

                'カレントセット
                With CType(Me.Controls(S_DGVITEM), DataGridView)
                    For i As Integer = 0 To .Rows.Count - 1
                        If CInt(.Rows(i).Cells("FormNo").Value) = dsPSList.CS_FormNo Then
                            .CurrentCell = .Item(0, i)
                            Exit For
                        End If
                    Next
                End With

            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Opens DsPrintFormNew in mode 2 to add a printer setting. iSNO is the setting number the
    ''' caller asks for: 1 from columns 2-3, 2 from columns 4-5. On OK the returned printer and
    ''' paper names go into the row, then the stored DriverData for that form and setting is read
    ''' back to pick the colour.
    ''' </summary>
    Private Sub S_RET_PROPERTYADDNEW(iFNO As Integer, sFNAM As String, iSNO As Integer, Optional iCel As Integer = 2)

        Try

            Dim DsPrintFormEdit As DsPrintFormNew = New DsPrintFormNew
            DsPrintFormEdit.CS_Syori = 2
            DsPrintFormEdit.CS_FormNo = iFNO
            DsPrintFormEdit.CS_FormName = sFNAM


            If DialogResult.OK = DsPrintFormEdit.ShowDialog(Me) Then

                'カレント行セット
                With CType(Me.Controls(S_DGVITEM), DataGridView)

                    ' Case 2 or 3 writes the default columns 2 and 3. Any other value writes the
                    ' alternate columns 4 and 5.
                    Select Case iCel
                        Case 2, 3
                            .Rows(.CurrentRow.Index).Cells(2).Value = DsPrintFormEdit.CS_DataRows("PrinterName").ToString
                            .Rows(.CurrentRow.Index).Cells(3).Value = DsPrintFormEdit.CS_DataRows("PaperName").ToString
                        Case Else
                            .Rows(.CurrentRow.Index).Cells(4).Value = DsPrintFormEdit.CS_DataRows("PrinterName").ToString
                            .Rows(.CurrentRow.Index).Cells(5).Value = DsPrintFormEdit.CS_DataRows("PaperName").ToString
                    End Select

                    Dim sPrinterTable As String = ""
                    If PD_SYORI.sMenuRet = "MS8201" Then
                        sPrinterTable = "PLPrinter"
                    Else
                        sPrinterTable = "PPPrinter"
                    End If
                    PD_SQLWORK = "Select DriverData from " & sPrinterTable & " Where PFormNo=" & iFNO & " And SettingNo=" & iSNO

                    Dim sData As String = PF_EXECUTESCALAR(PD_SQLWORK)

                    Dim c As Color = Color.Black

                    ' An empty or Nothing result means no driver data was saved, so the cells turn
                    ' red; otherwise they turn black.
                    If Nothing = sData Then
                        c = Color.Red
                    Else
                        c = Color.Black
                    End If

                    ' Colour placement follows the setting number. Example: a double-click on
                    ' empty column 5 calls this with iSNO 2 and iCel 5, so both the text and the
                    ' colour go to columns 4 and 5.
                    Select Case iSNO
                        Case 2
                            .Item(4, .CurrentRow.Index).Style.ForeColor = c
                            .Item(5, .CurrentRow.Index).Style.ForeColor = c
                        Case Else
                            .Item(2, .CurrentRow.Index).Style.ForeColor = c
                            .Item(3, .CurrentRow.Index).Style.ForeColor = c
                    End Select

                End With

            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Same as S_RET_PROPERTYADDNEW but opens DsPrintFormNew in mode 1 on an existing setting,
    ''' passing its SettingNo as CS_SettingNo. The grid text goes by iCel and the colour by iSNO, as
    ''' there.
    ''' </summary>
    Private Sub S_RET_PROPERTYEDIT(iFNO As Integer, sFNAM As String, iSNO As Integer, sPNAM As String, Optional iCel As Integer = 2)

        Try
            Dim DsPrintFormEdit As DsPrintFormNew = New DsPrintFormNew
            DsPrintFormEdit.CS_Syori = 1
            DsPrintFormEdit.CS_FormNo = iFNO
            DsPrintFormEdit.CS_FormName = sFNAM
            DsPrintFormEdit.CS_SettingNo = iSNO


            If DialogResult.OK = DsPrintFormEdit.ShowDialog(Me) Then

                'カレント行セット
                With CType(Me.Controls(S_DGVITEM), DataGridView)

                    Select Case iCel
                        ' "Case Is = 2, 3" matches 2 or 3, the same as the add routine's "Case 2,
                        ' 3".
                        Case Is = 2, 3
                            .Rows(.CurrentRow.Index).Cells(2).Value = DsPrintFormEdit.CS_DataRows("PrinterName").ToString
                            .Rows(.CurrentRow.Index).Cells(3).Value = DsPrintFormEdit.CS_DataRows("PaperName").ToString
                        Case Else
                            .Rows(.CurrentRow.Index).Cells(4).Value = DsPrintFormEdit.CS_DataRows("PrinterName").ToString
                            .Rows(.CurrentRow.Index).Cells(5).Value = DsPrintFormEdit.CS_DataRows("PaperName").ToString
                    End Select

                    Dim sPrinterTable As String = ""
                    If PD_SYORI.sMenuRet = "MS8201" Then
                        sPrinterTable = "PLPrinter"
                    Else
                        sPrinterTable = "PPPrinter"
                    End If
                    PD_SQLWORK = "Select DriverData from " & sPrinterTable & " Where PFormNo=" & iFNO & " And SettingNo=" & iSNO

                    Dim sData As String = PF_EXECUTESCALAR(PD_SQLWORK)

                    Dim c As Color = Color.Black

                    If Nothing = sData Then
                        c = Color.Red
                    Else
                        c = Color.Black
                    End If

                    Select Case iSNO
                        Case 2
                            .Item(4, .CurrentRow.Index).Style.ForeColor = c
                            .Item(5, .CurrentRow.Index).Style.ForeColor = c
                        Case Else
                            .Item(2, .CurrentRow.Index).Style.ForeColor = c
                            .Item(3, .CurrentRow.Index).Style.ForeColor = c
                    End Select
                End With
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    Private Sub S_RET_READWRITE()
        ' Opens dSLayoutReadWrite in "List" or "Print" mode. The grid is reloaded only when the
        ' dialog returns Yes, and the dialog is disposed either way.
        Dim dsLoad As New dSLayoutReadWrite
        If PD_SYORI.sMenuRet = "MS8201" Then
            dsLoad.customMenu = "List"
        Else
            dsLoad.customMenu = "Print"
        End If

        dsLoad.StartPosition = FormStartPosition.CenterParent
        If DialogResult.Yes = dsLoad.ShowDialog(Me) Then S_GRIDLIST()

        dsLoad.Dispose()

    End Sub

    Private Sub fncMenu_Click(ByVal Sender As Object, ByVal e As System.EventArgs)

        ' The Tag text is the command key for S_FUNCTION_RET; an item with no Tag would throw here
        ' on ToString.
        S_FUNCTION_RET(CType(Sender, System.Windows.Forms.ToolStripMenuItem).Tag.ToString())

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the database. One query takes the default setting of each form
    ''' (DefaultCheck=True), a second the other settings. Each form gets one row: its default
    ''' printer and paper in columns 2-3, and the first matching non-default setting in columns 4-5.
    ''' Cells go red on missing driver data, a missing printer or an oversized blob. A form with no
    ''' printer rows has a null DefaultCheck after the LEFT JOIN, matches neither query and is not
    ''' listed.
    ''' </summary>
    Private Sub S_GRIDLIST()

        Dim strSyotenMaster As String = ""
        Dim strPrinterMaster As String = ""

        If PD_SYORI.sMenuRet = "MS8201" Then
            strSyotenMaster = "PLTable LEFT JOIN PLPrinter ON PLTable.FormNo = PLPrinter.PFormNo"
            strPrinterMaster = "PLPrinter"
        Else
            strSyotenMaster = "PPTable LEFT JOIN PPPrinter ON PPTable.FormNo = PPPrinter.PFormNo"
            strPrinterMaster = "PPPrinter"
        End If

        '一覧取得SQL分
        PD_SQLWORK = "Select FormNo, FormName, PrinterName, PaperName, SettingNo, Driverdata, Invisible " _
                    & "From " & strSyotenMaster & " Where DefaultCheck=True ORDER BY FormNo"
        Dim oleda As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim tblDefault As DataTable = New DataTable
        ' Failures filling the default list are ignored, which leaves an empty grid; the second
        ' fill has no such guard.
        Try
            oleda.Fill(tblDefault)
        Catch ex As Exception

        End Try

        Dim tblSCD As DataTable = New DataTable
        PD_SQLWORK = "Select FormNo, FormName, PrinterName, PaperName, SettingNo, DriverData, Invisible " _
                    & "From " & strSyotenMaster & " Where DefaultCheck=False ORDER BY FormNo"
        oleda = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        oleda.Fill(tblSCD)

        Dim strMenuNO As String = ""
        If PD_SYORI.sMenuRet = "MS8201" Then
            strMenuNO = "List"
        Else
            strMenuNO = "Form"
        End If

        Dim strRowOut As String = ""
        Dim intDGCount As Integer = 0
        With CType(Me.Controls(S_DGVITEM), DataGridView)
            ' Rows are cleared first, so cell colours from the previous fill do not carry over.
            .Rows.Clear()
            For i As Integer = 0 To tblDefault.Rows.Count - 1
                ' AllowUserToAddRows is False, so there is no placeholder row and RowCount before
                ' Add is the index of the new row.
                intDGCount = .RowCount
                .Rows.Add()

                'デフォルト設定のフォームを表示
                .Rows(intDGCount).Cells("FormNo").Value = tblDefault.Rows(i).Item("FormNo").ToString
                .Rows(intDGCount).Cells("FormName").Value = tblDefault.Rows(i).Item("FormName").ToString
                .Rows(intDGCount).Cells("PrinterName").Value = tblDefault.Rows(i).Item("PrinterName").ToString
                .Rows(intDGCount).Cells("PaperName").Value = tblDefault.Rows(i).Item("PaperName").ToString

                ' Invisible False is shown as "する" and True as "しない"; FormClosing maps the text
                ' back the same way. A null Invisible value cannot be cast to Boolean here.
                If CType(tblDefault.Rows(i).Item("Invisible"), Boolean) = False Then
                    .Rows(intDGCount).Cells("Invisible").Value = "する"
                Else
                    .Rows(intDGCount).Cells("Invisible").Value = "しない"
                End If

                'デフォルトのドライバーがないのなら赤
                If Nothing = tblDefault.Rows(i).Item("DriverData").ToString Then
                    .Item(2, intDGCount).Style.ForeColor = Color.Red
                    .Item(3, intDGCount).Style.ForeColor = Color.Red
                Else

                    ' The checks run from cheapest to dearest: empty driver data first, then
                    ' printer installed, then the blob-size comparison, which opens the printer.
                    Dim printCheck As Boolean = PF_PRINTERCHECK(tblDefault.Rows(i).Item("PrinterName").ToString)

                    If printCheck = False Then

                        .Item(2, intDGCount).Style.ForeColor = Color.Red
                        .Item(3, intDGCount).Style.ForeColor = Color.Red
                    Else

                        'プロパティサイズチェック
                        If F_PROPETYSIZE(tblDefault.Rows(i).Item("DriverData"), tblDefault.Rows(i).Item("PrinterName").ToString) = False Then
                            .Item(2, intDGCount).Style.ForeColor = Color.Red
                            .Item(3, intDGCount).Style.ForeColor = Color.Red
                        End If
                    End If
                End If

                'デフォルト以外が存在の場合の該当行セット
                If 0 < tblSCD.Rows.Count Then

                    ' The non-default list is scanned for the first row with the same FormNo.
                    ' Because it is ordered only by FormNo, which of several non-default settings
                    ' appears depends on the database's order within that number.
                    For iCount As Integer = 0 To tblSCD.Rows.Count - 1

                        If tblSCD.Rows(iCount).Item("FormNo").ToString = tblDefault.Rows(i).Item("FormNo").ToString Then

                            .Rows(intDGCount).Cells("PrinterName2").Value = tblSCD.Rows(iCount).Item("PrinterName").ToString
                            .Rows(intDGCount).Cells("PaperName2").Value = tblSCD.Rows(iCount).Item("PaperName").ToString


                            If Nothing = tblSCD.Rows(iCount).Item("DriverData").ToString Then

                                .Item(4, intDGCount).Style.ForeColor = Color.Red
                                .Item(5, intDGCount).Style.ForeColor = Color.Red
                            Else

                                If PF_PRINTERCHECK(tblSCD.Rows(iCount).Item("PrinterName").ToString) = False Then

                                    .Item(4, intDGCount).Style.ForeColor = Color.Red
                                    .Item(5, intDGCount).Style.ForeColor = Color.Red
                                Else

                                    'プロパティサイズチェック
                                    If F_PROPETYSIZE(tblSCD.Rows(iCount).Item("DriverData"), tblSCD.Rows(iCount).Item("PrinterName").ToString) = False Then

                                        .Item(4, intDGCount).Style.ForeColor = Color.Red
                                        .Item(5, intDGCount).Style.ForeColor = Color.Red
                                    End If
                                End If
                            End If
                            Exit For
                        End If
                    Next

                End If

            Next
        End With

        tblSCD.Dispose()
        tblDefault.Dispose()
        oleda.Dispose()

    End Sub


    ''' <summary>
    ''' Maps command keys from menu Tags to their routines. "Other" is accepted but does nothing,
    ''' and unknown keys, including Nothing, just return. "Close" closes and disposes the form.
    ''' </summary>
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        Select Case strRetSyori
            Case "AddNew"
                S_RET_ADDNEW()
            Case "ChangeCopy"
                S_RET_CHANGE()
            Case "Edit"
                S_RET_EDIT()
            Case "Printer"
                S_RET_PRINTER()
            Case "Delete"
                S_RET_DELETE()
            Case "NoSort"
                S_RET_NOSORT()
            Case "Other"
            Case "ReadWrite"
                S_RET_READWRITE()
            Case "DigitCheck"
                S_RET_DIGITCHECK()
            Case "PaperReset"
                S_RET_PAPERRESET()
            Case "DriverCheck"
                S_RET_DRIVERCHECK()
            Case "Close"
                Me.Close()
                Me.Dispose()
            Case "DriverCopy"
                S_RET_DRIVERGET()
            Case "DriverPasting"
                S_RET_DRIVERSET()
            Case "PrinterCopy"
                S_RET_PRINTERGET()
            Case "PrinterPasting"
                S_RET_PRINTERSET()
            Case "PaperAdd"
                S_RET_PAPERADD()
            Case Else
                Exit Sub
        End Select
    End Sub

    Private Sub grdRecd_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs)

        ' Header clicks (index -1) are ignored, so CurrentCell is only set for real cells.
        If 0 > e.RowIndex Then Exit Sub
        If 0 > e.ColumnIndex Then Exit Sub

        With CType(sender, CS_DATAGRIDVIEW)
            If System.Windows.Forms.MouseButtons.Right = e.Button Then

                ' A right click moves the current cell to the clicked cell, so the popup's enable
                ' rules and the copy/paste routines act on that cell.
                .CurrentCell = .Item(e.ColumnIndex, e.RowIndex)

                Select Case e.ColumnIndex
                    ' The popup opens only on column 2 (default printer) or column 4 (second
                    ' printer).
                    Case 2, 4
                        popMenu.Show(Cursor.Position)
                End Select

            End If
        End With

    End Sub

    ''' <summary>
    ''' Double-click on columns 2-3 works on setting 1 and on columns 4-5 on setting 2: an empty
    ''' clicked cell adds a setting, a filled one edits the existing one. Any other column,
    ''' including the row header, opens the layout editor.
    ''' </summary>
    Private Sub grdRecd_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        If 0 > e.RowIndex Then Exit Sub

        Dim sPrinterTable As String = Nothing
        Dim dfSettingNo As String = Nothing

        With CType(Me.Controls(S_DGVITEM), DataGridView)

            If PD_SYORI.sMenuRet = "MS8201" Then
                sPrinterTable = "PLPrinter"
            Else
                sPrinterTable = "PPPrinter"
            End If

            Select Case e.ColumnIndex
                Case 2, 3
                    If Nothing = .Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString Then
                        S_RET_PROPERTYADDNEW(CInt(.Rows(e.RowIndex).Cells(0).FormattedValue), .Rows(e.RowIndex).Cells(1).FormattedValue.ToString, 1, e.ColumnIndex)
                    Else
                        'デフォルト設定書式
                        PD_SQLWORK = "Select SettingNo From " & sPrinterTable & " Where DefaultCheck=True And PFormNo=" & .Rows(e.RowIndex).Cells(0).FormattedValue.ToString
                        ' The scalar is the default setting's SettingNo; IsNumeric guards against
                        ' no row, so nothing opens when it is missing.
                        dfSettingNo = PF_EXECUTESCALAR(PD_SQLWORK)
                        If IsNumeric(dfSettingNo) Then S_RET_PROPERTYEDIT(CInt(.Rows(e.RowIndex).Cells(0).FormattedValue), .Rows(e.RowIndex).Cells(1).FormattedValue.ToString, CInt(dfSettingNo), .Rows(e.RowIndex).Cells(2).FormattedValue.ToString, e.ColumnIndex)
                    End If

                Case 4, 5

                    If Nothing = .Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue.ToString Then
                        S_RET_PROPERTYADDNEW(CInt(.Rows(e.RowIndex).Cells(0).FormattedValue), .Rows(e.RowIndex).Cells(1).FormattedValue.ToString, 2, e.ColumnIndex)
                    Else
                        'サブ設定書式（無条件に追加）
                        PD_SQLWORK = "Select SettingNo From " & sPrinterTable & " Where DefaultCheck=False And PFormNo=" & .Rows(e.RowIndex).Cells(0).FormattedValue.ToString & " Order By SettingNo"
                        ' Ordering by SettingNo makes the scalar the lowest non-default SettingNo,
                        ' the same setting a double-click on an empty cell would have created as
                        ' 2.
                        dfSettingNo = PF_EXECUTESCALAR(PD_SQLWORK)
                        If IsNumeric(dfSettingNo) Then S_RET_PROPERTYEDIT(CInt(.Rows(e.RowIndex).Cells(0).FormattedValue), .Rows(e.RowIndex).Cells(1).FormattedValue.ToString, CInt(dfSettingNo), .Rows(e.RowIndex).Cells(2).FormattedValue.ToString, e.ColumnIndex)
                    End If
                Case Else
                    S_RET_EDIT()
            End Select
        End With

    End Sub


    Private Sub grdRecd_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Enter
                S_RET_EDIT()
        End Select

    End Sub

    Private Sub fmPset_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    Private Sub fSPset_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Errors are skipped so the main menu, PD_PRINTIMAGE_COPY, PS_FORM_FUNCTIONSET and the
        ' menu form are all restored even if one step fails.
        On Error Resume Next

        WindowState = FormWindowState.Normal

        Dim objMenuStrip As ToolStripMenuItem
        For Each objMenuStrip In FMMain.FncMenu.Items
            With objMenuStrip
                .Enabled = True
            End With
        Next objMenuStrip

        PD_PRINTIMAGE_COPY = Nothing

        Call PS_FORM_FUNCTIONSET()

        FMMenu.Show()

    End Sub

    Private Sub fSPset_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        With CType(Me.Controls(S_DGVITEM), DataGridView)

            ' EndEdit commits a pending edit in the grid, such as an Invisible cell still being
            ' changed, before the values are read below.
            .EndEdit()
            .Refresh()
            Me.Refresh()

            Dim strTable As String
            ' Writes each row's Invisible choice back to the master table: "する" stores False,
            ' anything else stores True. With no rows nothing is written.
            If 0 < .RowCount Then

                strTable = "PPTable"
                If PD_SYORI.sMenuRet = "MS8201" Then strTable = "PLTable"

                ' The connection is opened only when it is not already open, and it is closed
                ' after the loop.
                If PD_connection_DATA.State = ConnectionState.Open Then
                Else
                    PD_connection_DATA.Open()
                End If

                For iCount As Integer = 0 To .RowCount - 1

                    PD_SQLWORK = "Update " & strTable & " Set Invisible = "

                    If "する" = .Rows(iCount).Cells("Invisible").Value.ToString Then
                        PD_SQLWORK &= "False "
                    Else
                        PD_SQLWORK &= "True "
                    End If

                    PD_SQLWORK &= "Where FormNo = " & .Rows(iCount).Cells("FormNo").Value.ToString

                    Try
                        PD_command_DATA.CommandText = PD_SQLWORK
                        ' Errors from a single row's update are ignored, so the remaining rows are
                        ' still written.
                        PD_command_DATA.ExecuteNonQueryAsync()
                    Catch ex As Exception
                    End Try
                Next
                PD_connection_DATA.Close()
            End If
        End With

        '子フォーム消し
        For Each MdiChild As Form In FMMain.MdiChildren

            Select Case MdiChild.Name
                ' Layout editors and the "fSIset" child are closed together with this form; other
                ' MDI children stay open.
                Case "fSIset", "fSFormat"
                    MdiChild.Close()
                Case Else
            End Select
        Next

        ' The flag is set last so that Deactivate, raised as the form goes away, no longer
        ' disables the menu.
        S_CLOSECHEACK = True

    End Sub

    ''' <summary>
    ''' Renumbers all forms to 1..n in current FormNo order. Example: forms 2, 5 and 9 become 1, 2
    ''' and 3 in the master and printer tables, and PPImg00002, PPImg00005 and PPImg00009 become
    ''' PPImg00001, PPImg00002 and PPImg00003. The grid's column 0 is rewritten in place afterwards.
    ''' </summary>
    Private Sub S_RET_NOSORT()

        Dim sPrinterTable As String = "PPTable"
        Dim sPrnSettingTable As String = "PPPrinter"
        Dim sPrinttable As String = "PPImg"
        Dim strPath As String = "Form"
        Dim sFOLDER As String = PD_SYSTEM_SETTING.sDataFolder & "_PrinterSetting\" & PD_SYSTEM_SETTING.sMdbName & "\"

        Dim srcFolder As String = ""
        Dim dstFolder As String = ""

        If PD_SYORI.sMenuRet = "MS8201" Then
            sPrinterTable = "PLTable"
            sPrnSettingTable = "PLPrinter"
            sPrinttable = "PLImg"
            strPath = "List"

        End If

        If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("NoSort"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub

        ' A SNOSORT table left from an earlier run is dropped; the one built here is not dropped
        ' at the end.
        If PF_TABLEEXISTS("SNOSORT") = True Then

            PD_SQLWORK = "Drop Table SNOSORT"
            PF_EXECUTENONQUERY(PD_SQLWORK)

        End If

        '新しい順にソート用テーブル
        PD_SQLWORK = "CREATE TABLE SNOSORT ( AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, Original INTEGER )"
        ' AutoNo starts at 1 and rises by 1, so the rows inserted in FormNo order get the new
        ' numbers 1, 2, 3 and so on.
        PF_EXECUTENONQUERY(PD_SQLWORK)

        '元々の順番を格納
        PD_SQLWORK = "INSERT INTO SNOSORT (Original) SELECT FormNo From " & sPrinterTable & " Order by FormNo"
        PF_EXECUTENONQUERY(PD_SQLWORK)

        ' Joining on the old number rewrites each form's number to its AutoNo in one statement;
        ' the printer table is updated the same way below.
        PD_SQLWORK = "UPDATE " & sPrinterTable & " INNER JOIN SNOSORT ON " & sPrinterTable & ".FormNo = SNOSORT.Original "
        PD_SQLWORK = PD_SQLWORK & "SET " & sPrinterTable & ".FormNo = [SNOSORT].[AutoNo]"
        PF_EXECUTENONQUERY(PD_SQLWORK)

        PD_SQLWORK = "UPDATE " & sPrnSettingTable & " INNER JOIN SNOSORT ON " & sPrnSettingTable & ".PFormNo = SNOSORT.Original "
        PD_SQLWORK = PD_SQLWORK & "SET " & sPrnSettingTable & ".PFormNo = [SNOSORT].[AutoNo]"
        PF_EXECUTENONQUERY(PD_SQLWORK)


        'イメージ情報のテーブル名も変更
        PD_SQLWORK = "SELECT * FROM SNOSORT"
        Dim oleda As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim tbl As New DataTable
        oleda.Fill(tbl)

        '旧テーブル検索
        For iCnt As Integer = 0 To tbl.Rows.Count - 1

            '変わった番号のみ処理
            If tbl.Rows(iCnt).Item("Original").ToString = tbl.Rows(iCnt).Item("AutoNo").ToString Then
                ' Forms whose number does not change keep their image table untouched.
                Continue For
            End If

            PD_SQLWORK = "SELECT * INTO " & sPrinttable & Format(tbl.Rows(iCnt).Item("AutoNo"), "00000") & " FROM " & sPrinttable & Format(tbl.Rows(iCnt).Item("Original"), "00000")
            PF_EXECUTENONQUERY(PD_SQLWORK)

            PD_SQLWORK = "Drop Table " & sPrinttable & Format(tbl.Rows(iCnt).Item("Original"), "00000")
            PF_EXECUTENONQUERY(PD_SQLWORK)

        Next

        '一覧の書式番号振り直し
        With CType(Me.Controls(S_DGVITEM), DataGridView)
            ' Each grid row's old number is replaced by its AutoNo. Row order stays as it was,
            ' since the renumbering keeps FormNo order.
            For iCnt As Integer = 0 To .Rows.Count - 1
                For Each mapRow As DataRow In tbl.Rows
                    If mapRow.Item("Original").ToString = .Rows(iCnt).Cells(0).Value.ToString Then
                        .Rows(iCnt).Cells(0).Value = mapRow.Item("AutoNo").ToString
                        Exit For
                    End If
                Next
            Next

        End With

        tbl.Dispose()

        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("NoSort"), "MsgBox" & PF_XMLSTRING_INDEX("Ok"))

    End Sub

    ''' <summary>
    ''' Rewrites the DriverData of every printer-setting row, for every form and setting number.
    ''' Each stored blob is loaded into a PrintDocument, the paper size and source saved by name are
    ''' applied, and the driver's DEVMODE for those page settings is stored back. Rows with an
    ''' uninstalled printer (reported once per printer name) or no driver data are skipped. All
    ''' changed rows are saved with one Update at the end.
    ''' </summary>
    Private Sub S_RET_PAPERRESET()

        If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("PaperReset"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        Dim MsgBoxTitle As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("PaperReset"), "MsgBox" & PF_XMLSTRING_INDEX("Err"))
        Dim sPrinterCheck As String = ""
        Dim sSettingNgCheck As String = ""
        Dim sPrinterTable As String = ""
        If PD_SYORI.sMenuRet = "MS8201" Then
            sPrinterTable = "PLPrinter"
        Else
            sPrinterTable = "PPPrinter"
        End If
        PD_SQLWORK = "Select * From " & sPrinterTable & " Order By PrinterName"
        Dim oleda As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim tbl As New DataTable
        oleda.Fill(tbl)

        If 0 < tbl.Rows.Count Then

            Dim printDoc As New PrintDocument
            Dim printPaper As PaperSize = Nothing
            Dim printSource As PaperSource = Nothing
            Dim hPrinter, pDevMode, pDevModeOutput, pDevModeInput, hDevModeOut, hDevModeIn As IntPtr
            Dim pDevModeSize As Integer = 0

            For i As Integer = 0 To tbl.Rows.Count - 1

                'プリンタチェック
                If Not PF_PRINTERCHECK(tbl.Rows(i).Item("PrinterName").ToString) Then
                    ' sPrinterCheck collects reported names as "name;" so a missing printer shared
                    ' by many rows gives one message.
                    If Not sPrinterCheck.Contains(tbl.Rows(i).Item("PrinterName").ToString & ";") Then
                        MsgBox(MsgBoxTitle.sMSGTEXT & vbCrLf & tbl.Rows(i).Item("PrinterName").ToString & "がインストールされていません。", MsgBoxTitle.sMSGSTYLE, MsgBoxTitle.sMSGTITLE)
                        sPrinterCheck &= tbl.Rows(i).Item("PrinterName").ToString & ";"
                    End If
                    Continue For
                End If

                'プリンタセット
                printDoc.PrinterSettings.PrinterName = tbl.Rows(i).Item("PrinterName").ToString

                'DriverData NULL check
                If tbl.Rows(i).Item("DriverData").ToString <> Nothing Then
                    Dim bPropety() As Byte
                    Try
                        bPropety = tbl.Rows(i).Item("DriverData")

                        If Not OpenPrinter(tbl.Rows(i).Item("PrinterName").ToString, hPrinter, System.IntPtr.Zero) Then
                            MsgBox(MsgBoxTitle.sMSGTEXT & vbCrLf & tbl.Rows(i).Item("PrinterName").ToString & "がオープンできませんでした。", MsgBoxTitle.sMSGSTYLE, MsgBoxTitle.sMSGTITLE)
                            Continue For
                        Else

                            'ドライバサイズ取得
                            pDevModeSize = DocumentProperties(Me.Handle, hPrinter, tbl.Rows(i).Item("PrinterName").ToString, System.IntPtr.Zero, System.IntPtr.Zero, 0)

                            'ドライバサイズ比較
                            If pDevModeSize >= bPropety.Length Then

                                'プロパティポインター取得
                                pDevMode = Marshal.AllocHGlobal(pDevModeSize)

                                'プロパティをポインターに代入
                                Marshal.Copy(bPropety, 0, pDevMode, bPropety.Length)

                                '更新したプロパティより設定取得
                                printDoc.PrinterSettings.SetHdevmode(pDevMode)
                                ' SetHdevmode copies the settings in, so the unmanaged buffer can
                                ' be freed right away.
                                Marshal.FreeHGlobal(pDevMode)
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox(MsgBoxTitle.sMSGTEXT & vbCrLf & "書式番号 = " & tbl.Rows(i).Item("PFormNo").ToString & " のプリンタ = " & tbl.Rows(i).Item("SettingNo").ToString & "の情報取得ができませんでした。", MsgBoxTitle.sMSGSTYLE, MsgBoxTitle.sMSGTITLE)
                    End Try
                Else
                    Continue For
                End If


                'プリンタの設定情報を探す
                For Each printPaper In printDoc.PrinterSettings.PaperSizes
                    ' Paper size and source are matched by their exact saved names; when there is
                    ' no match, the value from the loaded DEVMODE stays.
                    If printPaper.PaperName = tbl.Rows(i).Item("PaperName").ToString Then
                        printDoc.DefaultPageSettings.PaperSize = printPaper
                        Exit For
                    End If
                Next
                For Each printSource In printDoc.PrinterSettings.PaperSources
                    If tbl.Rows(i).Item("SourceName").ToString = printSource.SourceName.ToString Then
                        printDoc.DefaultPageSettings.PaperSource = printSource
                        Exit For
                    End If
                Next
                'ページ設定に書き込み
                Try
                    ' GetHdevmode returns a new handle each time, which this code must unlock and
                    ' free. Only the second handle's contents are copied.
                    hDevModeOut = printDoc.PrinterSettings.GetHdevmode(printDoc.DefaultPageSettings)
                    hDevModeIn = printDoc.PrinterSettings.GetHdevmode(printDoc.DefaultPageSettings)
                    pDevModeOutput = GlobalLock(hDevModeOut)
                    pDevModeInput = GlobalLock(hDevModeIn)

                    ' The new blob is exactly the driver's size. Example: a driver reporting 1,500
                    ' bytes yields a 1,500-byte DriverData, which then passes F_PROPETYSIZE.
                    Dim buffer(pDevModeSize - 1) As Byte
                    Marshal.Copy(pDevModeInput, buffer, 0, pDevModeSize)
                    tbl.Rows(i).Item("DriverData") = buffer

                    GlobalUnlock(hDevModeOut)
                    GlobalFree(hDevModeOut)
                    GlobalUnlock(hDevModeIn)
                    GlobalFree(hDevModeIn)

                    ' The printer handle opened above is closed here, inside the same Try as the
                    ' copy.
                    ClosePrinter(hPrinter)
                Catch ex As Exception
                    MsgBox(MsgBoxTitle.sMSGTEXT & vbCrLf & "書式番号 = " & tbl.Rows(i).Item("PFormNo").ToString & " のプリンタ = " & tbl.Rows(i).Item("SettingNo").ToString & "の情報更新ができませんでした。", MsgBoxTitle.sMSGSTYLE, MsgBoxTitle.sMSGTITLE)
                End Try
            Next i

            ' The command builder generates the UPDATE from the "Select *" query, which requires a
            ' primary key or unique column on the printer table.
            Dim oleCb As New OleDb.OleDbCommandBuilder(oleda)
            oleda.Update(tbl)

            oleCb.Dispose()
            tbl.Dispose()
            oleda.Dispose()
            Me.Cursor = Cursors.Default
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("PaperReset"), "MsgBox" & PF_XMLSTRING_INDEX("Complete"))
        End If
        ' The cursor is also reset on the path where the table has no rows.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub S_RET_PAPERADD()
        ' Runs PS_RAKUSOPAPER after a confirmation, with a wait cursor while it works, then shows
        ' the completion message.
        If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("PaperAdd"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        PS_RAKUSOPAPER()

        Me.Cursor = Cursors.Default
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Other"), "DropDownItem" & PF_XMLSTRING_INDEX("PaperAdd"), "MsgBox" & PF_XMLSTRING_INDEX("Complete"))
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes a Shift-JIS CSV report to the work folder. After a header line it adds one line per
    ''' default setting and one for each form's first matching non-default setting. The line reports
    ''' "no property data" with the OS size when there is no blob, the blob length when the printer
    ''' is missing, or both sizes via S_PROPETYSIZEOUT. Each run appends a new header, so two runs
    ''' on one day leave two headers in one file.
    ''' </summary>
    Private Sub S_RET_DRIVERCHECK()

        Try

            Dim strSyotenMaster As String = ""
            Dim strPrinterMaster As String = ""
            '一覧取得SQL分
            If PD_SYORI.sMenuRet = "MS8201" Then
                strSyotenMaster = "PLTable LEFT JOIN PLPrinter ON PLTable.FormNo = PLPrinter.PFormNo"
                strPrinterMaster = "PLPrinter"
            Else
                strSyotenMaster = "PPTable LEFT JOIN PPPrinter ON PPTable.FormNo = PPPrinter.PFormNo"
                strPrinterMaster = "PPPrinter"
            End If

            PD_SQLWORK = "Select FormNo, FormName, PrinterName, PaperName, SettingNo,Driverdata " _
                    & "From " & strSyotenMaster & " Where DefaultCheck=True ORDER BY FormNo"
            Dim oleda As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            Dim tblDefault As DataTable = New DataTable
            oleda.Fill(tblDefault)

            Dim tblSCD As DataTable = New DataTable
            PD_SQLWORK = "Select FormNo, FormName, PrinterName, PaperName, SettingNo,DriverData " _
                    & "From " & strSyotenMaster & " Where DefaultCheck=False ORDER BY FormNo"
            oleda = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            oleda.Fill(tblSCD)

            Dim strMenuNO As String = ""
            If PD_SYORI.sMenuRet = "MS8201" Then
                strMenuNO = "List"
            Else
                strMenuNO = "Form"
            End If

            Dim strCsvPath As String = PD_SYSTEM_SETTING.sWorkFolder & "\_" & Now.ToString("yyyyMMdd") & "-ドライバプロパティサイズ比較.csv"
            Dim intDGCount As Integer = 0
            Dim strRec As String = Nothing

            ' Each line is written by reopening the file in append mode, matching what
            ' S_PROPETYSIZEOUT does.
            Using objWS As New System.IO.StreamWriter(strCsvPath, True, System.Text.Encoding.GetEncoding("shift_jis"))
                strRec = "No,名称,プリンタ名,登録サイズ,ＯＳサイズ"
                objWS.WriteLine(strRec)
                objWS.Close()
            End Using

            For i As Integer = 0 To tblDefault.Rows.Count - 1

                'デフォルト設定のフォームを表示
                If Nothing = tblDefault.Rows(i).Item("DriverData").ToString Then

                    Using objWS As New System.IO.StreamWriter(strCsvPath, True, System.Text.Encoding.GetEncoding("shift_jis"))
                        strRec = tblDefault.Rows(i).Item("FormNo").ToString & "," & tblDefault.Rows(i).Item("FormName").ToString & "," & tblDefault.Rows(i).Item("PrinterName").ToString & ",プロパティ情報なし," & F_PROPETYGETSIZE(tblDefault.Rows(i).Item("PrinterName").ToString)
                        objWS.WriteLine(strRec)
                        objWS.Close()
                    End Using

                Else

                    If PF_PRINTERCHECK(tblDefault.Rows(i).Item("PrinterName").ToString) = False Then

                        Using objWS As New System.IO.StreamWriter(strCsvPath, True, System.Text.Encoding.GetEncoding("shift_jis"))
                            strRec = tblDefault.Rows(i).Item("FormNo").ToString & "," & tblDefault.Rows(i).Item("FormName").ToString & "," & tblDefault.Rows(i).Item("PrinterName").ToString & "," & CType(tblDefault.Rows(i).Item("DriverData"), Byte()).Length & ",プリンタがインストールされていません"
                            objWS.WriteLine(strRec)
                            objWS.Close()
                        End Using
                    Else

                        'プロパティサイズチェック
                        S_PROPETYSIZEOUT(tblDefault.Rows(i).Item("DriverData"), tblDefault.Rows(i).Item("PrinterName").ToString, tblDefault.Rows(i).Item("FormName").ToString, tblDefault.Rows(i).Item("FormNo").ToString)

                    End If
                End If

                'デフォルト以外が存在の場合の該当行セット
                If 0 < tblSCD.Rows.Count Then

                    ' The same first-match lookup as S_GRIDLIST, so the report covers the same
                    ' settings the grid shows in columns 4-5.
                    For iCount As Integer = 0 To tblSCD.Rows.Count - 1
                        If tblSCD.Rows(iCount).Item("FormNo").ToString = tblDefault.Rows(i).Item("FormNo").ToString Then

                            If Nothing = tblSCD.Rows(iCount).Item("DriverData").ToString Then
                                Using objWS As New System.IO.StreamWriter(strCsvPath, True, System.Text.Encoding.GetEncoding("shift_jis"))
                                    strRec = tblSCD.Rows(iCount).Item("FormNo").ToString & "," & tblSCD.Rows(iCount).Item("FormName").ToString & "," & tblSCD.Rows(iCount).Item("PrinterName").ToString & ",プロパティ情報なし," & F_PROPETYGETSIZE(tblSCD.Rows(iCount).Item("PrinterName").ToString)
                                    objWS.WriteLine(strRec)
                                    objWS.Close()
                                End Using
                            Else

                                If PF_PRINTERCHECK(tblSCD.Rows(iCount).Item("PrinterName").ToString) = False Then

                                    Using objWS As New System.IO.StreamWriter(strCsvPath, True, System.Text.Encoding.GetEncoding("shift_jis"))
                                        strRec = tblSCD.Rows(iCount).Item("FormNo").ToString & "," & tblSCD.Rows(iCount).Item("FormName").ToString & "," & tblSCD.Rows(iCount).Item("PrinterName").ToString & "," & CType(tblSCD.Rows(iCount).Item("DriverData"), Byte()).Length & ",プリンタがインストールされていません"
                                        objWS.WriteLine(strRec)
                                        objWS.Close()
                                    End Using
                                Else

                                    'プロパティサイズチェック
                                    S_PROPETYSIZEOUT(tblSCD.Rows(iCount).Item("DriverData"), tblSCD.Rows(iCount).Item("PrinterName").ToString, tblSCD.Rows(iCount).Item("FormName").ToString, tblSCD.Rows(iCount).Item("FormNo").ToString)

                                End If
                            End If
                            Exit For
                        End If
                    Next

                End If

            Next

            tblSCD.Dispose()
            tblDefault.Dispose()
            oleda.Dispose()

            ' The message shows the full path of the CSV, with its date stamp.
            MessageBox.Show(strCsvPath & "をご確認ください。", "出力完了", MessageBoxButtons.OK)

        Catch ex As Exception
            MsgBox("fSPset-DriverCheck:" & Err.Description)
        End Try


    End Sub

    ''' <summary>
    ''' Stores the printer name, paper name, source name and driver bytes of the clicked setting
    ''' into the S_COPY_ fields. Column 4 reads SettingNo 2 and any other column SettingNo 1. When
    ''' no row matches, the previous copy stays.
    ''' </summary>
    Private Sub S_RET_DRIVERGET()

        With CType(Me.Controls(S_DGVITEM), DataGridView)

            Dim rowi As Integer = .CurrentCell.RowIndex
            Dim coli As Integer = .CurrentCell.ColumnIndex
            Dim sFormNo As String = .Rows(rowi).Cells(0).Value.ToString

            If PD_SYORI.sMenuRet = "MS8201" Then
                PD_SQLWORK = "Select * From PLPrinter Where PFormNo = " & sFormNo & " And SettingNo = "
            Else
                PD_SQLWORK = "Select * From PPPrinter Where PFormNo = " & sFormNo & " And SettingNo = "
            End If
            If coli = 4 Then
                PD_SQLWORK = PD_SQLWORK & "2"
            Else
                PD_SQLWORK = PD_SQLWORK & "1"
            End If
            Dim oleda As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            Dim tbl As New DataTable
            oleda.Fill(tbl)
            If 0 < tbl.Rows.Count Then
                Dim sCopyPrinter As String = DirectCast(tbl.Rows(0).Item("PrinterName"), String)
                Dim sCopyPaper As String = DirectCast(tbl.Rows(0).Item("PaperName"), String)
                Dim sCopySource As String = DirectCast(tbl.Rows(0).Item("SourceName"), String)
                Dim bCopyDriver As Byte() = tbl.Rows(0).Item("DriverData")
                S_COPY_PRINTERNAME = sCopyPrinter
                S_COPY_PAPERNAME = sCopyPaper
                S_COPY_SOURCENAME = sCopySource
                S_COPY_DRIVER = bCopyDriver
            End If

            tbl.Dispose()
            oleda.Dispose()

        End With

    End Sub

    ''' <summary>
    ''' After a confirmation, writes the copied printer, paper, source and driver bytes into the
    ''' setting row of each selected cell. Column index 4 maps to SettingNo 2 and any other column
    ''' to SettingNo 1. A cell with no matching row is skipped, since Update has nothing to save.
    ''' The grid is reloaded at the end.
    ''' </summary>
    Private Sub S_RET_DRIVERSET()

        If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "PopMenu", "Item" & PF_XMLSTRING_INDEX("DriverPasting"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub

        With CType(Me.Controls(S_DGVITEM), DataGridView)

            Dim strPrinterTable As String = "PPPrinter"
            If PD_SYORI.sMenuRet = "MS8201" Then
                strPrinterTable = "PLPrinter"
            End If

            Dim strFormNo As String = ""

            Dim oleda As New OleDb.OleDbDataAdapter
            Dim oleCb As New OleDb.OleDbCommandBuilder
            Dim tbl As New DataTable

            Try

                ' Each selected cell gets its own adapter and command builder, because the SELECT
                ' differs per form and setting.
                For Each selCell As DataGridViewCell In .SelectedCells

                    strFormNo = .Rows(selCell.RowIndex).Cells(0).Value.ToString
                    PD_SQLWORK = "Select * From " & strPrinterTable & " Where PFormNo = " & strFormNo & " And SettingNo = "
                    If selCell.ColumnIndex = 4 Then
                        PD_SQLWORK = PD_SQLWORK & "2"
                    Else
                        PD_SQLWORK = PD_SQLWORK & "1"
                    End If

                    oleda = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    oleCb = New OleDb.OleDbCommandBuilder(oleda)
                    tbl = New DataTable
                    oleda.Fill(tbl)

                    If 0 < tbl.Rows.Count Then
                        tbl.Rows(0).Item("PrinterName") = S_COPY_PRINTERNAME
                        tbl.Rows(0).Item("PaperName") = S_COPY_PAPERNAME
                        tbl.Rows(0).Item("SourceName") = S_COPY_SOURCENAME
                        tbl.Rows(0).Item("DriverData") = S_COPY_DRIVER

                    End If

                    oleda.Update(tbl)

                    tbl.Dispose()
                    oleCb.Dispose()
                    oleda.Dispose()

                Next selCell

            Catch ex As Exception
                MsgBox(Err.Description)
            End Try

            tbl.Dispose()
            oleCb.Dispose()
            oleda.Dispose()

            S_GRIDLIST()

        End With

    End Sub

    ''' <summary>
    ''' Takes a detached copy of the whole setting row for the clicked cell (column 4 means
    ''' SettingNo 2, otherwise 1). S_COPY_ROW is cleared first, so a lookup that finds nothing
    ''' leaves "PrinterPasting" disabled.
    ''' </summary>
    Private Sub S_RET_PRINTERGET()
        With CType(Me.Controls(S_DGVITEM), DataGridView)

            S_COPY_ROW = Nothing

            Dim rowi As Integer = .CurrentCell.RowIndex
            Dim coli As Integer = .CurrentCell.ColumnIndex
            Dim sFormNo As String = .Rows(rowi).Cells(0).Value.ToString

            If PD_SYORI.sMenuRet = "MS8201" Then
                PD_SQLWORK = "Select * From PLPrinter Where PFormNo = " & sFormNo & " And SettingNo = "
            Else
                PD_SQLWORK = "Select * From PPPrinter Where PFormNo = " & sFormNo & " And SettingNo = "
            End If

            If coli = 4 Then
                PD_SQLWORK = PD_SQLWORK & "2"
            Else
                PD_SQLWORK = PD_SQLWORK & "1"
            End If
            Dim oleda As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            Dim tbl As New DataTable
            oleda.Fill(tbl)
            If 0 < tbl.Rows.Count Then

                S_COPY_ROW = tbl.NewRow

                ' NewRow gives a row with the table's columns but not added to it; copying
                ' ItemArray fills it with the found row's values.
                S_COPY_ROW.ItemArray = tbl.Rows(0).ItemArray

            End If

            tbl.Dispose()
            oleda.Dispose()

        End With

    End Sub

    ''' <summary>
    ''' After a confirmation, pastes the copied setting into each selected cell's form. An empty
    ''' cell first gets a bare row with only PFormNo, PFormName and the SettingNo (2 for column 4,
    ''' else 1). Then every column except ID, PFormNo, PFormName, SettingNo and DefaultCheck is
    ''' overwritten from S_COPY_ROW. Example: pasting onto empty column 4 of form 8 inserts (8,
    ''' name, 2) and then fills it.
    ''' </summary>
    Private Sub S_RET_PRINTERSET()

        If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "PopMenu", "Item" & PF_XMLSTRING_INDEX("PrinterPasting"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub

        With CType(Me.Controls(S_DGVITEM), DataGridView)

            Dim strPrinterTable As String = "PPPrinter"
            If PD_SYORI.sMenuRet = "MS8201" Then
                strPrinterTable = "PLPrinter"
            End If

            Dim strFormNo As String = ""

            Dim oleda As New OleDb.OleDbDataAdapter
            Dim oleCb As New OleDb.OleDbCommandBuilder
            Dim tbl As New DataTable

            Try

                For Each selCell As DataGridViewCell In .SelectedCells

                    strFormNo = .Rows(selCell.RowIndex).Cells(0).Value.ToString

                    If Nothing = .Rows(selCell.RowIndex).Cells(selCell.ColumnIndex).FormattedValue.ToString Then

                        '無かったら追加
                        PD_SQLWORK = "Insert Into " & strPrinterTable
                        PD_SQLWORK = PD_SQLWORK & " (PFormNo,PFormName,SettingNo)"
                        ' The form name from column 1 has its quotes doubled so it stays a valid
                        ' SQL literal.
                        PD_SQLWORK = PD_SQLWORK & " Values(" & strFormNo & ",'" & Replace(.Rows(selCell.RowIndex).Cells(1).Value.ToString, "'", "''") & "',"

                        If selCell.ColumnIndex = 4 Then
                            PD_SQLWORK = PD_SQLWORK & "2"
                        Else
                            PD_SQLWORK = PD_SQLWORK & "1"
                        End If

                        PD_SQLWORK = PD_SQLWORK & ")"
                        Call PF_EXECUTENONQUERY(PD_SQLWORK)

                    End If

                    PD_SQLWORK = "Select * From " & strPrinterTable & " Where PFormNo = " & strFormNo & " And SettingNo = "
                    If selCell.ColumnIndex = 4 Then
                        PD_SQLWORK = PD_SQLWORK & "2"
                    Else
                        PD_SQLWORK = PD_SQLWORK & "1"
                    End If
                    Console.WriteLine(PD_SQLWORK)

                    oleda = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    oleCb = New OleDb.OleDbCommandBuilder(oleda)
                    tbl = New DataTable
                    oleda.Fill(tbl)

                    '全コピーの場合は、データをアレする
                    If 0 < tbl.Rows.Count Then

                        For i As Integer = 0 To tbl.Columns.Count - 1
                            Select Case tbl.Columns(i).ColumnName.ToString
                                ' Identity, ownership and default-flag columns keep the target's
                                ' values, so the paste changes printer details without moving the
                                ' row to another form or making it the default.
                                Case "ID", "PFormNo", "PFormName", "SettingNo", "DefaultCheck"
                                    Continue For
                            End Select
                            ' Columns are copied by name; source and target share one table, so
                            ' every target column exists in S_COPY_ROW.
                            tbl.Rows(0).Item(tbl.Columns(i).ColumnName) = S_COPY_ROW.Item(tbl.Columns(i).ColumnName)
                        Next

                    End If

                    oleda.Update(tbl)

                    tbl.Dispose()
                    oleCb.Dispose()
                    oleda.Dispose()

                Next selCell

            Catch ex As Exception
                MsgBox(Err.Description)
            End Try

            tbl.Dispose()
            oleCb.Dispose()
            oleda.Dispose()

            ' The reload repaints the pasted cells with their new names and red/black state.
            S_GRIDLIST()

        End With


    End Sub

End Class
