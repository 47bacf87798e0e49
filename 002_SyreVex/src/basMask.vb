' Loads the application settings and opens the chosen data file, copies its working tables into a
' separate work file, and later writes reserve and list data back from the work file into the data
' file, plus reads IME readings into text boxes. PF_SETTING_GET runs first and fills
' PD_SYSTEM_SETTING with folders, fonts, flags and the auxiliary database connections.
' PF_SETMDBCHANGE then replaces PD_connection_DATA, loads SSSetting and SMMask into shared tables,
' starts S_SETMDBCHANGE in the background and calls PF_MDBWORKSETUP to rebuild _work.mdb.
' PS_SAVE_RESERVE and PS_SAVE_LIST move DRData and DSData from the work file back into the data
' file with SELECT INTO ... IN. All of these share the module-level connections, commands and
' tables, so each opens a connection only when it finds it closed.
Imports System.Data.OleDb

Module basMask
    ''' <summary>
    ''' Win32 and IMM32 entry points used only by LsGetChildWindow and LsGetPhonetic; window handles
    ''' and the input context are passed and returned as Integer.
    ''' </summary>
    Public Declare Function GetForegroundWindow Lib "user32.dll" () As Integer

    Public Declare Function GetTopWindow Lib "user32.dll" (ByVal hWnd As Integer) As Integer

    Public Declare Function ImmGetContext Lib "IMM32" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' Bound to the ANSI export through the alias, so the caller supplies a pre-sized String buffer
    ''' together with its length in dwBufLen.
    ''' </summary>
    Public Declare Function ImmGetCompositionString Lib "IMM32" Alias "ImmGetCompositionStringA" (ByVal himc As Integer, ByVal dwIndex As Integer, ByVal lpBuf As String, ByVal dwBufLen As Integer) As Integer

    Public Declare Function ImmReleaseContext Lib "IMM32" (ByVal hWnd As Integer, ByVal himc As Integer) As Integer

    ''' <summary>
    ''' Flags that select which part of the IME composition ImmGetCompositionString returns; of
    ''' these, only GCS_RESULTREADSTR (the reading of the finished result) is passed anywhere in
    ''' this module.
    ''' </summary>
    Public Const GCS_COMPATTR As Integer = &H10
    Public Const GCS_COMPCLAUSE As Integer = &H20
    Public Const GCS_COMPREADATTR As Integer = &H2
    Public Const GCS_COMPREADCLAUSE As Integer = &H4
    Public Const GCS_COMPREADSTR As Integer = &H1
    Public Const GCS_COMPSTR As Integer = &H8
    Public Const GCS_CURSORPOS As Integer = &H80
    Public Const GCS_DELTASTART As Integer = &H100
    Public Const GCS_RESULTCLAUSE As Integer = &H1000
    Public Const GCS_RESULTREADCLAUSE As Integer = &H400
    Public Const GCS_RESULTREADSTR As Integer = &H200
    Public Const GCS_RESULTSTR As Integer = &H800

    ''' <summary>
    ''' Last row index (Rows.Count - 1) of PD_DATATABLE_MASKALL, PD_DATATABLE_MASKBAS and
    ''' PD_DATATABLE_MASKDBL, set by PF_SETMDBCHANGE; an empty table gives -1, so a For loop from 0
    ''' to that value runs no times.
    ''' </summary>
    Public Pb_MaskALLRow As Integer = 0
    Public Pb_MaskBasRow As Integer = 0
    Public Pb_MaskLinRow As Integer = 0

    ''' <summary>
    ''' Returns the child at the top of the Z order of the foreground window, which is the window
    ''' whose IME context LsGetPhonetic reads; the result is 0 when the foreground window has no
    ''' child.
    ''' </summary>
    Public Function LsGetChildWindow() As Integer
        Dim lsParent As Integer = GetForegroundWindow
        Return GetTopWindow(lsParent)
    End Function
    ''' <summary>
    ''' Reads the reading string of the last IME result and returns it only when it differs from the
    ''' value seen on the previous call, otherwise Nothing. lsBefore is Static, so the comparison
    ''' spans every caller, not just one text box.
    ''' </summary>
    Public Function LsGetPhonetic() As String
        Static lsBefore As String
        Dim ls As String
        Dim li As Integer
        Dim lhimc As Integer

        ' A 255-space buffer is handed to the API with Len(ls) as its size; whatever the call does
        ' not fill stays as spaces or NUL characters and is cleaned out below.
        ls = Space(255)
        Dim lhWnd As Integer
        Dim lsR As String

        lhWnd = LsGetChildWindow()
        lhimc = ImmGetContext(lhWnd)
        li = ImmGetCompositionString(lhimc, GCS_RESULTREADSTR, ls, Len(ls))
        ' Each ImmGetContext is paired with ImmReleaseContext straight after the single read,
        ' before any string handling.
        li = ImmReleaseContext(lhWnd, lhimc)
        If ls = Nothing Then
            LsGetPhonetic = Nothing
        Else
            ' NUL characters are removed first. A result that is exactly one space is kept as is;
            ' any other result has every space removed, which also drops the buffer padding, e.g.
            ' a short reading followed by 250 padding spaces comes back as the reading alone.
            lsR = ls.Replace(vbNullChar, "")
            If Not lsR = " " Then
                lsR = lsR.Replace(" ", "")
            End If
            ' Repeated calls with no new IME result yield the same cleaned text and so return
            ' Nothing; VB string comparison also treats Nothing and "" as equal, so an empty
            ' reading after the initial Nothing state returns Nothing too.
            If lsBefore = lsR Then
                LsGetPhonetic = Nothing
            Else
                LsGetPhonetic = lsR
            End If
            lsBefore = lsR
        End If
    End Function
    ''' <summary>
    ''' Appends the latest IME reading from LsGetPhonetic to setTextBox, clearing that box first
    ''' when getTextBox is empty, then removes the fixed half-width katakana text in the Replace
    ''' call and passes the result through PF_STRINGMID2 with the box's MaxByteLength.
    ''' </summary>
    Public Sub PS_FURIKANA(ByVal getTextBox As CS_MaxByteTextBox, ByRef setTextBox As CS_MaxByteTextBox)
        ' backTextBox is the same control object as setTextBox, so every edit below lands on the
        ' target box.
        Dim backTextBox As CS_MaxByteTextBox = setTextBox
        If getTextBox.Text = "" Then setTextBox.Text = ""
        ' Moving the caret to the end before assigning SelectedText makes the reading get inserted
        ' after the existing text instead of replacing a selection.
        backTextBox.SelectionStart = Len(backTextBox.Text)
        backTextBox.SelectedText = LsGetPhonetic()
        backTextBox.Text = backTextBox.Text.Replace("ｶﾌﾞｼｷｶｲｼｬ", "")
        ' PF_STRINGMID2 is called from position 1 with the box's MaxByteLength, and its result
        ' replaces the text after the Replace has shortened it.
        backTextBox.Text = PF_STRINGMID2(backTextBox.Text, 1, backTextBox.MaxByteLength)
    End Sub
    '*******************************************
    '   マスタ保留にデータセット
    '   EXIT: if WORK WORKMDB not Open.
    '
    '   Creeation Date
    '               2013.08.26
    '
    '   HistorySet
    '        2013.08.26  start
    '              
    '********************************************
    Public Sub PS_SAVE_RESERVE()
        ' Every runtime error is suppressed and execution continues with the next statement, so
        ' the Err.Number test inside the loop is the only error check; a failing DROP or SELECT
        ' INTO further down just falls through to the next step.
        On Error Resume Next

        Dim lICnt As Integer
        Dim lITime As Double
        Dim strDis As String = Nothing

        ' Nothing is done unless _work.mdb exists in the work folder and holds DRData. Table
        ' checks here pass 1 where the following command runs on the work connection and 0 where
        ' it runs on the data connection.
        If Not PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb") Then
            Exit Sub
        End If
        If Not PF_TABLEEXISTS("DRData", 1, Nothing, False) Then
            Exit Sub
        End If

        ' Retry loop: the work file's DRData is read into a DataTable to count its rows. While the
        ' read ends with Err.Number 3704, the status text is toggled and the loop busy-waits 0.3
        ' seconds before retrying; success or any other error leaves the loop with the count from
        ' the last read, or 0.
        Do
            Cursor.Current = Cursors.WaitCursor
            Err.Clear()
            PD_adapter_WORK = New OleDbDataAdapter("Select * From DRData", PD_connection_WORK)
            PD_DATATABLE_WORK = New DataTable
            PD_adapter_WORK.Fill(PD_DATATABLE_WORK)
            lICnt = PD_DATATABLE_WORK.Rows.Count
            If Err.Number = 3704 Then
                ' strDis alternates between the message and Nothing on each retry, so the status
                ' bar text flashes on and off every 0.3 seconds while the loop keeps waiting.
                If strDis = "予約データ確認中" Then
                    strDis = Nothing
                Else
                    strDis = "予約データ確認中"
                End If
                PS_SETSTATUS(0, strDis)
                lITime = DateAndTime.Timer
                ' Busy wait on DateAndTime.Timer, which counts seconds since midnight; e.g. a
                ' start at 100.0 keeps looping until Timer reaches 100.3.
                Do Until lITime + 0.3 <= DateAndTime.Timer
                Loop
            Else
                Exit Do
            End If
        Loop
        ' Only the row count is used from here on, so the filled table and its adapter are
        ' released before the write-back.
        PD_DATATABLE_WORK.Dispose()
        PD_adapter_WORK.Dispose()
        Cursor.Current = Cursors.Default
        PS_SETSTATUS(0, Nothing)
        ' Reserve rows exist in the work file. If the user answers No, every row of DRData and
        ' DRDataLines in the data file is deleted and the sub ends. Otherwise both data-file
        ' tables are dropped and recreated from the work file. When the count is 0, nothing is
        ' written back.
        If lICnt > 0 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("ReserveSave"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                If PF_TABLEEXISTS("DRData", 0, Nothing, True) Then
                    PD_command_DATA.CommandText = "Delete * From DRData"
                    PD_command_DATA.ExecuteNonQuery()
                End If
                If PF_TABLEEXISTS("DRDataLines", 0, Nothing, True) Then
                    PD_command_DATA.CommandText = "Delete * From DRDataLines"
                    PD_command_DATA.ExecuteNonQuery()
                End If
                Exit Sub
            End If
            ' SELECT INTO creates its target table, so an existing DRData or DRDataLines in the
            ' data file has to be dropped before the copy below can run.
            If PF_TABLEEXISTS("DRData", 0, Nothing, True) Then
                PD_command_DATA.CommandText = "DROP TABLE DRData"
                PD_command_DATA.ExecuteNonQuery()
            End If
            If PF_TABLEEXISTS("DRDataLines", 0, Nothing, True) Then
                PD_command_DATA.CommandText = "DROP TABLE DRDataLines"
                PD_command_DATA.ExecuteNonQuery()
            End If

            ' strDis is reused to hold the full path of the current data file, e.g. folder
            ' "C:\SytemexData\" and name "abc" give "C:\SytemexData\abc.mdb".
            strDis = PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb"
            If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
            ' Runs on the work connection; the IN clause names the data file as the destination,
            ' so rows move from the work file into a new DRData there. The path is placed inside
            ' single quotes in the SQL text.
            PD_command_WORK.CommandText = "SELECT DRData.* INTO DRData IN '" & strDis & "' FROM DRData"
            PD_command_WORK.ExecuteNonQuery()
            ' DRData was confirmed at the top, but DRDataLines is copied only when the work file
            ' actually has it.
            If PF_TABLEEXISTS("DRDataLines", 1, Nothing, True) Then
                PD_command_WORK.CommandText = "SELECT DRDataLines.* INTO DRDataLines IN '" & strDis & "' FROM DRDataLines"
                PD_command_WORK.ExecuteNonQuery()
            End If
        End If
    End Sub

    '*******************************************
    '   一覧印刷データ
    '       ※保留処理終了後に実行
    '   EXIT: if WORK WORKMDB not Open.
    '
    '   Creeation Date
    '               2013.09.06
    '
    '   HistorySet
    '        2013.09.06  start
    '              
    '********************************************
    Public Sub PS_SAVE_LIST()
        ' Same retry and write-back pattern as PS_SAVE_RESERVE, applied to DSData and DSDataLines,
        ' with no confirmation dialog. Only rows whose W_No is not Null are counted and copied.
        On Error Resume Next
        Dim lICnt As Integer
        Dim lITime As Double
        Dim strDis As String = Nothing
        If Not PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb") Then
            Exit Sub
        End If
        If Not PF_TABLEEXISTS("DSData", 1, Nothing, False) Then
            Exit Sub
        End If
        Do
            Cursor.Current = Cursors.WaitCursor
            Err.Clear()
            ' The work connection is opened inside the loop, on each retry, whenever it is found
            ' closed.
            If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
            ' ExecuteScalar returns the single count value. If the query fails with an error
            ' number other than 3704, lICnt keeps its earlier value, which is 0 on the first pass.
            PD_command_WORK.CommandText = "Select Count(AutoNo) as cnt From DSData WHERE NOT W_No IS NULL"
            lICnt = PD_command_WORK.ExecuteScalar
            If Err.Number = 3704 Then
                If strDis = "一覧印刷データ確認中" Then
                    strDis = Nothing
                Else
                    strDis = "一覧印刷データ確認中"
                End If

                PS_SETSTATUS(0, strDis)
                lITime = DateAndTime.Timer
                Do Until lITime + 0.3 <= DateAndTime.Timer
                Loop
            Else
                Exit Do
            End If
        Loop
        Cursor.Current = Cursors.Default
        PS_SETSTATUS(0, Nothing)
        ' With no counted rows, DSData and DSDataLines in the work file are emptied and nothing is
        ' written to the data file, whose DSData stays as it was.
        If lICnt = 0 Then
            If PF_TABLEEXISTS("DSData", 1, Nothing, True) Then
                PD_command_WORK.CommandText = "Delete * from DSData"
                PD_command_WORK.ExecuteNonQuery()
            End If
            If PF_TABLEEXISTS("DSDataLines", 1, Nothing, True) Then
                PD_command_WORK.CommandText = "Delete * from DSDataLines"
                PD_command_WORK.ExecuteNonQuery()
            End If
        Else
            ' The data file's DSData and DSDataLines are dropped and then recreated from the work
            ' file; DSData receives only rows with a W_No, while DSDataLines is copied in full
            ' when the work file has it.
            If lICnt > 0 Then
                If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                If PF_TABLEEXISTS("DSData", 0, Nothing, True) Then
                    PD_command_DATA.CommandText = "drop table DSData"
                    PD_command_DATA.ExecuteNonQuery()
                End If

                If PF_TABLEEXISTS("DSDataLines", 0, Nothing, True) Then
                    PD_command_DATA.CommandText = "drop table DSDataLines"
                    PD_command_DATA.ExecuteNonQuery()
                End If
                strDis = PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb"
                PD_command_WORK.CommandText = "SELECT DSData.* INTO DSData IN '" & strDis & "' FROM DSData WHERE NOT W_No IS NULL"
                PD_command_WORK.ExecuteNonQuery()
                If PF_TABLEEXISTS("DSDataLines", 1, Nothing, True) Then
                    PD_command_WORK.CommandText = "SELECT DSDataLines.* INTO DSDataLines IN '" & strDis & "' FROM DSDataLines"
                    PD_command_WORK.ExecuteNonQuery()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the settings XML into PD_SYSTEM_SETTING and the shared fonts, then prepares the postal
    ''' and auxiliary database connections. Returns 2 when _MailFile.mdb is missing or any exception
    ''' occurs, 1 when the auxiliary database or the mask list file cannot be found, and 0 when
    ''' everything completes.
    ''' </summary>
    Public Function PF_SETTING_GET() As Byte
        Dim getXmlMsg As PD_XML_MSGBOX_TYPE = Nothing
        Try
            FMMain.Text = PD_APPTITLE & "( " & PD_FILEVERSION & " )   "

            PF_SETTING_GET = 0
            Dim strDisplay As String = Nothing
            With PD_SYSTEM_SETTING
                .sDataFolder = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "Folder", "Data", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' A missing data folder setting falls back to the fixed folder literal.
                If .sDataFolder = Nothing Then .sDataFolder = "C:\SytemexData\"
                ' The work folder is not read from the XML at this step; it keeps its current
                ' value and falls back to the same fixed folder when it is still unset.
                PS_DELXMLSELECTNODELIST("Work", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Folder", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                If .sWorkFolder = Nothing Then .sWorkFolder = "C:\SytemexData\"
                Dim gsfonts As String = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "Menu", "Name", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Single.Parse throws on a missing or non-numeric size, and the outer Catch then
                ' reports the error and returns 2.
                Dim gfsize As Single = Single.Parse(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "Menu", "Size", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
                PD_FONT_MENU = New Font(gsfonts, gfsize)
                gsfonts = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "Reference", "Name", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gfsize = Single.Parse(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "Reference", "Size", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
                PD_FONT_REFERENCE = New Font(gsfonts, gfsize)
                ' The popup font is the system menu font capped at 8 points, e.g. a 9-point system
                ' menu font becomes an 8-point font of the same family.
                PD_FONT_POPUP = SystemFonts.MenuFont
                If PD_FONT_POPUP.SizeInPoints > 8 Then PD_FONT_POPUP = New Font(PD_FONT_POPUP.Name, 8)
                PS_DELXMLSELECTNODELIST("Print", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' The print font is read from the display-message XML rather than the settings
                ' XML, and here the size text is converted implicitly instead of through
                ' Single.Parse.
                gsfonts = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSIset", "Form", "Font", "Name", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gfsize = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSIset", "Form", "Font", "Size", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                PD_FONT_PRINT = New Font(gsfonts, gfsize)

                gsfonts = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "Card", "Name", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gfsize = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "Card", "Size", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                PD_FONT_CARD = New Font(gsfonts, gfsize)

                gsfonts = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "List", "Name", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gfsize = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "List", "Size", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                PD_FONT_LIST = New Font(gsfonts, gfsize)

                gsfonts = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "MenuStrip", "Name", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                gfsize = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "MenuStrip", "Size", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                PD_FONT_MENUSTRIP = New Font(gsfonts, gfsize)

                ' The PrintMenu font is read only when that node has exactly two children.
                ' Otherwise the node is rebuilt from the system menu font with a Name child and
                ' then a Size child, saving the file after each. In that branch gsfonts and gfsize
                ' still hold the MenuStrip values, so PD_FONT_PMENU uses the MenuStrip font until
                ' the rebuilt node is read on a later run.
                If PF_GETXMLCHILDCOUNT(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "PrintMenu", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) = 2 Then
                    gsfonts = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "PrintMenu", "Name", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    gfsize = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", "PrintMenu", "Size", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Else
                    PS_DELXMLSELECTNODELIST("PrintMenu", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Font", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Dim document As XDocument = XDocument.Load(PD_SYSTEM_SETTING.sSettingXML)
                    Dim elementName As XElement = New XElement("PrintMenu", _
                                            New XElement("Name", SystemFonts.MenuFont.Name))
                    ' The new node goes under the last Font element of System_Setting; if there is
                    ' none, Last throws and the Catch returns 2.
                    document.Elements("System_Setting").Elements("Font").Last.Add(elementName)
                    document.Save(PD_SYSTEM_SETTING.sSettingXML)

                    Dim elementSize As XElement = New XElement("Size", SystemFonts.MenuFont.SizeInPoints)
                    document.Elements("System_Setting").Elements("Font").Elements("PrintMenu").Last.Add(elementSize)
                    document.Save(PD_SYSTEM_SETTING.sSettingXML)
                End If

                PD_FONT_PMENU = New Font(gsfonts, gfsize)
                .sBackDir = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "Folder", "BackUp", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                If .sBackDir = Nothing Then .sBackDir = "C:\"
                ' An empty SetMdb value is replaced by the fixed placeholder text, which the next
                ' line then compares against.
                .sMdbName = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "SetMdb", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                If .sMdbName = "" Then .sMdbName = "データなし"
                If .sMdbName = "データなし" Then PF_SETTING_GET = 1
                ' For the ON/OFF keys read below, only the exact text "ON" turns a flag on, and
                ' blank or any other text turns it off. SaveComplet and AppEnd are the exceptions:
                ' blank counts as on there, and only other text turns them off.
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "印刷中止", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sPrnJob = False
                    Case "ON"
                        .sPrnJob = True
                    Case Else
                        .sPrnJob = False
                End Select

                ' BackupSet maps blank to 0, "ON" to 1, "AutoD" to 2, "AutoW" to 3 and "AutoM" to
                ' 4; any other text also gives 0.
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "BackupSet", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sBackup = 0
                    Case "ON"
                        .sBackup = 1
                    Case "AutoD"
                        .sBackup = 2
                    Case "AutoW"
                        .sBackup = 3
                    Case "AutoM"
                        .sBackup = 4
                    Case Else
                        .sBackup = 0
                End Select
                ' Stored as read, with no default for a blank value.
                .sBackupCount = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "BackupCount", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' PreviewMenu gives 0 for blank and "ON", 2 for exactly "NO", and 1 for any other
                ' text, so an unexpected value does not fall back to the default.
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "PreviewMenu", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sPreviewMenu = 0
                    Case "ON"
                        .sPreviewMenu = 0
                    Case "NO"
                        .sPreviewMenu = 2
                    Case Else
                        .sPreviewMenu = 1
                End Select
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "BlankLine", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sBlankLine = False
                    Case "ON"
                        .sBlankLine = True
                    Case Else
                        .sBlankLine = False
                End Select
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "UpdateCheck", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sUpdateCheck = False
                    Case "ON"
                        .sUpdateCheck = True
                    Case Else
                        .sUpdateCheck = False
                End Select
                ' Any text that IsDate accepts becomes the next update-check date; blank or
                ' unparseable text gives today. The YbcodeNext key below follows the same rule.
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "UpdateNext", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sUpdateNext = Today
                    Case Else
                        If IsDate(strDisplay) Then
                            .sUpdateNext = CDate(strDisplay)
                        Else
                            .sUpdateNext = Today
                        End If

                End Select
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "YbcodeCheck", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sYbcodeCheck = False
                    Case "ON"
                        .sYbcodeCheck = True
                    Case Else
                        .sYbcodeCheck = False
                End Select
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "YbcodeNext", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sYbcodeNext = Today
                    Case Else
                        If IsDate(strDisplay) Then
                            .sYbcodeNext = CDate(strDisplay)
                        Else
                            .sYbcodeNext = Today
                        End If
                End Select
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "SaveComplet", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sSaveComplet = True
                    Case "ON"
                        .sSaveComplet = True
                    Case Else
                        .sSaveComplet = False
                End Select

                ' A blank PreviewSize gives 0; any other text is assigned directly and converted
                ' implicitly to the field's type.
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "PreviewSize", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sPreviewSize = 0
                    Case Else
                        .sPreviewSize = strDisplay
                End Select

                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "AppEnd", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sAppEnd = True
                    Case "ON"
                        .sAppEnd = True
                    Case Else
                        .sAppEnd = False
                End Select
                ' Same rule as PreviewSize: blank gives 0 and any other text is assigned directly
                ' as the print menu location.
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "PrintMenu", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sPrintMenuLocation = 0
                    Case Else
                        .sPrintMenuLocation = strDisplay
                End Select
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "WindowMax", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sWindowMax = False
                    Case "ON"
                        .sWindowMax = True
                    Case Else
                        .sWindowMax = False
                End Select
                ' Only the exact text "1" selects main menu 1; everything else, blank included,
                ' gives 0.
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "MainMenu", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case "1"
                        .sMainMenu = 1
                    Case Else
                        .sMainMenu = 0
                End Select
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "PsetNocheck", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sPsetNocheck = False
                    Case "ON"
                        .sPsetNocheck = True
                    Case Else
                        .sPsetNocheck = False
                End Select

                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "PsetNoCopy", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sPsetNoCopy = False
                    Case "ON"
                        .sPsetNoCopy = True
                    Case Else
                        .sPsetNoCopy = False
                End Select

                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "TextBoxClick", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sTextBoxClick = False
                    Case "ON"
                        .sTextBoxClick = True
                    Case Else
                        .sTextBoxClick = False
                End Select

                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "ReferenceFind", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sReferenceFind = False
                    Case "ON"
                        .sReferenceFind = True
                    Case Else
                        .sReferenceFind = False
                End Select

                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "CustomerBar", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sCustomerBar = False
                    Case "ON"
                        .sCustomerBar = True
                    Case Else
                        .sCustomerBar = False
                End Select

                ' Menu height and width are assigned directly from the XML text with no default
                ' for a blank value.
                PD_SYSTEM_SETTING.sMenuHeight = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "MenuHeight", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                PD_SYSTEM_SETTING.sMenuWidth = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "MenuWidth", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' DMProcess accepts "1" and "2"; blank or anything else gives 0.
                strDisplay = PF_GETXMLSTRING(.sSettingXML, "System_Setting", "DMProcess", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Select Case strDisplay
                    Case ""
                        .sDMProcess = 0
                    Case "1"
                        .sDMProcess = 1
                    Case "2"
                        .sDMProcess = 2
                    Case Else
                        .sDMProcess = 0
                End Select

                ' The postal database must sit in the work folder. Its connection object and
                ' command are created here without opening the connection, PS_VERUPYBFILE runs,
                ' and sYBDICNEW records whether YBNO_ALL has a SYANM field. Without the file, the
                ' message has _FOLDER_ replaced by the work folder and the function returns 2.
                If IO.File.Exists(PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb") Then
                    PDCONNECTION_POST = New OleDbConnection With {
                        .ConnectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb"}
                    PDCOMMAND_POST = PDCONNECTION_POST.CreateCommand
                    PS_VERUPYBFILE()

                    If PF_TABLE_FIELDCHECK("YBNO_ALL", "SYANM", 3, PDCONNECTION_POST) Then
                        PD_SYSTEM_SETTING.sYBDICNEW = True
                    Else
                        PD_SYSTEM_SETTING.sYBDICNEW = False
                    End If
                Else
                    getXmlMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("PostalMdbErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    getXmlMsg.sMSGTEXT = getXmlMsg.sMSGTEXT.Replace("_FOLDER_", PD_SYSTEM_SETTING.sWorkFolder)
                    MsgBox(getXmlMsg.sMSGTEXT, getXmlMsg.sMSGSTYLE, getXmlMsg.sMSGTITLE)
                    Return 2
                End If

                ' An auxiliary file named without the leading underscore is renamed to the
                ' underscored name, so later runs find _hojyo.mdb directly; with neither file
                ' present the user is told the folder and the function returns 1.
                If Not IO.File.Exists(PD_SYSTEM_SETTING.sDataFolder & "_hojyo.mdb") Then
                    If IO.File.Exists(PD_SYSTEM_SETTING.sDataFolder & "hojyo.mdb") Then
                        My.Computer.FileSystem.RenameFile(PD_SYSTEM_SETTING.sDataFolder & "hojyo.mdb", "_hojyo.mdb")
                    End If
                End If
                If IO.File.Exists(PD_SYSTEM_SETTING.sDataFolder & "_hojyo.mdb") Then
                    ' The connection is created but not opened here, and PS_VERUPHOJYO runs right
                    ' after the command is bound to it.
                    PDCONNECTION_HOJYO = New OleDbConnection With {
                         .ConnectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & "_hojyo.mdb"}
                    PDCOMMAND_HOJYO = PDCONNECTION_HOJYO.CreateCommand
                    PS_VERUPHOJYO()
                Else
                    getXmlMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("SupportMdbErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    getXmlMsg.sMSGTEXT = getXmlMsg.sMSGTEXT.Replace("_FOLDER_", PD_SYSTEM_SETTING.sDataFolder)
                    MsgBox(getXmlMsg.sMSGTEXT, getXmlMsg.sMSGSTYLE, getXmlMsg.sMSGTITLE)
                    Return 1
                End If

                ' The mask list file gets the same rename treatment, but when it is missing the
                ' function returns 1 without showing any message.
                If Not IO.File.Exists(PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap") Then
                    If IO.File.Exists(PD_SYSTEM_SETTING.sDataFolder & "MaskList.ap") Then
                        My.Computer.FileSystem.RenameFile(PD_SYSTEM_SETTING.sDataFolder & "MaskList.ap", "_MaskList.Ap")
                    Else
                        Return 1
                    End If
                End If
            End With
            ' Reached only when none of the early Returns fired, so a completed load always
            ' returns 0.
            PF_SETTING_GET = 0
        Catch ex As Exception
            ' Any exception shows its HResult and message followed by a fixed closing notice, and
            ' the function returns 2.
            MsgBox(ex.HResult.ToString & "/" & ex.Message & vbCrLf & "楽送を終了します。", MsgBoxStyle.Exclamation, PD_APPTITLE)
            Return 2
        End Try
    End Function

    '*******************************************
    '   MDBファイル変更
    '
    '   Parm:  PATHを含めないMDBファイル名（返送ファイル名）
    '   Rtn :   成功時 True
    '
    '   Creeation Date
    '               2013.06.28
    '
    '   HistorySet
    '        2013.06.28  start
    '        2014.01.26  Bug-Fixed   Err.Clear(所得データ削除チェックON)
    '
    '********************************************
    Public Function PF_SETMDBCHANGE(ByVal strMdbName As String) As Boolean
        ' Makes strMdbName the active data file: it checks the file, reopens PD_connection_DATA,
        ' loads SSSetting and SMMask into shared settings and tables, starts S_SETMDBCHANGE, then
        ' rebuilds the work file through PF_MDBWORKSETUP. Returns False when the file, SSSetting
        ' or SMMask is missing or unreadable, or when work setup reports failure; errors while
        ' loading the mask tables only show a message and still return True.
        Dim intPoint As Integer = 0
        Dim selectKana As String = ""
        Dim intRow As Integer = 0
        Dim getXmlMsg As PD_XML_MSGBOX_TYPE = Nothing
        Dim intSelect As Integer = 0
        Dim intNodeCount As Integer = 0
        Dim errMessage As String = ""
        Dim dtLines As Long
        Dim dtWork As Long
        PF_SETMDBCHANGE = True
        ' PD_FILENAME_DATAMDB holds the path without extension until the existence checks are
        ' done, and ".mdb" is appended afterwards.
        PD_FILENAME_DATAMDB = PD_SYSTEM_SETTING.sDataFolder & strMdbName
        If Not PF_FILEEXISTS(PD_FILENAME_DATAMDB & ".mdb") Then
            ' In autorun mode a missing file only clears the flags and returns False;
            ' interactively, a message is shown and the menu's data text box is cleared as well.
            If "AUTORUN" = PD_AUTORUN_SETTING.sAutoRun Then
                PD_SYSTEMTABLE_CHECK = False
                PF_SETMDBCHANGE = False
            Else
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("mdbfile_notexit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                FMMenu.TextData.Text = Nothing
                PD_SYSTEMTABLE_CHECK = False
                PF_SETMDBCHANGE = False
            End If
        Else

            ' sldbChck records whether the Access lock file exists next to the data file.
            If PF_FILEEXISTS(PD_FILENAME_DATAMDB & ".ldb") Then
                PD_SYSTEM_SETTING.sldbChck = True
            Else
                PD_SYSTEM_SETTING.sldbChck = False
            End If

            PD_FILENAME_DATAMDB = PD_FILENAME_DATAMDB & ".mdb"

            '2020/06/18 追加
            'データサイズチェックを追加
            '1.000.000.000（1GB）を超えたら案内を表示

            Dim dataFileinfo As New IO.FileInfo(PD_FILENAME_DATAMDB)
            Dim dataFileSize As Long = dataFileinfo.Length

            ' Files larger than 1,000,000,000 bytes get advice to optimize them, e.g.
            ' 1,200,000,000 bytes shows the message; processing goes on either way.
            If dataFileSize > 1000000000 Then
                Dim sizeAdvice As String = "ファイルサイズが大きくなっています。最適化を行うことを推奨いたします。" & vbCrLf &
                                     "手順" & vbCrLf &
                                     "設定メニュー → ファイル管理 → 対象ファイルを選択 → 最適化"
                System.Windows.Forms.MessageBox.Show(sizeAdvice, PD_APPTITLE)
            End If
            System.Console.WriteLine(dataFileSize.ToString())

            ' Any previous data connection is closed before a new one replaces it; the new
            ' connection is opened at once and PD_command_DATA is bound to it.
            If PD_connection_DATA IsNot Nothing AndAlso PD_connection_DATA.State <> ConnectionState.Closed Then PD_connection_DATA.Close()
            PD_connection_DATA = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_FILENAME_DATAMDB)
            PD_command_DATA = PD_connection_DATA.CreateCommand
            PD_connection_DATA.Open()

            If Not PF_TABLEEXISTS("SSSetting", 0, Nothing, True) Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("systemtable_lost"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                PF_SETMDBCHANGE = False

                Exit Function
            End If


            ' Errors raised by PS_VERUP are ignored so the settings load below still runs.
            Try
                PS_VERUP()
            Catch ex As Exception

            End Try

            Try
                ' Only row 0 of SSSetting is used; an empty table makes Rows(0) throw, and the
                ' Catch reports the system table as lost and returns False.
                PD_DATATABLE_SYSTEM = New DataTable
                PDADAPTER_DATA = New OleDbDataAdapter("SELECT * FROM SSSetting", PD_connection_DATA)
                PDADAPTER_DATA.Fill(PD_DATATABLE_SYSTEM)
                With PD_DATATABLE_SYSTEM
                    ' A NULL column becomes "" through ToString, and VB treats Nothing = "" as
                    ' True, so NULL or empty values give 0; e.g. a NULL DBL_DSPX gives
                    ' sLinesLocationX 0.
                    If Nothing = .Rows(0)("DBLTABLE_LINE").ToString Then
                        PD_SYSTEM_SETTING.sLinesCount = 0
                    Else
                        PD_SYSTEM_SETTING.sLinesCount = .Rows(0)("DBLTABLE_LINE")
                    End If
                    If Nothing = .Rows(0)("DBL_DSPX").ToString Then
                        PD_SYSTEM_SETTING.sLinesLocationX = 0
                    Else
                        PD_SYSTEM_SETTING.sLinesLocationX = .Rows(0)("DBL_DSPX")
                    End If
                    If Nothing = .Rows(0)("DBL_DSPY").ToString Then
                        PD_SYSTEM_SETTING.sLinesLocationY = 0
                    Else
                        PD_SYSTEM_SETTING.sLinesLocationY = .Rows(0)("DBL_DSPY")
                    End If
                    PD_SYSTEM_SETTING.sPrintLayoutName = .Rows(0)("LAYOUT_FIELD").ToString
                    If PD_SYSTEM_SETTING.sPrintLayoutName Is Nothing Then PD_SYSTEM_SETTING.sPrintLayoutName = ""
                    ' System kind 3 needs a layout name; when it is empty, a message is shown and
                    ' the kind falls back to 0.
                    If PD_SYSTEM_SETTING.sSyskbn = 3 Then
                        If PD_SYSTEM_SETTING.sPrintLayoutName = "" Then
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("SimplePrintNameNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            PD_SYSTEM_SETTING.sSyskbn = 0
                        End If
                    End If
                    PD_SYSTEM_SETTING.sPrintPagesField = .Rows(0)("PRINT_FIELD").ToString
                    If PD_SYSTEM_SETTING.sPrintPagesField Is Nothing Then PD_SYSTEM_SETTING.sPrintPagesField = ""
                    PD_SYSTEM_SETTING.sNinusiNoField = .Rows(0)("DA_NO_FIELD").ToString
                    If PD_SYSTEM_SETTING.sNinusiNoField Is Nothing Then PD_SYSTEM_SETTING.sNinusiNoField = ""
                    PD_SYSTEM_SETTING.sNinusiCDField = .Rows(0)("DA_CD_FIELD").ToString
                    If PD_SYSTEM_SETTING.sNinusiCDField Is Nothing Then PD_SYSTEM_SETTING.sNinusiCDField = ""
                    PD_SYSTEM_SETTING.sPrintDateField = .Rows(0)("PrintDateField").ToString
                    If PD_SYSTEM_SETTING.sPrintDateField Is Nothing Then PD_SYSTEM_SETTING.sPrintDateField = ""
                    PD_SYSTEM_SETTING.sPrintTimesField = .Rows(0)("PrintCountField").ToString
                    If PD_SYSTEM_SETTING.sPrintTimesField Is Nothing Then PD_SYSTEM_SETTING.sPrintTimesField = ""
                    If "" = .Rows(0)("FIND_SET").ToString Then
                        PD_SYSTEM_SETTING.sFindMethod = 0
                    Else
                        PD_SYSTEM_SETTING.sFindMethod = CType(.Rows(0)("FIND_SET"), Integer)
                    End If
                    PS_CONNECTION_COUNT(True)

                    ' SORT_SET keeps the sort codes before the first "|", and that part is passed
                    ' to PF_SORTSTRING. A value without "|" gives IndexOf -1, Strings.Left throws
                    ' on a negative length, and the Catch reports the system table as lost.
                    selectKana = .Rows(0)("SORT_SET").ToString
                    If Nothing <> selectKana Then
                        PD_SYORI.sSort = PF_SORTSTRING(Strings.Left(selectKana, selectKana.IndexOf("|")))
                    End If
                End With
                PD_DATATABLE_SYSTEM.Dispose()
                PDADAPTER_DATA.Dispose()
            Catch ex As Exception
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("systemtable_lost"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                PF_SETMDBCHANGE = False
                Exit Function
            End Try
            ' Holds one row per field carrying the ｶｽﾀﾏ marker: SetID is the field number and
            ' GetID the comma-joined groups taken from its setting text.
            PD_DATATABLE_POSTBAR = New DataTable
            With PD_DATATABLE_POSTBAR
                .Columns.Add("SetID", Type.GetType("System.Int32"))
                .Columns.Add("GetID", Type.GetType("System.String"))
            End With

            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
            Try
                If Not PF_TABLEEXISTS("SMMask", 0, Nothing, True) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("fieldtable_lost"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    PF_SETMDBCHANGE = False
                    Exit Function
                End If

                PD_DATATABLE_MASKALL = New DataTable
                PDADAPTER_DATA = New OleDbDataAdapter("Select * From SMMask Order By F_No", PD_connection_DATA)
                PDADAPTER_DATA.Fill(PD_DATATABLE_MASKALL)
                ' Pb_MaskALLRow bounds the loop below and is -1 when SMMask has no rows.
                Pb_MaskALLRow = PD_DATATABLE_MASKALL.Rows.Count - 1

                PD_MASKLIST_ALL = Nothing
                PD_MASKLIST_CARD = Nothing
                PD_MASKLIST_LINE = Nothing
                PD_SYSTEM_SETTING.sFocusField = 0
                With PD_DATATABLE_MASKALL
                    ' Each field number is formatted as ", F" plus three digits and appended to
                    ' the full list and to either the card list (F_Dnp False) or the line list. A
                    ' row whose F_Setting contains the cursor keyword sets sFocusField, and a
                    ' later row overrides an earlier one.
                    For intPoint = 0 To Pb_MaskALLRow
                        selectKana = ", F" & CInt(.Rows(intPoint)("F_No")).ToString("000")
                        PD_MASKLIST_ALL = PD_MASKLIST_ALL & selectKana
                        If .Rows(intPoint)("F_Setting").ToString.Contains("カーソル") Then
                            PD_SYSTEM_SETTING.sFocusField = .Rows(intPoint)("F_No")
                        End If
                        If False = .Rows(intPoint)("F_Dnp") Then
                            PD_MASKLIST_CARD = PD_MASKLIST_CARD & selectKana
                        Else
                            PD_MASKLIST_LINE = PD_MASKLIST_LINE & selectKana
                        End If
                    Next
                End With
                ' Mid from position 2 drops only the leading comma, e.g. ", F001, F012" becomes "
                ' F001, F012" with a leading space.
                PD_MASKLIST_ALL = Mid(PD_MASKLIST_ALL, 2)
                PD_MASKLIST_CARD = Mid(PD_MASKLIST_CARD, 2)
                PD_MASKLIST_LINE = Mid(PD_MASKLIST_LINE, 2)

                Dim ldr() As DataRow
                ' For each field with the ｶｽﾀﾏ marker, the text after the 4-character marker is
                ' cut into 3-character groups joined by commas; e.g. "001002003" gives
                ' "001,002,003". The loop stops when exactly 3 characters remain, so a remainder
                ' that never reaches length 3 makes Substring throw and the Catch shows the
                ' settings error.
                ldr = PD_DATATABLE_MASKALL.Select("F_Setting Like '*ｶｽﾀﾏ*'")
                If 0 < ldr.Length Then
                    intSelect = ldr.Length - 1
                    For intRow = 0 To intSelect
                        Dim fdt As DataRow = PD_DATATABLE_POSTBAR.NewRow
                        Dim selctCtl As String = ldr(intRow).Item("F_Setting").ToString
                        Dim inserCtl As String = Nothing
                        selctCtl = selctCtl.Substring(selctCtl.IndexOf("ｶｽﾀﾏ") + 4)
                        While Not 3 = selctCtl.Length
                            If Nothing <> inserCtl Then
                                inserCtl = inserCtl & ","
                            End If
                            inserCtl = inserCtl & selctCtl.Substring(0, 3)
                            selctCtl = selctCtl.Substring(3)
                        End While
                        inserCtl = inserCtl & "," & selctCtl
                        fdt("SetID") = ldr(intRow).Item("F_No")
                        fdt("GetID") = inserCtl
                        PD_DATATABLE_POSTBAR.Rows.Add(fdt)
                    Next
                End If

                PD_ROWOVERLAP = Nothing
                ' Rows with F_Overlap True are kept as an array of DataRows for later use.
                PD_ROWOVERLAP = PD_DATATABLE_MASKALL.Select("F_Overlap=True")

                ' With no line fields, the line count read from SSSetting is forced to 0.
                If PD_MASKLIST_LINE = Nothing Then
                    PD_SYSTEM_SETTING.sLinesCount = 0
                End If

                PD_DATATABLE_WORK = New DataTable
                PD_DATATABLE_LINES = New DataTable
                PD_DATATABLE_PRINT = New DataTable
                PD_DATALINE_PRINT = New DataTable

                PD_DATATABLE_MASKBAS = New DataTable
                ' Card fields (F_DNP False) and line fields (F_DNP True) are loaded into separate
                ' tables ordered by F_No. sLinesCheck, set just below, decides in PF_MDBWORKSETUP
                ' whether the lines tables are built.
                PDADAPTER_DATA = New OleDbDataAdapter("Select * From SMMask Where F_DNP=False Order By F_No", PD_connection_DATA)
                PDADAPTER_DATA.Fill(PD_DATATABLE_MASKBAS)
                Pb_MaskBasRow = PD_DATATABLE_MASKBAS.Rows.Count - 1

                PD_DATATABLE_MASKDBL = New DataTable
                PDADAPTER_DATA = New OleDbDataAdapter("Select * From SMMask Where F_DNP=True Order By F_No", PD_connection_DATA)
                PDADAPTER_DATA.Fill(PD_DATATABLE_MASKDBL)

                If PD_DATATABLE_MASKDBL.Rows.Count = 0 Then
                    PD_SYSTEM_SETTING.sLinesCheck = False
                Else
                    PD_SYSTEM_SETTING.sLinesCheck = True
                End If

                Pb_MaskLinRow = PD_DATATABLE_MASKDBL.Rows.Count - 1

                PD_DATATABLE_CALCU = New DataTable
                PDADAPTER_DATA = New OleDbDataAdapter("Select * from SMKeisan Order By SumID", PD_connection_DATA)
                ' AddWithKey brings SMKeisan's primary key into PD_DATATABLE_CALCU, which
                ' Rows.Find on that table needs.
                PDADAPTER_DATA.MissingSchemaAction = MissingSchemaAction.AddWithKey
                PDADAPTER_DATA.Fill(PD_DATATABLE_CALCU)
                If PF_TABLEEXISTS("SWInOut", 0, Nothing, True) Then
                    ' sReadDef is set when any SWInOut row is marked default for menu MS0101; if
                    ' SWInOut is missing, sReadDef keeps its previous value.
                    If "0" <> PF_EXECUTESCALAR("Select Count(ID) As cc From SWInOut Where DefaultCheck=True And MenuRet='MS0101'", 0, True) Then
                        PD_SYSTEM_SETTING.sReadDef = True
                    Else
                        PD_SYSTEM_SETTING.sReadDef = False
                    End If
                End If

                If Not PF_TABLEEXISTS("SMGridLayout", 0, Nothing, True) Then
                    PD_SYSTEM_SETTING.sGridLayout = False
                Else
                    PD_SYSTEM_SETTING.sGridLayout = True
                End If


                ' S_SETMDBCHANGE is an Async Sub, so this call returns at its first Await and the
                ' card form and outside data load on in the background; nothing below waits for
                ' them.
                Call S_SETMDBCHANGE()
            Catch ex As Exception
                ' The exception is reported but PF_SETMDBCHANGE is not set to False, so the caller
                ' still gets True.
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("Setting_NotGet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            End Try

            PD_command_DATA.CommandText = "Select Count(AutoNo) As Rcd From DMData"
            dtLines = CInt(PD_command_DATA.ExecuteScalar)
            PD_command_DATA.CommandText = "Select Count(AutoNo) As Rcd From DMData"
            dtWork = CInt(PD_command_DATA.ExecuteScalar)
            ' A False result from PF_MDBWORKSETUP shows the setup error and returns False with the
            ' data connection left open.
            If Not PF_MDBWORKSETUP(strMdbName) Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("workmdb_setuperr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                PF_SETMDBCHANGE = False

                Exit Function
            Else
                'MDB設定後の処理
                If "MS8401" = PD_SYORI.sMenuRet Then Exit Function
                If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                ' Counts DYData rows whose Update_Date is today or earlier and whose Update_Check
                ' is 0, using an Access date literal in yyyy/MM/dd form; a positive count opens
                ' the dRUpdateRun dialog with that count.
                If PF_TABLEEXISTS("DYData", 0, Nothing, True) Then
                    PD_SQLWORK = "Select Count(AutoNo) As cnt From DYData Where Update_Date<=#" & Format(Today, "yyyy/MM/dd") & "# And Update_Check = 0"
                    intPoint = PF_EXECUTESCALAR(PD_SQLWORK, 0, True)
                    If 0 < intPoint Then
                        Dim dRUpdateRun As New dRUpdateRun With {
                            .csCount = intPoint,
                            .StartPosition = FormStartPosition.CenterParent
                        }
                        dRUpdateRun.ShowDialog()

                    End If
                End If

                If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
            End If
        End If

    End Function
    Public Sub PS_UPDATERESERVE()
        ' Counts the same due, unchecked DYData rows as PF_SETMDBCHANGE and, when there are any,
        ' shows a message with _DATE_ replaced by today and _COUNT_ by the count.
        Dim intRow As Integer = 0
        Dim getXmlMsg As PD_XML_MSGBOX_TYPE = Nothing

        If Not PF_TABLEEXISTS("DYData", 0, Nothing, False) Then Exit Sub
        PD_SQLWORK = "Select Count(AutoNo) As cnt From DYData Where Update_Date<=#" & Format(Today, "yyyy/MM/dd") & "# And Update_Check = False"
        intRow = PF_EXECUTESCALAR(PD_SQLWORK, 0, False)
        If 0 < intRow Then
            getXmlMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRSaveReserve", "Form", "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            getXmlMsg.sMSGTEXT = getXmlMsg.sMSGTEXT.Replace("_DATE_", Today.ToString("yyyy/MM/dd"))
            getXmlMsg.sMSGTEXT = getXmlMsg.sMSGTEXT.Replace("_COUNT_", intRow)
            MsgBox(getXmlMsg.sMSGTEXT, getXmlMsg.sMSGSTYLE, getXmlMsg.sMSGTITLE)
        End If

    End Sub
    Public Function PF_MDBWORKSETUP(ByVal strMdbName As String) As Boolean
        ' Rebuilds _work.mdb from the data file strMdbName: unassigned DHData rows become DWData,
        ' the lines tables are copied when sLinesCheck is set, and DRData and DSData are taken
        ' from the data file when it has them or otherwise created from DHData's layout. Each SQL
        ' step sits in its own empty Try, so a failed step is skipped and the next runs; the
        ' function returns True on every path.
        Dim strMDBMOTO As String
        Dim strMDBSAKI As String
        Dim strDELETE As String
        Dim chk90 As Boolean = False

        Dim chkDWD As Boolean = False
        Dim chkDHDL As Boolean = False
        Dim chkDWDL As Boolean = False
        Dim chkDnpW90 As Boolean = False
        Dim chkDRD As Boolean = False
        Dim chkDR As Boolean = False
        Dim chkDRDL As Boolean = False
        Dim chkDRL As Boolean = False
        Dim chkDSD As Boolean = False
        Dim chkDS As Boolean = False
        Dim chkDSDL As Boolean = False
        Dim chkDSL As Boolean = False
        Dim chkRDCopy As Boolean = False

        Dim tableWDNo As Integer
        Dim tableWD As String
        Dim tableWDL As String
        Dim table90 As String
        Dim tableRD As String
        Dim tableRDL As String
        Dim tableSD As String
        Dim tableSDL As String

        PF_MDBWORKSETUP = True
        ' An existing work file is removed first, and PF_ADDWORKMDB creates a new one only when
        ' that removal succeeded or there was no file.
        If PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb") Then
            chk90 = PS_KILLWORKMDB()
        Else
            chk90 = True
        End If
        If chk90 Then
            chk90 = PF_ADDWORKMDB()
        End If
        ' Any open work connection is closed before PD_connection_WORK is replaced with one
        ' pointing at the new work file.
        If Nothing <> PD_connection_WORK.ConnectionString Then
            If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()
        End If

        PD_connection_WORK = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb")
        PD_command_WORK = PD_connection_WORK.CreateCommand

        ' strMDBSAKI is the data file path used in the FROM [path].Table syntax, which lets
        ' commands run on the work connection read tables from the data file.
        strMDBMOTO = PD_SYSTEM_SETTING.sWorkFolder & "_work.mdb"
        strMDBSAKI = PD_SYSTEM_SETTING.sDataFolder & strMdbName & ".mdb"
        strDELETE = "DROP TABLE "

        tableWDNo = 1
        tableWD = "DWData"
        tableWDL = "DWDataLines"
        table90 = "DnpWSet"
        tableRD = "DRData"
        tableRDL = "DRDataLines"
        tableSD = "DSData"
        tableSDL = "DSDataLines"
        ' The first call, with 1, pairs each work-file table name with the flag that later decides
        ' whether that table is dropped from the work file; empty names with False fill the unused
        ' pairs.
        PF_TABLEEXISTSFOR(tableWDNo, tableWD, chkDWD, tableWDL, chkDWDL, table90, chkDnpW90, tableRD, chkDRD, tableRDL, chkDRDL, tableSD, chkDSD, tableSDL, chkDSDL, "", False, "", False, "", False)
        tableWDNo = 0
        tableWDL = "DHDataLines"
        tableRD = "DRData"
        tableRDL = "DRDataLines"
        tableSD = "DSData"
        tableSDL = "DSDataLines"
        ' The second call, with 0, pairs data-file table names with flags that decide below
        ' whether DRData, DSData and their lines are copied from the data file or built from
        ' DHData and DHDataLines.
        PF_TABLEEXISTSFOR(tableWDNo, tableWDL, chkDHDL, tableRD, chkDR, tableRDL, chkDRL, tableSD, chkDS, tableSDL, chkDSL, "", False, "", False, "", False, "", False, "", False)

        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
        ' PD_command_DATA is recreated on the data connection that was just opened.
        PD_command_DATA = PD_connection_DATA.CreateCommand

        If chkDWD Then
            PD_command_WORK.CommandText = strDELETE & "DWData"
            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception

            End Try
        End If
        'DHDataをコピー
        PD_command_WORK.CommandText = "SELECT DHData.* INTO DWData FROM [" & strMDBSAKI & "].DHData WHERE W_No Is Null"
        Try
            PD_command_WORK.ExecuteNonQuery()
        Catch ex As Exception

        End Try
        ' SELECT INTO does not bring over a primary key, so one is added on Autono after each
        ' copy.
        PD_command_WORK.CommandText = "Alter Table DWData Add Constraint Autono Primary Key(Autono)"
        Try
            PD_command_WORK.ExecuteNonQueryAsync()
        Catch ex As Exception
        End Try

        ' The lines tables are handled only when the mask has line fields, as recorded in
        ' sLinesCheck by PF_SETMDBCHANGE.
        If PD_SYSTEM_SETTING.sLinesCheck Then
            If chkDWDL Then
                PD_command_WORK.CommandText = strDELETE & "DWDataLines"
                Try
                    PD_command_WORK.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
            If chkDnpW90 Then
                PD_command_WORK.CommandText = strDELETE & "DnpWSet"
                Try
                    PD_command_WORK.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If

            PD_command_WORK.CommandText = "SELECT DHDataLines.* INTO DWDataLines FROM [" & strMDBSAKI & "].DHDataLines WHERE W_No Is Null"
            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            PD_command_WORK.CommandText = "Alter Table DWDataLines Add Constraint Autono Primary Key(Autono)"
            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception
            End Try

            ' DnpWSet receives the same unassigned DHDataLines rows as DWDataLines, as a separate
            ' table.
            PD_command_WORK.CommandText = "SELECT DHDataLines.* INTO DnpWSet  FROM [" & strMDBSAKI & "].DHDataLines WHERE W_No Is Null"

            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            PD_command_WORK.CommandText = "Alter Table DnpWSet Add Constraint Autono Primary Key(Autono)"

            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If

        If chkDRD Then
            PD_command_WORK.CommandText = strDELETE & "DRData"
            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception

            End Try
        End If
        ' When the data file has DRData, all its rows are copied; otherwise DRData is created with
        ' DHData's columns under the AutoNo Is Null filter.
        If chkDR Then
            PD_SQLWORK = "SELECT DRData.* INTO DRData FROM [" & strMDBSAKI & "].DRData"
        Else
            PD_SQLWORK = "SELECT DHData.* INTO DRData FROM [" & strMDBSAKI & "].DHData WHERE AutoNo Is Null"
        End If
        PD_command_WORK.CommandText = PD_SQLWORK
        Try
            ' sReserveCount takes the number of rows copied, and chkRDCopy is set only when the
            ' copy did not throw; the final drop in the data file depends on it.
            PD_SYSTEM_SETTING.sReserveCount = PD_command_WORK.ExecuteNonQuery()
            chkRDCopy = True
        Catch ex As Exception

        End Try
        PD_command_WORK.CommandText = "Alter Table DRData Add Constraint Autono Primary Key(Autono)"
        Try
            PD_command_WORK.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        ' Print_Date is added to the work file's DRData when that field is missing.
        If Not PF_TABLE_FIELDCHECK("DRData", "Print_Date", 1, Nothing) Then
            'Print_Date フィールドを追加
            PD_command_WORK.CommandText = "Alter Table DRData Add Column Print_Date DATETIME NULL"
            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception
            End Try

        End If

        If PD_SYSTEM_SETTING.sLinesCheck Then
            If chkDRDL Then
                PD_command_WORK.CommandText = strDELETE & "DRDataLines"
                Try
                    PD_command_WORK.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
            ' DRDataLines comes from the data file's DRDataLines when present, otherwise from its
            ' unassigned DHDataLines rows; with neither, no table is created and the key ALTER
            ' below fails silently.
            If chkDRL Then
                PD_command_WORK.CommandText = "SELECT DRDataLines.* INTO DRDataLines FROM [" & strMDBSAKI & "].DRDataLines"
                Try
                    PD_command_WORK.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            ElseIf chkDHDL Then
                PD_command_WORK.CommandText = "SELECT DHDataLines.* INTO DRDataLines FROM [" & strMDBSAKI & "].DHDataLines WHERE W_No Is Null"
                Try
                    PD_command_WORK.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
            PD_command_WORK.CommandText = "Alter Table DRDataLines Add Constraint Autono Primary Key(Autono)"
            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If
        If chkDSD Then
            PD_command_WORK.CommandText = strDELETE & "DSData"
            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception

            End Try
        End If
        ' Same source choice as DRData; the number of rows copied goes into sListCount.
        If chkDS Then
            PD_SQLWORK = "SELECT DSData.* INTO DSData FROM [" & strMDBSAKI & "].DSData"
        Else
            PD_SQLWORK = "SELECT DHData.* INTO DSData FROM [" & strMDBSAKI & "].DHData WHERE AutoNo Is Null"
        End If
        PD_command_WORK.CommandText = PD_SQLWORK
        Try
            PD_SYSTEM_SETTING.sListCount = PD_command_WORK.ExecuteNonQuery()
        Catch ex As Exception

        End Try
        PD_command_WORK.CommandText = "Alter Table DSData Add Constraint Autono Primary Key(Autono)"
        Try
            PD_command_WORK.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        ' PrintCheck is added only when DSData was built from DHData's layout, not when it was
        ' copied from an existing DSData.
        If Not chkDS Then
            PD_command_WORK.CommandText = "ALTER TABLE DSData ADD COLUMN PrintCheck NVARCHAR(10) NULL"
            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If
        If Not PF_TABLE_FIELDCHECK("DSData", "Print_Date", 1, Nothing) Then
            'Print_Date フィールドを追加
            PD_command_WORK.CommandText = "Alter Table DSData Add Column Print_Date DATETIME NULL"
            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End If

        ' DSDataLines follows the same source order as DRDataLines: the data file's DSDataLines
        ' first, then unassigned DHDataLines rows.
        If PD_SYSTEM_SETTING.sLinesCheck Then
            If chkDSDL Then
                PD_command_WORK.CommandText = strDELETE & "DSDataLines"
                Try
                    PD_command_WORK.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
            If chkDSL Then
                PD_command_WORK.CommandText = "SELECT DSDataLines.* INTO DSDataLines FROM [" & strMDBSAKI & "].DSDataLines"
                Try
                    PD_command_WORK.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            ElseIf chkDHDL Then
                PD_command_WORK.CommandText = "SELECT DHDataLines.* INTO DSDataLines FROM [" & strMDBSAKI & "].DHDataLines WHERE W_No Is Null"
                Try
                    PD_command_WORK.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If
            PD_command_WORK.CommandText = "Alter Table DSDataLines Add Constraint Autono Primary Key(Autono)"

            Try
                PD_command_WORK.ExecuteNonQuery()
            Catch ex As Exception
            End Try

        End If

        ' Both connections are closed before the drops below, which go through PF_EXECUTENONQUERY
        ' with 0.
        PD_connection_DATA.Close()
        PD_connection_WORK.Close()

        ' Reserve data now lives in the work file, so once copied the data file's DRData is dropped here;
        ' PS_SAVE_RESERVE writes it back. The data file's DSData is left in place, and
        ' PS_SAVE_LIST replaces it.
        If chkDR AndAlso chkRDCopy Then
            ' If the copy into the work file threw, chkRDCopy stays False and the data file keeps
            ' its DRData.
            PF_EXECUTENONQUERY(strDELETE & "DRData", 0, False)
        End If

        ' DRDataLines is dropped from the data file only when line fields exist and the data file
        ' had DRDataLines.
        If PD_SYSTEM_SETTING.sLinesCheck Then
            If chkDRL Then
                PF_EXECUTENONQUERY(strDELETE & "DRDataLines", 0, False)
            End If
        End If

        PF_MDBWORKSETUP = True
    End Function
    '*******************************************
    '   Creeation Date
    '               2020.02.20
    '
    '   HistorySet
    '        2020.02.20  start
    '
    '********************************************
    Public Function PF_SORTSTRING(ByVal iSetStr As String) As String
        ' Turns a string of 4-character sort codes into an ORDER BY list: the first three digits
        ' are a field number, "000" maps to D_No, and a fourth digit of "1" means ASC while
        ' anything else means DESC. Example: "01210000" gives "F012 ASC,D_No DESC,", keeping the
        ' trailing comma. Empty input returns Nothing, and a length that is not a multiple of 4
        ' makes Substring throw, so Nothing is returned.
        Dim strReturn As String = Nothing
        Dim stGet As String = Nothing
        Dim stSENDWORK As String = Nothing
        Dim stStr(1) As String

        PF_SORTSTRING = Nothing
        Try
            If iSetStr <> Nothing Then
                stGet = iSetStr
                While stGet <> Nothing
                    stSENDWORK = stGet.Substring(0, 4)
                    stStr(0) = stSENDWORK.Substring(0, 3)
                    stStr(1) = " ASC,"
                    If stSENDWORK.Substring(3, 1) <> "1" Then
                        stStr(1) = " DESC,"
                    End If
                    If stStr(0) = "000" Then
                        strReturn = strReturn + "D_No" & stStr(1)
                    Else
                        strReturn = strReturn & "F" & stStr(0) & stStr(1)
                    End If
                    If stGet.Length <= 4 Then
                        Exit While
                    End If
                    stGet = stGet.Substring(4)
                End While
                Return strReturn
            End If
        Catch ex As Exception
            PF_SORTSTRING = Nothing
        End Try
    End Function

    Private Async Sub S_SETMDBCHANGE()
        ' Runs on a thread-pool task with its own connection built from the data connection
        ' string, so it never uses PD_connection_DATA. It loads the SMCARDFORM layout into
        ' PD_ORIG_CONTROL and the SMOutsideData definitions into shared tables; the caller does
        ' not wait for it to finish.
        Await Task.Run(Async Function()
                           Dim intRow As Integer = 0
                           Dim intMax As Integer = 0
                           Dim intSelect As Integer = 0
                           Dim formConnection As New OleDbConnection(PD_connection_DATA.ConnectionString)
                           Dim formAdapter As New OleDbDataAdapter
                           Dim formCommand As OleDbCommand = formConnection.CreateCommand
                           formConnection.Open()
                           Try
                           ' PS_PRINTFORMATFIELDID is awaited before any SMCARDFORM work starts.
                           Await PS_PRINTFORMATFIELDID()
                           If Not PF_TABLEEXISTS("SMCARDFORM", 3, formConnection, True) Then
                               PD_SYSTEM_SETTING.sOriginalForm = False
                           Else
                               formCommand.CommandText = "Select Count(*) As 件数 From SMCARDFORM"
                               ' SMCARDFORM present but empty clears both the custom form flag and
                               ' the custom line flag.
                               If 0 < CInt(formCommand.ExecuteScalar) Then
                                   PD_SYSTEM_SETTING.sOriginalForm = True
                                   ' Ordering by CtlTop and then CtlLeft makes the array index
                                   ' follow the controls from top to bottom and left to right.
                                   formAdapter = New OleDbDataAdapter("Select * From SMCARDFORM Order By CtlTop,CtlLeft", formConnection)
                                   PD_DATATABLE_FORM = New DataTable
                                   formAdapter.Fill(PD_DATATABLE_FORM)
                                   ' PD_ORIG_CONTROL is resized to exactly one element per
                                   ' SMCARDFORM row.
                                   ReDim PD_ORIG_CONTROL(PD_DATATABLE_FORM.Rows.Count - 1)
                                   Dim intDataNo As Integer = 0
                                   With PD_DATATABLE_FORM
                                       intMax = .Rows.Count - 1
                                       For intRow = 0 To intMax
                                           PD_ORIG_CONTROL(intRow).sTEXT = .Rows(intRow)("CtlText").ToString
                                           PD_ORIG_CONTROL(intRow).sFONT = New Font(.Rows(intRow)("CtlFontName").ToString, CSng(.Rows(intRow)("CtlFontSize")))
                                           ' Each flag rebuilds the font with its style ORed in,
                                           ' so flags add up; e.g. bold and italic set give Bold
                                           ' Or Italic.
                                           If CBool(.Rows(intRow)("CtlFontBold")) Then PD_ORIG_CONTROL(intRow).sFONT = New Font(PD_ORIG_CONTROL(intRow).sFONT, PD_ORIG_CONTROL(intRow).sFONT.Style Or FontStyle.Bold)
                                           If CBool(.Rows(intRow)("CtlFontItalic")) Then PD_ORIG_CONTROL(intRow).sFONT = New Font(PD_ORIG_CONTROL(intRow).sFONT, PD_ORIG_CONTROL(intRow).sFONT.Style Or FontStyle.Italic)
                                           If CBool(.Rows(intRow)("CtlFontStrike")) Then PD_ORIG_CONTROL(intRow).sFONT = New Font(PD_ORIG_CONTROL(intRow).sFONT, PD_ORIG_CONTROL(intRow).sFONT.Style Or FontStyle.Strikeout)
                                           If CBool(.Rows(intRow)("CtlFontUnderLine")) Then PD_ORIG_CONTROL(intRow).sFONT = New Font(PD_ORIG_CONTROL(intRow).sFONT, PD_ORIG_CONTROL(intRow).sFONT.Style Or FontStyle.Underline)
                                           ' Left and width are divided by PD_PIXELSMM_X and top
                                           ' and height by PD_PIXELSMM_Y; e.g. CtlLeft 120 with a
                                           ' factor of 4 gives 30.
                                           PD_ORIG_CONTROL(intRow).sCTLLEFT = CSng(.Rows(intRow)("CtlLeft")) / PD_PIXELSMM_X
                                           PD_ORIG_CONTROL(intRow).sCTLTOP = CSng(.Rows(intRow)("CtlTop")) / PD_PIXELSMM_Y
                                           PD_ORIG_CONTROL(intRow).sCTLHEIGHT = CSng(.Rows(intRow)("CtlHeight")) / PD_PIXELSMM_Y
                                           PD_ORIG_CONTROL(intRow).sCTLWIDTH = CSng(.Rows(intRow)("CtlWidth")) / PD_PIXELSMM_X
                                           ' Color.FromArgb takes the stored Integer as a packed
                                           ' alpha, red, green and blue value, so a stored value
                                           ' with a zero alpha byte gives a fully transparent
                                           ' color.
                                           PD_ORIG_CONTROL(intRow).sFORECOLOR = Color.FromArgb(CInt(.Rows(intRow)("CtlForeColor")))
                                           PD_ORIG_CONTROL(intRow).sBACKCOLOR = Color.FromArgb(CInt(.Rows(intRow)("CtlBackColor")))
                                           PD_ORIG_CONTROL(intRow).sBORDERWIDTH = CSng(.Rows(intRow)("CtlBorderWidth")) / PD_PIXELSMM_X
                                           PD_ORIG_CONTROL(intRow).sBORDERCOLOR = Color.FromArgb(CInt(.Rows(intRow)("CtlBorderColor")))
                                           intDataNo = CInt(.Rows(intRow)("CtlDataNo"))
                                           PD_ORIG_CONTROL(intRow).sALIGN = CInt(.Rows(intRow)("CtlAlign"))
                                           PD_ORIG_CONTROL(intRow).sDATANO = intDataNo
                                           PD_ORIG_CONTROL(intRow).sGRIDCOLUMNWIDTH = .Rows(intRow)("CtlGridColumnWidth").ToString
                                           ' CInt rounds half to even, e.g. a row height of 12.5
                                           ' becomes 12.
                                           PD_ORIG_CONTROL(intRow).sGRIDROWHEIGHT = CInt(CSng(.Rows(intRow)("CtlGridRowHeight")))
                                           PD_ORIG_CONTROL(intRow).sGRIDWINDOWLEFT = CSng(.Rows(intRow)("CtlGridWindowLeft")) / PD_PIXELSMM_X
                                           PD_ORIG_CONTROL(intRow).sGRIDWINDOWTOP = CSng(.Rows(intRow)("CtlGridWindowTop")) / PD_PIXELSMM_Y
                                           PD_ORIG_CONTROL(intRow).sGRIDFONT = New Font(.Rows(intRow)("CtlGridFontName").ToString, CSng(.Rows(intRow)("CtlGridFontSize")))
                                           PD_ORIG_CONTROL(intRow).sMAXDIGIT = CInt(.Rows(intRow)("CtlMaxDigit"))
                                           PD_ORIG_CONTROL(intRow).sMULTILINEDIGIT = CInt(.Rows(intRow)("CtlMultiLineDigit"))
                                           PD_ORIG_CONTROL(intRow).sMULTILINELINE = CInt(.Rows(intRow)("CtlMultiLineLine"))
                                           PD_ORIG_CONTROL(intRow).sREFERENCELEFT = CSng(.Rows(intRow)("CtlReferenceLeft")) / PD_PIXELSMM_X
                                           PD_ORIG_CONTROL(intRow).sREFERENCETOP = CSng(.Rows(intRow)("CtlReferenceTop")) / PD_PIXELSMM_Y
                                           PD_ORIG_CONTROL(intRow).sREFERENCEFONT = New Font(.Rows(intRow)("CtlReferenceFontName").ToString, CSng(.Rows(intRow)("CtlReferenceFontSize")))
                                           PD_ORIG_CONTROL(intRow).sREFERENCEWIDTH = CSng(.Rows(intRow)("CtlReferenceWidth")) / PD_PIXELSMM_X
                                           PD_ORIG_CONTROL(intRow).sREFERENCEHEIGHT = CSng(.Rows(intRow)("CtlReferenceHeight")) / PD_PIXELSMM_Y
                                           PD_ORIG_CONTROL(intRow).sTYPE = CInt(.Rows(intRow)("CtlType"))
                                           PD_ORIG_CONTROL(intRow).sTABINDEX = CInt(.Rows(intRow)("CtlTabIndex"))
                                           PD_ORIG_CONTROL(intRow).sUSE = True
                                           Select Case PD_ORIG_CONTROL(intRow).sTYPE
                                               ' Labels (0), group boxes (100) and the grid (110) get no
                                               ' IME mode, format or data type.
                                               Case 0, 100, 110
                                               Case Else
                                                   ' Data number -1 gets no input settings, and 0 and
                                                   ' 501 only get the IME off setting. Any other number
                                                   ' reads row number-minus-1 of PD_DATATABLE_MASKALL
                                                   ' in F_No order, e.g. 5 reads Rows(4); that table is
                                                   ' filled before PF_SETMDBCHANGE starts this task.
                                                   Select Case intDataNo
                                                       Case -1
                                                       Case 0, 501
                                                           PD_ORIG_CONTROL(intRow).sIMEMODE = "オフ"
                                                       Case Else
                                                           PD_ORIG_CONTROL(intRow).sIMEMODE = PD_DATATABLE_MASKALL.Rows(intDataNo - 1)("F_Ime").ToString
                                                           PD_ORIG_CONTROL(intRow).sFORMATSTRING = PD_DATATABLE_MASKALL.Rows(intDataNo - 1)("F_InputMask").ToString
                                                           Dim strType As String = PD_DATATABLE_MASKALL.Rows(intDataNo - 1)("F_Type").ToString
                                                           ' Numeric fields get data type 1 and mask 2; date
                                                           ' fields get 2 and 3 with "yyyy/MM/dd" when no
                                                           ' format is set; date-time fields get 4 and 3 with a
                                                           ' seconds format; every other type gives data type
                                                           ' 0.
                                                           Select Case strType
                                                               Case "数値"
                                                                   PD_ORIG_CONTROL(intRow).sDATATYPE = 1
                                                                   PD_ORIG_CONTROL(intRow).sINPUTMASK = 2
                                                               Case "日付"
                                                                   PD_ORIG_CONTROL(intRow).sDATATYPE = 2
                                                                   PD_ORIG_CONTROL(intRow).sINPUTMASK = 3
                                                                   If PD_ORIG_CONTROL(intRow).sFORMATSTRING = Nothing Then PD_ORIG_CONTROL(intRow).sFORMATSTRING = "yyyy/MM/dd"
                                                               Case "日時"
                                                                   PD_ORIG_CONTROL(intRow).sDATATYPE = 4
                                                                   PD_ORIG_CONTROL(intRow).sINPUTMASK = 3
                                                                   If PD_ORIG_CONTROL(intRow).sFORMATSTRING = Nothing Then PD_ORIG_CONTROL(intRow).sFORMATSTRING = "yyyy/MM/dd HH:mm:ss"
                                                               Case Else
                                                                   PD_ORIG_CONTROL(intRow).sDATATYPE = 0
                                                           End Select
                                                   End Select
                                           End Select
                                       Next
                                   End With
                                   ' sOriginalLine is set when the custom form has at least one
                                   ' grid control (type 110).
                                   formCommand.CommandText = "Select Count([CtlType]) As CT From SMCARDFORM Where CtlType=110"
                                   If 0 < CInt(formCommand.ExecuteScalar) Then
                                       PD_SYSTEM_SETTING.sOriginalLine = True
                                   Else
                                       PD_SYSTEM_SETTING.sOriginalLine = False
                                   End If
                               Else
                                   PD_SYSTEM_SETTING.sOriginalForm = False
                                   PD_SYSTEM_SETTING.sOriginalLine = False
                               End If
                           End If

                           PD_DATATABLE_OUTSIDE = New DataTable
                           formAdapter = New OleDbDataAdapter("Select * From SMOutsideData Order By OutsideNo", formConnection)
                           formAdapter.Fill(PD_DATATABLE_OUTSIDE)
                           ' With no outside definitions, PD_DATATABLE_OUTSIDETBL is cleared and
                           ' the link table below is not rebuilt.
                           If PD_DATATABLE_OUTSIDE.Rows.Count = 0 Then
                               PD_DATATABLE_OUTSIDETBL = Nothing
                           Else
                               With PD_DATATABLE_OUTSIDE
                                   ' Three SQL text columns and a file flag are added to hold
                                   ' values derived for each outside definition.
                                   .Columns.Add("getSql", Type.GetType("System.String"))
                                   .Columns.Add("getLink", Type.GetType("System.String"))
                                   .Columns.Add("getMask", Type.GetType("System.String"))
                                   .Columns.Add("FileCheck", Type.GetType("System.Boolean"))
                                   intMax = .Rows.Count - 1
                                   For intRow = 0 To intMax
                                       ' FileCheck is False when the outside name is blank, its
                                       ' .mdb is missing from the data folder, or OutsideSQL is
                                       ' blank; only rows with FileCheck True get the SQL texts.
                                       If Nothing = .Rows(intRow)("OutsideName").ToString Then
                                           .Rows(intRow)("FileCheck") = False
                                       ElseIf Not PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & .Rows(intRow)("OutsideName").ToString & ".mdb") Then
                                           .Rows(intRow)("FileCheck") = False
                                       ElseIf Nothing = .Rows(intRow)("OutsideSQL").ToString Then
                                           .Rows(intRow)("FileCheck") = False
                                       Else
                                           .Rows(intRow)("FileCheck") = True
                                           ' The first field of OutsideSQL is both the sort key
                                           ' and the match key. For example, OutsideSQL
                                           ' "F001,F002" produces a select ordered by F001.
                                           ' getLink ends in "= " so a value can be appended, and
                                           ' the iif/IsNull converts a Null key to '' before the
                                           ' string comparison. getMask ends in "F_No = " in the
                                           ' same way.
                                           Dim strFields() As String = .Rows(intRow)("OutsideSQL").ToString.Split(","c)
                                           .Rows(intRow)("getsql") = "SELECT " & .Rows(intRow)("OutsideSQL").ToString & " FROM [" & PD_SYSTEM_SETTING.sDataFolder & .Rows(intRow)("OutsideName").ToString & ".mdb].[DMData] Order By " & strFields(0)
                                           .Rows(intRow)("getLink") = "SELECT " & .Rows(intRow)("OutsideSQL").ToString & " FROM [" & PD_SYSTEM_SETTING.sDataFolder & .Rows(intRow)("OutsideName").ToString & ".mdb].[DMData] Where CStr(iif(IsNull([" & strFields(0) & "]), '', [" & strFields(0) & "])) = "
                                           .Rows(intRow)("getMask") = "SELECT * FROM [" & PD_SYSTEM_SETTING.sDataFolder & .Rows(intRow)("OutsideName").ToString & ".mdb].[SMMask] Where F_No = "
                                       End If
                                   Next
                               End With
                               ' Mask fields whose setting contains the outside-data marker are
                               ' copied into PD_DATATABLE_OUTLINK with their number, name and full
                               ' setting text; with no such fields the table keeps its previous
                               ' value.
                               Dim outRows() As DataRow = PD_DATATABLE_MASKALL.Select("F_Setting Like '*外部*'")
                               If 0 < outRows.Length Then
                                   PD_DATATABLE_OUTLINK = New DataTable
                                   With PD_DATATABLE_OUTLINK
                                       .Columns.Add("SetFNo", Type.GetType("System.Int32"))
                                       .Columns.Add("SetFName", Type.GetType("System.String"))
                                       .Columns.Add("GetOutLink", Type.GetType("System.String"))
                                   End With
                                   intSelect = outRows.Length - 1
                                   For intRow = 0 To intSelect
                                       Dim outRow As DataRow = PD_DATATABLE_OUTLINK.NewRow
                                       outRow("SetFNo") = outRows(intRow)("F_No")
                                       outRow("SetFName") = outRows(intRow)("F_Name")
                                       outRow("GetOutLink") = outRows(intRow)("F_Setting")
                                       PD_DATATABLE_OUTLINK.Rows.Add(outRow)
                                   Next
                               End If
                           End If
                           Finally
                           ' The adapter, command and connection are disposed whether or not the
                           ' loading above threw.
                           formAdapter.Dispose()
                           formCommand.Dispose()
                           formConnection.Dispose()
                           End Try
                       End Function)
    End Sub

End Module
