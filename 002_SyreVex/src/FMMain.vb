' Runs the startup and shutdown of the main window. Load restores the saved window bounds, refuses
' a second running copy, resolves the message and settings file paths, checks the database engine
' and licence, and parses command-line switches. With /ap it runs the unattended path (SAutoPre,
' then SAutoRun) inside Load. Shown loads the basic settings, measures screen DPI, offers updates,
' prepares the print-job database and then opens FMMenu, except in autorun. FormClosing asks for
' confirmation, saves pending data, may run a scheduled backup chosen by FBackupChk, and records
' the window bounds that Load reads back on the next start.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.PowerPacks
Imports WibuCmNET
Imports System.IO

Friend Class FMMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Declares a call into the Win32 help API in user32, exposed under the name OSWinHelp.
    ''' </summary>
    Private Declare Function OSWinHelp Lib "user32" Alias "WinHelpA" (ByVal hWnd As Integer, ByVal HelpFile As String, ByVal wCommand As Integer, ByRef dwData As Long) As Integer
    Private Const EM_UNDO As Integer = &HC7   'フォーカス移動取消
    ''' <summary>
    ''' Set to True when startup fails (duplicate instance, missing database engine, missing
    ''' settings file) just before Me.Close, so FormClosing returns before the confirmation, backup
    ''' and size saving.
    ''' </summary>
    Dim BolDbl As Boolean = False
    Dim SMsg As PD_XML_MSGBOX_TYPE = Nothing
    ''' <summary>
    ''' Form-level loop counter shared by Load, FBackupChk and Shown; each loop resets it, so no
    ''' value carries between them.
    ''' </summary>
    Dim I As Integer
    'フォームがロードされた時/
    Private Sub FMMain_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SGETLEFT As Integer = 0 'フォームの座標設定
        Dim SGETTOP As Integer = 0
        Dim SGETWIDTH As Integer = 700
        Dim SGETHEIGHT As Integer = 700
        Dim SettingVal As String
        Dim TmpClass As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo

        TmpClass = My.Application.Info
        ' Reads the bounds that FormClosing stored with SaveSetting under the application title.
        ' If nothing is stored, the defaults give a 700 x 700 window at the top-left corner.
        SGETLEFT = Integer.Parse(GetSetting((TmpClass.Title), "Settings", "MainLeft", "0"))
        SGETTOP = Integer.Parse(GetSetting((TmpClass.Title), "Settings", "MainTop", "0"))
        SGETWIDTH = Integer.Parse(GetSetting((TmpClass.Title), "Settings", "MainWidth", "700"))
        SGETHEIGHT = Integer.Parse(GetSetting((TmpClass.Title), "Settings", "MainHeight", "700"))

        ' The trailing backslash lets every later path be built by plain concatenation, e.g.
        ' sAppFolder + "TorbenorErr.xml".
        PD_SYSTEM_SETTING.sAppFolder = TmpClass.DirectoryPath.ToString + "\"
        TmpClass = Nothing

        'フォームのサイズを設定する
        Me.SetBounds(SGETLEFT, SGETTOP, SGETWIDTH, SGETHEIGHT, BoundsSpecified.All)

        PD_SYORI.sAppEnd = False
        '起動チェック
        ' Mono lists another copy under the runtime's name (mono-sgen, the main module's file): it is the one whose command
        ' line names this same exe.
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).GetUpperBound(0) > 0 OrElse Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(Process.GetCurrentProcess.MainModule.FileName)).Any(
            Function(p) p.Id <> Process.GetCurrentProcess.Id AndAlso IO.File.Exists("/proc/" & p.Id & "/cmdline") AndAlso IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(ChrW(0)).Contains(Reflection.Assembly.GetExecutingAssembly.Location)) Then
            ' The first test finds a duplicate because GetUpperBound(0) > 0 means at least two
            ' processes share this process name. The second test reads each candidate's
            ' /proc/<id>/cmdline and splits it on NUL characters. It only matches when that file
            ' exists and one of its arguments equals this assembly's path.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sAppFolder + "TorbenorErr.xml", "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("Overlap"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            BolDbl = True
            Me.Close()
            Exit Sub
        End If

        'フォームのタイトル設定＆定数の設定
        PD_SYSTEM_SETTING.sVersion = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        PD_FILEVERSION = "Ver:" + PD_SYSTEM_SETTING.sVersion.FileVersion.ToString

        PD_SYSTEM_SETTING.sDspMessageXML = PD_SYSTEM_SETTING.sAppFolder + "TorbenorSetting.xml"
        PD_SYSTEM_SETTING.sErrMessageXML = PD_SYSTEM_SETTING.sAppFolder + "TorbenorErr.xml"
        PD_SYSTEM_SETTING.sRunMessageXML = PD_SYSTEM_SETTING.sAppFolder + "TorbenorRun.xml"
        PD_SYSTEM_SETTING.sMenuListXML = PD_SYSTEM_SETTING.sAppFolder + "TorbenorMenu.xml"

        ' When the program is started from a folder other than its own, the settings XML and the
        ' work folder follow the current directory. Otherwise both use a fixed data folder.
        If PD_SYSTEM_SETTING.sAppFolder <> System.Environment.CurrentDirectory + "\" Then
            PD_SYSTEM_SETTING.sSettingXML = System.Environment.CurrentDirectory + "\" + "_Torbenor.xml"
            PD_SYSTEM_SETTING.sWorkFolder = System.Environment.CurrentDirectory + "\"
        Else
            PD_SYSTEM_SETTING.sSettingXML = "C:\SytemexData\_Torbenor.xml"
            PD_SYSTEM_SETTING.sWorkFolder = "C:\SytemexData\"
        End If

        'ACEOLEDB確認
        If PF_ACEOLEDB() = False Then
            ' The message is shown and Close is called, but Load does not exit here, so the steps
            ' below still run.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" + PF_XMLSTRING_INDEX("AccEngin"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            BolDbl = True
            Me.Close()
        End If

        PS_LICENSEMESSAGE()
        '弥生製品(ライセンスなし)対策
        Dim TextContainer As String

        ' When the licence check fails, the process ends with End. A _Message.xml in the work
        ' folder, if present, supplies the text shown instead of the standard message.
        If PF_CODEMETERCHECK() = False Then
            If PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder + "_Message.xml") = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "CodeMeter", "MsgBox")
            Else
                TextContainer = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sWorkFolder + "_Message.xml", "Message", "CodeMater",)
                MsgBox(TextContainer, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "楽送")
            End If

            End
        End If

        Dim Arguments() As String

        '引数判定対応
        Arguments = System.Environment.GetCommandLineArgs
        ' Arguments(0) is the program path, so the loop compares it too. Exit For in each case
        ' means only the first recognised switch takes effect.
        For I = 0 To Arguments.Length - 1
            Select Case (Arguments(I).ToLower.ToString)
                'DM編集
                Case "/dm"
                    PD_SYSTEM_SETTING.sSyskbn = 2
                    Exit For
                'Print_Publisher(24.06.12)
                Case "/rp"
                    PD_SYSTEM_SETTING.sSyskbn = 3
                    Exit For
                Case "/ap"
                    PD_AUTORUN_SETTING.sAutoRun = "AUTORUN"
                    PD_AUTORUN_SETTING.sAutoMode = "AUTO"
                    ' The length tests count the whole command line, program path included. For
                    ' example, prog /ap set.xml data.csv has length 4: the autorun values come
                    ' from set.xml, then sReadFile is replaced by data.csv.
                    If Arguments.Length > 2 Then '設定XML読み込み
                        If PF_FILEEXISTS(Arguments(I + 1)) = False Then
                        Else
                            ' DATA names the database that SAutoRun and Shown later copy into
                            ' sMdbName. SHUTDOWN = "ON" makes Load close the window right after
                            ' the run.
                            PD_AUTORUN_SETTING.sMdbName = PF_GETXMLSELECTNODESINNERTEXT(Arguments(I + 1), "AutoRun_Setting", "DATA")
                            PD_AUTORUN_SETTING.sReadSet = PF_GETXMLSELECTNODESINNERTEXT(Arguments(I + 1), "AutoRun_Setting", "READSET")
                            PD_AUTORUN_SETTING.sReadFile = PF_GETXMLSELECTNODESINNERTEXT(Arguments(I + 1), "AutoRun_Setting", "READFILE")
                            PD_AUTORUN_SETTING.sPrint = PF_GETXMLSELECTNODESINNERTEXT(Arguments(I + 1), "AutoRun_Setting", "PRINT")
                            PD_AUTORUN_SETTING.sShutdown = PF_GETXMLSELECTNODESINNERTEXT(Arguments(I + 1), "AutoRun_Setting", "SHUTDOWN")
                        End If
                    End If
                    If Arguments.Length > 3 Then
                        PD_AUTORUN_SETTING.sReadFile = Arguments(I + 2)
                    End If

                    If PD_AUTORUN_SETTING.sAutoRun = "AUTORUN" Then
                        ' SAutoPre loads the basic settings that SAutoRun relies on (data-folder
                        ' check, window state), so the order of these two calls matters.
                        SAutoPre()
                        SAutoRun()
                        ' SAutoRun closes the window when it cannot open the data; the rest of Load is not for it.
                        If IsDisposed Then
                            WindowState = FormWindowState.Normal ' as below
                            Exit Sub
                        End If
                        If PD_AUTORUN_SETTING.sShutdown = "ON" Then
                            Me.Close()
                            WindowState = FormWindowState.Normal ' Mono's Show, after this Load, reads the Handle of a closed form that is not Normal (起動時画面最大化, SAutoPre).
                            Exit Sub
                        End If
                    End If
                    Exit For
            End Select
        Next

        'Print_Publisher(24.06.12)
        If PD_SYSTEM_SETTING.sSyskbn = 3 Then
            ' The title text is looked up in the run-message XML under a different key when
            ' sSyskbn is 3, the value set by /rp.
            PD_APPTITLE = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "Form", "Text" + PF_XMLSTRING_INDEX("Simple"))
        Else
            PD_APPTITLE = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "Form", "Text" + PF_XMLSTRING_INDEX("Standard"))
        End If

        ' The title becomes "<app title>( Ver:x.y.z.w )   ". SAutoRun appends the database name to
        ' this same pattern.
        Me.Text = PD_APPTITLE + "( " + PD_FILEVERSION + " )   "
        'XML設定ファイルの設定
        If PF_FILEEXISTS(PD_SYSTEM_SETTING.sSettingXML) = False Then
            ' As at the engine check, Load continues after Close. The reads below then use a path
            ' whose file was just reported missing.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("Setting_Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            BolDbl = True
            Me.Close()
        End If
        ' The "Menu画像" entry may name a custom background image. An empty value, a missing file or
        ' a file of 10,000,000 bytes or more falls back to the bundled PNG chosen at
        ' SetImageButeful.
        SettingVal = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Menu画像")

        ' The transparent-background style and Zoom layout are set before any image is assigned,
        ' so both custom and bundled images scale to the client area.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackgroundImageLayout = ImageLayout.Zoom

        If SettingVal <> Nothing Then
            If PF_FILEEXISTS(SettingVal) = True Then
                'サイズチェック(10MB未満とする)
                Dim FS As New System.IO.FileInfo(SettingVal)
                If FS.Length < 10000000 Then
                    Me.BackgroundImage = Image.FromFile(SettingVal)
                Else
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("MenuImage_Over"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    GoTo SetImageButeful
                End If
            Else
                GoTo SetImageButeful
            End If
        Else
            GoTo SetImageButeful
        End If
        ' Only the custom-image path refreshes and leaves here. The fallback path ends with
        ' DoEvents instead.
        Me.Refresh()
        Exit Sub
SetImageButeful:

        ' The value 2 is the one set by the /dm switch. It selects a separate bundled image, and
        ' every other value uses MenuImage.png. If the chosen PNG is absent, no background is set.
        Select Case PD_SYSTEM_SETTING.sSyskbn
            Case 2
                If PF_FILEEXISTS(My.Application.Info.DirectoryPath + "\MenuDMEdition.png") = True Then
                    Me.BackgroundImage = Image.FromFile(My.Application.Info.DirectoryPath + "\MenuDMEdition.png")
                End If
            Case Else
                If PF_FILEEXISTS(My.Application.Info.DirectoryPath + "\MenuImage.png") = True Then
                    Me.BackgroundImage = Image.FromFile(My.Application.Info.DirectoryPath + "\MenuImage.png")
                End If
        End Select
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' In shutdown autorun mode, closing skips everything below, including the confirmation, data
    ''' saving, backup and size recording.
    ''' </summary>
    Private Sub FMMain_FormClosing(ByVal Sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If PD_AUTORUN_SETTING.sShutdown = "ON" Then
            Exit Sub
        End If

        PD_SYORI.sAppEnd = True
        Select Case e.CloseReason
            Case CloseReason.WindowsShutDown
            Case CloseReason.UserClosing
        End Select

        If BolDbl = True Then Exit Sub
        '強制終了処理
        If PD_SYSTEM_SETTING.sAppEnd = True Then
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", "Form", "MsgBox" + PF_XMLSTRING_INDEX("Close"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                PD_SYORI.sAppEnd = False
                e.Cancel = True
                Exit Sub
            End If
        End If
        '登録保留情報の退避
        PS_SAVE_RESERVE()
        'セクションタイトルデータの退避
        PS_SECTIONDATASAVE()
        'DBコネクション開放
        If PD_SYORI.sMenuRet Is Nothing = False Then
            ' Closing continues only when no menu code is set, or when it is MC0101 or MM0101. Any
            ' other code cancels the close without a message.
            Select Case PD_SYORI.sMenuRet
                Case "MC0101"
                Case "MM0101"
                Case Else
                    e.Cancel = True
                    Exit Sub
            End Select
        End If

        PS_CONNECTION_COUNT(False)

        ' sBackup selects the backup mode: 0 none, 1 ask each time, and 2 to 4 the daily, weekly
        ' and monthly schedules tested in FBackupChk. Mode 0 and an empty backup folder both go
        ' straight to size saving.
        If PD_SYSTEM_SETTING.sBackup = 0 Then 'バックアップなし
            GoTo ExitFor
        End If

        If PD_SYSTEM_SETTING.sBackDir <> "" Then
            'バックアップ同意部
            If PD_SYSTEM_SETTING.sBackup = 1 Then
                '手動実行選択
                If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRBackup", "Control", "Item" + PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" + PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
                    Exit Sub
                End If
            End If

            'フォルダの存在有無チェック
            If PF_FOLDEREXISTS(PD_SYSTEM_SETTING.sBackDir) = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRBackup", "MsgBox" + PF_XMLSTRING_INDEX("BackUpFolderNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                GoTo ExitFor
            End If

            Dim cond As Boolean

            'バックアップ実行確認（当日実行済み等）
            cond = FBackupChk(PD_SYSTEM_SETTING.sBackup)
            If cond = True Then Exit Sub

            'バックアップ実行
            With New dRProgres
                .CustomFolder = PD_SYSTEM_SETTING.sBackDir
                .CustomCount = PD_SYSTEM_SETTING.sBackupCount
                .CustomOwnerForm = Me
                .CustomSyori = "Backup"
                .ShowDialog()

                Select Case .CustomSet
                    Case clsdRProgres.CustomSet.Complete
                    Case Else
                        '処理を中断しますか？
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FRBackup", "Control", "Item" + PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" + PF_XMLSTRING_INDEX("Cancel"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End Select
            End With
        End If
ExitFor:
        '***************************************************************************
        'End変更開始
        '***************************************************************************
        If Me.WindowState <> FormWindowState.Minimized Then
            'メニューサイズ記録
            PF_SETXMLSTRING(PD_SYSTEM_SETTING.sMenuHeight.ToString, PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuHeight")
            PF_SETXMLSTRING(PD_SYSTEM_SETTING.sMenuWidth.ToString, PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuWidth")

            'レジストリへ記録(24.03.09 追加)
            With My.Application.Info
                SaveSetting((.Title), "Settings", "MainLeft", Me.Left)
                SaveSetting((.Title), "Settings", "MainTop", Me.Top)
                SaveSetting((.Title), "Settings", "MainWidth", Me.Width)
                SaveSetting((.Title), "Settings", "MainHeight", Me.Height)
            End With
        End If
        '***************************************************************************
        'End変更終了
        '***************************************************************************
    End Sub
    ''' <summary>
    ''' Returns True when a backup is not due. It scans the backup folder for subfolder names that
    ''' contain the localized backup section text. It then takes the eight characters after that
    ''' text as a yyyyMMdd stamp of the newest one and compares the stamp with today according to
    ''' sBackupOpt.
    ''' </summary>
    Private Function FBackupChk(ByVal sBackupOpt As Byte) As Boolean
        Dim Count As Integer = 0
        Dim RecentFolder As String = ""

        ' Backup folder names are expected to contain this text followed directly by an 8-digit
        ' date. Substring at 319 needs those eight characters to exist.
        Dim SSECTION As String = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "dRProgres", "Text" + PF_XMLSTRING_INDEX("BackUp")).InnerText
        Dim sDir As String() = System.IO.Directory.GetDirectories(PD_SYSTEM_SETTING.sBackDir, "*")
        For I = 0 To sDir.Length - 1
            If sDir(I).IndexOf(SSECTION) > -1 Then
                Count = Count + 1
            End If
        Next

        ' This is a second listing of the same folder. The loop below keeps the match that
        ' compares greatest as a string; under one parent folder, with fixed-width dates after the
        ' same text, that is the latest date.
        sDir = System.IO.Directory.GetDirectories(PD_SYSTEM_SETTING.sBackDir, "*")
        'バックアップフォルダの最新日時取得用
        If Count >= 1 Then
            For DirIndex As Integer = 0 To sDir.Length - 1
                If sDir(DirIndex).IndexOf(SSECTION) > -1 Then
                    If RecentFolder = "" Then
                        RecentFolder = sDir(DirIndex)
                    Else
                        If RecentFolder < sDir(DirIndex) Then
                            RecentFolder = sDir(DirIndex)
                        End If
                    End If
                End If
            Next
        End If
        ' The fallback stamp sorts before any current date, so with no previous backup every
        ' schedule below returns False and the backup runs.
        Dim BACKUPDATE As String = "20010101"
        If RecentFolder <> "" Then
            BACKUPDATE = RecentFolder.Substring(RecentFolder.IndexOf(SSECTION) + Len(SSECTION), 8)
        End If
        Select Case sBackupOpt
            ' Ask mode never skips; the user's answer in FormClosing decides.
            Case 1
                Return False
            Case 2
                '毎日
                If BACKUPDATE < Now.ToString("yyyyMMdd") Then
                Else
                    Return True
                End If
            Case 3
                '毎週
                If BACKUPDATE.Substring(0, 4) > DatePart("yyyy", Now).ToString Then
                    Return True
                End If

                If BACKUPDATE.Substring(0, 4) = DatePart("yyyy", Now).ToString Then
                    If DatePart("ww", BACKUPDATE.Substring(0, 4) + "/" + BACKUPDATE.Substring(4, 2) + "/" + BACKUPDATE.Substring(6, 2), FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1) >= DatePart("ww", Now, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1) Then
                        Return True
                    End If
                End If
            Case 4
                '毎月
                If BACKUPDATE.Substring(0, 6) < Now.ToString("yyyyMM") Then
                Else
                    Return True
                End If
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Finishes interactive startup after the window is first shown. It records DPI conversion
    ''' factors, loads the basic settings, draws the licence-limit label, offers updates, sets
    ''' pending menu options from the arguments, and prepares the print-job database before showing
    ''' FMMenu.
    ''' </summary>
    Private Sub FMMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim PDOCUMENT As PrintDocument
        Dim sSGBitmap As Bitmap
        Dim sSGGraph As Graphics
        Dim sParam As Byte
        Dim sTimeLimit As String
        Dim chk As Boolean

        Static S_SHOWN As Boolean
        If Me.IsDisposed OrElse S_SHOWN Then Exit Sub ' Mono raises Shown inside Show, on every show (the autorun's Hide, then FMMenu's Show) and after the autorun close in Load; .NET raises it once and drops it for a closed form.
        S_SHOWN = True
        ' In autorun the main window stays hidden. FRList, shown by SAutoRun, is the visible form.
        If PD_AUTORUN_SETTING.sAutoRun = "AUTORUN" Then
            Me.Hide()
        End If

        PD_APSET = False

        'Windowsのバージョン取得
        If System.Environment.OSVersion.ToString.IndexOf("NT") <> -1 Then
            PD_WINDOWS_VER = "NT"
        Else
            PD_WINDOWS_VER = "98"
        End If

        '使用プリントの取得(Falseで印刷処理を行わない)
        PDOCUMENT = New PrintDocument

        ' An empty default printer name only produces a warning; startup continues.
        If PDOCUMENT.PrinterSettings.PrinterName.ToString = Nothing Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("Printer_Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        PDOCUMENT.Dispose()

        sSGBitmap = New Bitmap(Me.Width, Me.Height)
        'Graphicsオブジェクトの作成
        sSGGraph = Graphics.FromImage(sSGBitmap)
        ' A bitmap the size of the form gives the screen DPI. Millimetres per pixel = 25.4 / DPI,
        ' e.g. 25.4 / 96 ≈ 0.2646.
        PD_SIZE_DPIX = sSGGraph.DpiX
        PD_SIZE_DPIY = sSGGraph.DpiY
        PD_PIXELSMM_X = 25.4F / PD_SIZE_DPIX
        PD_PIXELSMM_Y = 25.4F / PD_SIZE_DPIY
        'リソースを解放する
        sSGGraph.Dispose()
        sSGBitmap.Dispose()

        System.Windows.Forms.Application.DoEvents()
        '基本データ設定の取得(戻り値)
        sParam = PF_SETTING_GET()

        '設定ﾌｧｲﾙ取得
        If PD_AUTORUN_SETTING.sAutoRun = "AUTORUN" Then
            ' The settings load above may set sMdbName, so the database named in the autorun XML
            ' is reapplied after it.
            PD_SYSTEM_SETTING.sMdbName = PD_AUTORUN_SETTING.sMdbName
        End If

        If PD_SYSTEM_SETTING.sWindowMax = True Then
            WindowState = FormWindowState.Maximized
        End If

        ' A result of 2 from the settings load ends the whole process immediately with exit code
        ' 0.
        Select Case sParam
            Case 2
                System.Environment.Exit(0)
            Case Else
        End Select

        'ファイルチェック自動化対応(24.03.08)
        PD_SYSTEMTABLE_CHECK = True

        ' A result of 1 clears the data-folder flag, which makes SAutoRun open the system settings
        ' dialog first.
        If sParam = 1 Then
            PD_DATAFOLDER_CHECK = False
        Else
            PD_DATAFOLDER_CHECK = True
        End If

        PD_APSET = True
        Me.Font = PD_FONT_MENU
        FncMenu.Font = PD_FONT_MENUSTRIP
        FncMenu.AllowMerge = False
        SbStatusBar.Font = PD_FONT_POPUP

        Dim Arguments() As String

        Arguments = System.Environment.GetCommandLineArgs
        If Arguments.Length > 1 Then
            ' /evs or /evd sets chk, which forces the limit label to be drawn (even when sSyskbn
            ' is 2) and always in red.
            For ArgIndex As Integer = 1 To Arguments.Length - 1
                Select Case (Arguments(ArgIndex).ToLower.ToString)
                    Case "/evs"
                        chk = True
                    Case "/evd"
                        chk = True
                End Select
            Next
        End If

        'Viewer Lite（楽送Plus無し）ルーティン
        sTimeLimit = PF_GETLIMITTIME()
        'ライセンス初期処理
        PF_LICENCE_FUNCTION()

        ' The limit text is rendered into the background bitmap of a borderless rectangle shape.
        ' It is sized to the text, placed 10 pixels from the right edge and 20 pixels below the
        ' menu strip, and anchored top-right so it follows resizes.
        If PD_SYSTEM_SETTING.sSyskbn <> 2 OrElse chk = True Then
            Dim cSContainer As New Microsoft.VisualBasic.PowerPacks.ShapeContainer
            Dim oRectangle As Microsoft.VisualBasic.PowerPacks.RectangleShape

            Me.Controls.Add(cSContainer)

            oRectangle = New Microsoft.VisualBasic.PowerPacks.RectangleShape
            With (oRectangle)
                'パレットコントロール選択部
                .Size = PF_STRINGSIZE(oRectangle, Me.Font, 0, sTimeLimit)
                .Location = New System.Drawing.Point(Me.ClientSize.Width - .Width - 10, FncMenu.Height + 20)
                .Anchor = AnchorStyles.Top Or AnchorStyles.Right
                .BorderColor = Color.Transparent
                .BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Transparent
                .BackgroundImage = New Bitmap(.Width, .Height)

                Dim sGraphics As Graphics = Graphics.FromImage(.BackgroundImage)
                If chk = True Then
                    sGraphics.DrawString(sTimeLimit, Me.Font, Brushes.Red, 0, 0)
                Else
                    ' Without chk, the text is black unless PF_LIMITTIMEMSG returns True, in which
                    ' case it is red.
                    If PF_LIMITTIMEMSG() = False Then
                        sGraphics.DrawString(sTimeLimit, Me.Font, Brushes.Black, 0, 0)
                    Else
                        sGraphics.DrawString(sTimeLimit, Me.Font, Brushes.Red, 0, 0)
                    End If
                End If
                sGraphics.Dispose()
                .Parent = cSContainer
            End With
        End If
        '更新チェックを行う
        If PD_SYSTEM_SETTING.sUpdateCheck = True OrElse PD_SYSTEM_SETTING.sYbcodeCheck = True Then
            'インターネット接続確認(MSで接続可能な場合True)
            If PF_WEBCHECK() = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" + PF_XMLSTRING_INDEX("InternetNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                GoTo AppSet
            End If
            If PF_UPDATECHECK() = True Then
                With New fRUpdate
                    .csSyori = "System"
                    .StartPosition = FormStartPosition.CenterParent
                    ' Accepting the program update starts the updater executable with a return
                    ' switch and ends this process at once with End.
                    If .ShowDialog() = DialogResult.OK Then
                        Process.Start(My.Application.Info.DirectoryPath + "\Torbenor-UP.exe", "/SyreVex-AutoRet")
                        End 'メモリの解放を行う
                    End If
                End With
            End If
            '郵便カタログ用
            Dim sCatarog As Boolean = False
            Dim sLastUpdate As DateTime = DateTime.MinValue
            If PF_UPDATEYBCHECK(sCatarog, sLastUpdate) = True Then
                With New fRUpdate
                    .csSyori = "Ybcode"
                    .StartPosition = FormStartPosition.CenterParent
                    ' After the catalog update dialog returns OK, the postal code form is shown
                    ' modally. Both forms are disposed afterwards.
                    If .ShowDialog(Me) = DialogResult.OK Then
                        Dim postalForm As FRPostalcode = New FRPostalcode
                        postalForm.ShowDialog()
                        postalForm.Dispose()
                    End If
                    .Dispose()
                End With
            End If
        End If
AppSet:
        PD_SYORI.sDispMenu = "MM0101"

        If Arguments.Length > 1 Then
            For I = 1 To Arguments.Length - 1
                ' Arguments starting with "/" are switches; only /updatesystem-ret changes
                ' anything here. Any other argument is taken as a dropped file for FMMenu, and the
                ' last one wins. In autorun that file is cleared again.
                If "/" = Arguments(I).ToLower.Substring(0, 1) Then
                    Select Case Arguments(I).ToLower.ToString
                        Case "/dm"
                        Case "/updatesystem-ret"
                            My.Forms.FMMenu.CsUpdateSys = True
                        Case "/evs"
                        Case "/evd"
                        Case Else
                    End Select
                Else
                    My.Forms.FMMenu.CsDropFile = Arguments(I).ToString
                    If PD_AUTORUN_SETTING.sAutoRun = "AUTORUN" Then
                        My.Forms.FMMenu.CsDropFile = Nothing
                    End If
                End If
            Next I
        End If

        'プリントジョブがなければ、作成する
        If PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder + "_PrintJob.mdb") = False Then
            'プリントジョブマスタ追加
            PF_ADDPRINTJOB()
            'コネクション作成
            PDCONNECTION_PJOB = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sWorkFolder + "_PrintJob.mdb")
            'コマンドオブジェクト生成
            PDCOMMAND_PJOB = PDCONNECTION_PJOB.CreateCommand()
            'オープン
            PDCONNECTION_PJOB.Open()
            'ＳＱＬコマンド
            PD_SQLWORK = "CREATE TABLE PrintJob " &
                            "(ID INTEGER IDENTITY(1,1) PRIMARY KEY," &
                             "PrinterName Nvarchar(255) Null," &
                             "JobName NVARCHAR(255) NULL," &
                             "StartTime Datetime Null)"

            Try
                'コマンドテキストプロパティにＳＱＬコマンドの内容を代入
                PDCOMMAND_PJOB.CommandText = PD_SQLWORK
                'セット
                PDCOMMAND_PJOB.ExecuteNonQuery()

            Catch ex As Exception
            End Try

            'ＰｇＳＱＬ接続解除
            PDCONNECTION_PJOB.Close()
        Else
            ' When the file exists, only the connection and command objects are built; the
            ' connection is left unopened here.
            PDCONNECTION_PJOB = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sWorkFolder + "_PrintJob.mdb")
            'コマンドオブジェクト生成
            PDCOMMAND_PJOB = PDCONNECTION_PJOB.CreateCommand()
        End If

        ' Autorun stops before FMMenu is shown; SAutoRun already opened FRList in Load.
        If PD_AUTORUN_SETTING.sAutoRun = "AUTORUN" Then
            Exit Sub
        End If

        My.Forms.FMMenu.Show()
    End Sub
    'REM =======================================================================================
    'REM- 自動実行処理 <SAutoPre> (分割)
    'REM- 引数　　　　<void>
    'REM- 戻り値　　　<void>
    'REM =======================================================================================
    Private Sub SAutoPre()
        Dim sPDOCUMENT As PrintDocument
        Dim sSGBitmap As Bitmap
        Dim sSGGraph As Graphics
        Dim sParam As Byte

        PD_APSET = False

        'Windowsのバージョン取得
        If System.Environment.OSVersion.ToString.IndexOf("NT") <> -1 Then
            PD_WINDOWS_VER = "NT"
        Else
            PD_WINDOWS_VER = "98"
        End If

        '使用プリントの取得(False で印刷設定を行わない)
        sPDOCUMENT = New PrintDocument

        If sPDOCUMENT.PrinterSettings.PrinterName.ToString = Nothing Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("Printer_Nothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        sPDOCUMENT.Dispose()

        sSGBitmap = New Bitmap(Me.Width, Me.Height)
        'Graphicsオブジェクトの作成
        sSGGraph = Graphics.FromImage(sSGBitmap)
        PD_SIZE_DPIX = sSGGraph.DpiX
        PD_SIZE_DPIY = sSGGraph.DpiY
        PD_PIXELSMM_X = 25.4F / PD_SIZE_DPIX
        PD_PIXELSMM_Y = 25.4F / PD_SIZE_DPIY
        'リソースを解放する
        sSGGraph.Dispose()
        sSGBitmap.Dispose()

        ' Called from Load only after sAutoRun was set, so in that path no DoEvents runs here.
        If PD_AUTORUN_SETTING.sAutoRun <> "AUTORUN" Then
            System.Windows.Forms.Application.DoEvents()
        End If
        '基本データ設定の取得(戻り値)
        sParam = PF_SETTING_GET()

        If PD_SYSTEM_SETTING.sWindowMax = True Then
            WindowState = FormWindowState.Maximized
        End If

        ' As in Shown, a settings result of 2 ends the process and a result of 1 clears the
        ' data-folder flag.
        Select Case sParam
            Case 2
                System.Environment.Exit(0)
            Case Else
        End Select

        PD_SYSTEMTABLE_CHECK = True

        If sParam = 1 Then
            PD_DATAFOLDER_CHECK = False
        Else
            PD_DATAFOLDER_CHECK = True
        End If

        PD_APSET = True
    End Sub
    'REM =======================================================================================
    'REM- 自動実行処理 <SAutoRun> (分割)
    'REM- 引数　　　　<void>
    'REM- 戻り値　　　<void>
    'REM =======================================================================================
    Private Sub SAutoRun()

        PD_SYSTEM_SETTING.sPrnJob = False

        ' The autorun database name is taken only if <data folder><name>.mdb exists. Otherwise
        ' sMdbName keeps the value from the basic settings.
        If "" <> PD_AUTORUN_SETTING.sMdbName Then
            If PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder + PD_AUTORUN_SETTING.sMdbName + ".mdb") = True Then
                PD_SYSTEM_SETTING.sMdbName = PD_AUTORUN_SETTING.sMdbName
            End If
        End If
        '基本設定データがない場合は設定画面へ回す
        If PD_DATAFOLDER_CHECK = False Then
            With New fSSystem
                .ShowDialog()
            End With
        End If
        'サポートメモ項目の登録を取得する
        If PD_DATATABLE_MEMO Is Nothing Then
            Try
                PDADAPTER_HOJYO = New OleDbDataAdapter("SELECT MEM_NO, MEM_TEXT, MEM_FILE FROM SHFMemo ORDER BY MEM_NO;", PDCONNECTION_HOJYO)
                PD_DATATABLE_MEMO = New DataTable
                PDADAPTER_HOJYO.Fill(PD_DATATABLE_MEMO)
            Catch ex As Exception
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("SupportMemoGetErr"))
            End Try
        End If

        Me.Cursor = Cursors.WaitCursor
        If PD_AUTORUN_SETTING.sAutoRun <> "AUTORUN" Then
            System.Windows.Forms.Application.DoEvents()
        End If
        '********************************************
        'テーブルの存在がある場合はフォーム起動する******
        '********************************************
        'テーブルが存在しない場合はフォーム起動を行わない
        If PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder + "_MaskList.Ap") = True Then
            'マスクリストフォルダを取得する（２回目以降は取得しない）
            If PD_DATATABLE_MASKALL Is Nothing = True Then
                ' On failure the message title is set without a database name before the window
                ' closes.
                If PF_SETMDBCHANGE(PD_SYSTEM_SETTING.sMdbName) = False Then
                    'MDB名称が設定されていない場合はCloseする
                    PD_MSGTITLE = PD_APPTITLE + "( " + PD_FILEVERSION + " )   "
                    Me.Close()
                    Exit Sub
                Else
                    PD_MSGTITLE = PD_APPTITLE + "( " + PD_FILEVERSION + " )   " + PD_SYSTEM_SETTING.sMdbName + " "
                    Me.Text = PD_MSGTITLE
                End If
            End If
            ' A False system-table flag clears the database name. SAutoPre sets this flag to True
            ' just before.
            If PD_SYSTEMTABLE_CHECK = True Then
            Else
                PD_SYSTEM_SETTING.sMdbName = ""
            End If
            'テーブルが存在しない場合はフォーム起動を行わない処理終了
        End If
        Me.Cursor = Cursors.Default

        ' Both menu codes are set to MS0601. While sMenuRet holds this value, FormClosing cancels
        ' any close that is not in shutdown mode.
        PD_SYORI.sMenuRet = "MS0601"
        PD_SYORI.sPreviousMenu = "MS0601"
        ' The parent set before Show, as for FRList in FMMenu.SMenuRet.
        My.Forms.FRList.MdiParent = Me
        My.Forms.FRList.Show()
    End Sub

    ''' <summary>
    ''' Applies the same background-image choice as the end of Load. It uses the custom image from
    ''' the settings when it exists and is under 10,000,000 bytes, and otherwise the bundled PNG
    ''' chosen by sSyskbn.
    ''' </summary>
    Private Sub SSetImage()
        Dim SettingVal As String
        SettingVal = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "Menu画像")

        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackgroundImageLayout = ImageLayout.Zoom

        If SettingVal <> Nothing Then
            If PF_FILEEXISTS(SettingVal) = True Then
                'サイズチェック(10MB未満とする)
                Dim FS As New System.IO.FileInfo(SettingVal)
                If FS.Length < 10000000 Then
                    Me.BackgroundImage = Image.FromFile(SettingVal)
                Else
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("MenuImage_Over"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    GoTo SetImageButeful
                End If
            Else
                GoTo SetImageButeful
            End If
        Else
            GoTo SetImageButeful
        End If
        Me.Refresh()
        Exit Sub

SetImageButeful:
        Select Case PD_SYSTEM_SETTING.sSyskbn
            Case 2
                If PF_FILEEXISTS(My.Application.Info.DirectoryPath + "\MenuDMEdition.png") = True Then
                    Me.BackgroundImage = Image.FromFile(My.Application.Info.DirectoryPath + "\MenuDMEdition.png")
                End If
            Case Else
                If PF_FILEEXISTS(My.Application.Info.DirectoryPath + "\MenuImage.png") = True Then
                    Me.BackgroundImage = Image.FromFile(My.Application.Info.DirectoryPath + "\MenuImage.png")
                End If
        End Select
    End Sub

    Private Sub FMMain_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
    End Sub
End Class
