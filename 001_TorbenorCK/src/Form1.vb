' Checks whether a PC is ready for a product setup, offers to run the bundled installers for
' whatever is missing, and can then place desktop shortcuts to the installed program. Form1_Load
' runs every check once: OS version, .NET Framework, Access database engine, protection runtime
' and file-system access. It then sets labels and button states from the results. Each installer
' button runs its setup synchronously, re-checks its own prerequisite and recomputes whether the
' main setup button may be enabled. The shortcut buttons depend on PF_PathTorbenor finding the
' installed executable, and PS_AddScut builds the link through the WSH COM library.
Imports System.Security.Principal
Imports System.Runtime.InteropServices
Imports System.IO.File
Imports System.Threading
Imports System.Text
Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Access


Public Class Form1

    ''' <summary>
    ''' Folder of the running executable with a trailing backslash, so installer paths such as
    ''' "dotNetFx\dotNetFx45_setup.exe" can be appended by plain concatenation.
    ''' </summary>
    Dim sFd As String = My.Application.Info.DirectoryPath.ToString() & "\"
    ''' <summary>
    ''' Connection-string prefix for the ACE OLEDB provider; a database file path is meant to be
    ''' appended directly after "Data Source=".
    ''' </summary>
    Public Const CN_PROVIDER As String = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source="
    ''' <summary>
    ''' Desktop path plus a fixed name and a timestamp, computed once when the form is constructed
    ''' and kept without an extension; PF_WORKMDBADD adds ".mdb".
    ''' </summary>
    Private strPathTest As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\_SytemexTorbenorCheck" & Date.Now.ToString("yyyyMMddhhmmss")


#Region "蛇足"
    ''' <summary>
    ''' Members are numbered from 1 in sequence so each value matches the Win32 token information
    ''' class, which puts TokenElevationType at 18.
    ''' </summary>
    Private Enum TOKEN_INFORMATION_CLASS
        TokenUser = 1
        TokenGroups
        TokenPrivileges
        TokenOwner
        TokenPrimaryGroup
        TokenDefaultDacl
        TokenSource
        TokenType
        TokenImpersonationLevel
        TokenStatistics
        TokenRestrictedSids
        TokenSessionId
        TokenGroupsAndPrivileges
        TokenSessionReference
        TokenSandBoxInert
        TokenAuditPolicy
        TokenOrigin
        TokenElevationType
        TokenLinkedToken
        TokenElevation
        TokenHasRestrictions
        TokenAccessInformation
        TokenVirtualizationAllowed
        TokenVirtualizationEnabled
        TokenIntegrityLevel
        TokenUIAccess
        TokenMandatoryPolicy
        TokenLogonSid
        MaxTokenInfoClass
    End Enum
    ''' <summary>
    ''' Default is 1, Full is 2 and Limited is 3, matching the raw Int32 that GetTokenInformation
    ''' writes for the elevation-type class.
    ''' </summary>
    Private Enum TOKEN_ELEVATION_TYPE
        TokenElevationTypeDefault = 1
        TokenElevationTypeFull
        TokenElevationTypeLimited
    End Enum
    ''' <summary>
    ''' Fills the caller's buffer with the requested token data and returns False on failure;
    ''' ReturnLength receives the number of bytes written or needed.
    ''' </summary>
    Private Declare Function GetTokenInformation Lib "advapi32.dll" ( _
        ByVal TokenHandle As IntPtr _
        , ByVal TokenInformationClass As TOKEN_INFORMATION_CLASS _
        , ByVal TokenInformation As IntPtr _
        , ByVal TokenInformationLength As UInteger _
        , ByRef ReturnLength As UInteger _
        ) As Boolean
    ''' <summary>
    ''' Returns True only on NT-family systems at version 6.1 or later: 5.x and 6.0 return False,
    ''' while 6.1, 6.2 and 10.0 return True, and any non-NT platform also returns False.
    ''' </summary>
    Private Shared Function GetOSVersion() As Boolean
        Dim IsNT6 As Boolean = False

        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            If Environment.OSVersion.Version.Major < 6 Then
                Return IsNT6
            End If
            If Environment.OSVersion.Version.Major = 6 AndAlso Environment.OSVersion.Version.Minor < 1 Then
                Return IsNT6
            End If
            Return True
        End If
        Return IsNT6
    End Function
    ''' <summary>
    ''' Reads the current process token's elevation type into a 4-byte unmanaged buffer; on non-NT
    ''' or pre-6 systems, or when the call fails, the Default value is returned.
    ''' </summary>
    Private Shared Function GetTokenElevationType() _
       As TOKEN_ELEVATION_TYPE

        Dim ret As TOKEN_ELEVATION_TYPE = _
            TOKEN_ELEVATION_TYPE.TokenElevationTypeDefault

        If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse _
                    Environment.OSVersion.Version.Major < 6 Then
            Return ret
        End If

        Dim dwType As TOKEN_ELEVATION_TYPE = _
            TOKEN_ELEVATION_TYPE.TokenElevationTypeDefault
        Dim dwInfoSize As UInteger = 0
        ' Size of an Int32, so 4 bytes, because the API writes the elevation type as a 32-bit
        ' integer.
        Dim dwTypeSize As UInteger = CUInt(Marshal.SizeOf(CInt(dwType)))
        Dim pTypeBuffer As IntPtr = Marshal.AllocHGlobal(CInt(dwTypeSize))

        Try
            If GetTokenInformation( _
                        WindowsIdentity.GetCurrent().Token _
                        , TOKEN_INFORMATION_CLASS.TokenElevationType _
                        , pTypeBuffer, dwTypeSize, dwInfoSize) Then
                ret = CType(Marshal.ReadInt32(pTypeBuffer), TOKEN_ELEVATION_TYPE)
            End If
        Finally
            ' Freed in Finally so the unmanaged buffer is released even if GetTokenInformation or
            ' the read throws.
            Marshal.FreeHGlobal(pTypeBuffer)
        End Try

        Return ret

    End Function
#End Region

#Region "PF_ADMINI 管理者権限で起動しているか確認"
    ''' <summary>
    ''' Reports whether the current Windows user is in the built-in Administrators role.
    ''' </summary>
    Public Shared Function PF_ADMINI() As Boolean
        ' Without this policy Thread.CurrentPrincipal is not a WindowsPrincipal, and the CType on
        ' the next line would fail.
        AppDomain.CurrentDomain.SetPrincipalPolicy(PrincipalPolicy.WindowsPrincipal)
        Return CType(Thread.CurrentPrincipal, WindowsPrincipal).IsInRole(WindowsBuiltInRole.Administrator)
    End Function
#End Region


#Region "PF_ACEOLEDB"
    ''' <summary>
    ''' Scans every uninstall entry under HKLM and returns True when one's DisplayName equals the
    ''' exact Japanese Access database engine 2010 name; each opened subkey is closed before the
    ''' next one is opened or the method returns.
    ''' </summary>
    Private Function PF_ACEOLEDB() As Boolean
        Dim GuidsAccessMDB As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        Dim ObjReg2 As RegistryKey = Registry.LocalMachine.OpenSubKey(GuidsAccessMDB, False)
        Dim ObjReg3 As RegistryKey
        Dim saArray() As String
        saArray = ObjReg2.GetSubKeyNames

        For Each sKey As String In saArray
            ObjReg3 = Registry.LocalMachine.OpenSubKey(GuidsAccessMDB & "\\" & sKey, False)
            If "Microsoft Access database engine 2010 (Japanese)" = ObjReg3.GetValue("DisplayName", ObjReg3.GetValueNames).ToString Then
                ObjReg3.Close()
                ObjReg2.Close()
                Return True
            End If
            ObjReg3.Close()
        Next

        ObjReg2.Close()
        Return False
    End Function
#End Region

#Region "PF_FILEDELETE"
    ''' <summary>
    ''' Proves that the work folder can be created and written to by writing a timestamped text file
    ''' and then deleting it; any exception along the way gives False.
    ''' </summary>
    Private Function PF_FILEDELETE() As Boolean
        Try
            Dim PstrDirMisCK As String = "C:\Tanacdata\"                 '作業ディレクトリ
            Dim PstrFileMisCK As String = "C:\Tanacdata\" & Date.Now.ToString("yyyyMMddhhmmss") & ".txt"
            Dim enc As Encoding = Encoding.GetEncoding("utf-8")
            Dim strContent As String = "FileDelete Test"
            Dim bFolderExists As Boolean

            bFolderExists = System.IO.Directory.Exists(PstrDirMisCK)
            If bFolderExists = False Then
                System.IO.Directory.CreateDirectory("C:\tanacdata\")
            End If
            System.IO.File.AppendAllText(PstrFileMisCK, strContent)
            System.IO.File.Delete(PstrFileMisCK)
            ' The folder is removed only when this method created it, so an existing work folder
            ' and its contents are left alone.
            If bFolderExists = False Then
                System.IO.Directory.Delete("C:\tanacdata\")
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Returns True when any subkey under the v4 Full key, and then the v4 Client key, has a
    ''' Release value at or above the threshold; a missing key raises an exception, which gives
    ''' False.
    ''' </summary>
    Private Function PF_FRAMEWORK() As Boolean
        Try
            ' Opening the remote base key with an empty machine name connects to the local
            ' registry.
            Using baseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, ""), ndpKey As RegistryKey = baseKey.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full\")
                For Each versionKeyName As String In ndpKey.GetSubKeyNames()
                    Using versionKey As RegistryKey = ndpKey.OpenSubKey(versionKeyName)
                        ' A subkey without a Release value reads as 0, so it never passes the
                        ' check.
                        Dim Release As Integer = CInt(versionKey.GetValue("Release", 0))
                        If Release >= 378389 Then         ' 4.5.0
                            Return True
                        End If
                    End Using
                Next
            End Using
            Using baseKey As RegistryKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, ""), ndpKey As RegistryKey = baseKey.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client\")
                For Each versionKeyName As String In ndpKey.GetSubKeyNames()
                    Using versionKey As RegistryKey = ndpKey.OpenSubKey(versionKeyName)
                        Dim Release As Integer = CInt(versionKey.GetValue("Release", 0))
                        If Release >= 378389 Then         ' 4.5.0
                            Return True
                        End If
                    End Using
                Next
            End Using
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True as soon as the protection runtime's registry key has at least one subkey; the
    ''' version value is read but does not affect the result, and a missing key ends in the Catch
    ''' with False.
    ''' </summary>
    Private Function PF_CODEMETER() As Boolean
        Try
            Using Key As RegistryKey = RegistryKey.OpenRemoteBaseKey(RegistryHive.LocalMachine, "").OpenSubKey("SOFTWARE\\WIBU-SYSTEMS\CodeMeter\")
                For Each versionKeyName As String In Key.GetSubKeyNames()
                    Dim versionKey As RegistryKey = Key.OpenSubKey(versionKeyName)
                    Dim Release As String = (versionKey.GetValue("RuntimeVersion", "")).ToString
                    Return True
                Next
            End Using
            Return False
        Catch ex As Exception
            Return False
        End Try


    End Function


    ''' <summary>
    ''' Order matters: the OS check ends the program before anything else runs, detection sets each
    ''' setup button first, and a missing installer file then overrides that to disabled.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'OSバージョン
        If Not GetOSVersion() Then
            ' End stops the whole application at once, so no other check or form display follows
            ' on older systems.
            MessageBox.Show("楽送はＷｉｎｄｏｗｓ７以降でないと動作しません。" & Environment.NewLine & _
                            "セットアップするＰＣを変更してください。")
            End
        End If
        '．Ｎｅｔ Ｆｒａｍｅｗｏｒｋ　がインストールされているか？
        If PF_FRAMEWORK() Then
            lblFrame.Text = "．Ｎｅｔ Ｆｒａｍｅｗｏｒｋ　確認 ＝ ＯＫ"
            btnFrame.Enabled = False
        Else
            lblFrame.Text = ".Net Frameworkをセットアップしてください。"
            btnFrame.Enabled = True
        End If

        '．Ａｃｃｅｓｓデータベースエンジン がインストールされているか？
        If PF_ACEOLEDB() Then
            lblAccess.Text = "Ａｃｃｅｓｓデータベースエンジン　確認 ＝ ＯＫ"
            btnAccess.Enabled = False
        Else
            lblAccess.Text = "AccessDatabaseEngineをセットアップしてください。"
            btnAccess.Enabled = True
        End If

        'CodeMeter がインストールされているか？
        If PF_CODEMETER() Then
            lblCodeM.Text = "プロテクトシステム　確認 ＝ ＯＫ"
            btnCodeM.Enabled = False
        Else
            lblCodeM.Text = "プロテクトシステムをセットアップしてください。"
            btnCodeM.Enabled = True
        End If

        'ファイルアクセス
        If PF_FILEDELETE() Then
            lblFile.Text = "作業フォルダ作成環境 ＝ ＯＫ"
        Else
            lblFile.Text = "作業フォルダはフルアクセスにしてください。"
        End If

        'ボタンの有効化-----------
        'セットアップよびだし
        If Not IO.File.Exists(sFd & "dotNetFx\dotNetFx45_setup.exe") Then
            btnFrame.Enabled = False
        End If

        'セットアップよびだし
        If Not IO.File.Exists(sFd & "AccessDatabaseEngine\AccessDatabaseEngine.exe") Then
            btnAccess.Enabled = False
        End If

        'セットアップよびだし
        If Not IO.File.Exists(sFd & "CodeMeter\CodeMeterRuntime.exe") Then
            btnCodeM.Enabled = False
        End If

        'セットアップよびだし
        If (btnFrame.Enabled = False) AndAlso (btnAccess.Enabled = False) AndAlso (btnCodeM.Enabled = False) Then
            If Not IO.File.Exists(sFd & "Torbenor\TorbenorSetup.exe") Then
                btnTorbenor.Enabled = False
            Else
                btnTorbenor.Enabled = True
            End If
        Else
            btnTorbenor.Enabled = False
        End If

        '管理者権限で実行されているか
        Dim tet As TOKEN_ELEVATION_TYPE = GetTokenElevationType()
        ' Default means the token is not split, so group membership decides the title; a Full or
        ' Limited token appends the administrator tag without a role check.
        Select Case tet
            Case TOKEN_ELEVATION_TYPE.TokenElevationTypeDefault
                If PF_ADMINI() = False Then
                    Text = Text & "(ユーザー)"
                    MessageBox.Show("現在のアカウントではセットアップ実行時にパスワードの入力を求められる可能性があります。")
                Else
                    Text = Text & "(管理者)"
                End If

            Case Else
                Text = Text & "(管理者)"
        End Select

        '楽送がインストールされているか
        If "" = PF_PathTorbenor() Then
            BtnSCutEVS.Enabled = False
            BtnSCutEVD.Enabled = False
        Else
            BtnSCutEVS.Enabled = True
            BtnSCutEVD.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Minimizes the form, runs the product installer and blocks the UI thread until it exits, then
    ''' re-checks the install path to enable or disable the shortcut buttons.
    ''' </summary>
    Private Sub btnTorbenor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTorbenor.Click
        If DialogResult.No = MessageBox.Show("楽送のセットアップを開始してもいいですか？", "楽送セットアップツール", MessageBoxButtons.YesNo) Then Exit Sub
        WindowState = FormWindowState.Minimized
        Dim psFile As String = sFd & "Torbenor\TorbenorSetup.exe"
        Dim pTorbenor As Process = Diagnostics.Process.Start(psFile)
        pTorbenor.WaitForExit()
        pTorbenor.Dispose()

        If "" = PF_PathTorbenor() Then
            BtnSCutEVS.Enabled = False
            BtnSCutEVD.Enabled = False
        Else
            BtnSCutEVS.Enabled = True
            BtnSCutEVD.Enabled = True
        End If

        WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Runs the protection runtime installer and waits for it, then re-detects it; the main setup
    ''' button is recomputed only when all three prerequisite buttons end up disabled, otherwise it
    ''' keeps its state.
    ''' </summary>
    Private Sub btnCodeM_Click(sender As Object, e As EventArgs) Handles btnCodeM.Click
        If DialogResult.No = MessageBox.Show("プロテクトシステムのセットアップを開始してもいいですか？", "楽送セットアップツール", MessageBoxButtons.YesNo) Then Exit Sub
        WindowState = FormWindowState.Minimized

        Dim psFile As String = sFd & "Codemeter\CodeMeterRuntime.exe"
        Dim pTorbenor As Process = Diagnostics.Process.Start(psFile)
        pTorbenor.WaitForExit()
        pTorbenor.Dispose()
        If PF_CODEMETER() Then
            lblCodeM.Text = "プロテクトシステム　確認 ＝ ＯＫ"
            btnCodeM.Enabled = False
        Else
            lblCodeM.Text = "プロテクトシステムをセットアップしてください。"
            btnCodeM.Enabled = True
        End If
        If (btnFrame.Enabled = False) AndAlso (btnAccess.Enabled = False) AndAlso (btnCodeM.Enabled = False) Then
            If Not IO.File.Exists(sFd & "Torbenor\TorbenorSetup.exe") Then
                btnTorbenor.Enabled = False
            Else
                btnTorbenor.Enabled = True
            End If
        End If

        WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Runs the framework installer and then its language pack, one after the other, waiting for
    ''' each before re-detecting the framework.
    ''' </summary>
    Private Sub btnFrame_Click(sender As Object, e As EventArgs) Handles btnFrame.Click
        If DialogResult.No = MessageBox.Show(".Net Frameworkのセットアップを開始してもいいですか？", "楽送セットアップツール", MessageBoxButtons.YesNo) Then Exit Sub
        WindowState = FormWindowState.Minimized
        Dim psFile As String = sFd & "dotNetFx\dotNetFx45_setup.exe"
        Dim pTorbenor As Process = Diagnostics.Process.Start(psFile)
        pTorbenor.WaitForExit()
        pTorbenor.Dispose()

        psFile = sFd & "dotNetFx\dotNetFx45_setup_LanguagePack_JP.exe"
        pTorbenor = Diagnostics.Process.Start(psFile)
        pTorbenor.WaitForExit()
        pTorbenor.Dispose()


        If PF_FRAMEWORK() Then
            lblFrame.Text = "．Ｎｅｔ Ｆｒａｍｅｗｏｒｋ　確認 ＝ ＯＫ"
            btnFrame.Enabled = False
        Else
            lblFrame.Text = ".Net Frameworkをセットアップしてください。"
            btnFrame.Enabled = True
        End If
        If (btnFrame.Enabled = False) AndAlso (btnAccess.Enabled = False) AndAlso (btnCodeM.Enabled = False) Then
            If Not IO.File.Exists(sFd & "Torbenor\TorbenorSetup.exe") Then
                btnTorbenor.Enabled = False
            Else
                btnTorbenor.Enabled = True
            End If
        End If

        WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Starts the database engine installer with /Quiet and waits for it to exit before
    ''' re-detecting it.
    ''' </summary>
    Private Sub btnAccess_Click(sender As Object, e As EventArgs) Handles btnAccess.Click
        If DialogResult.No = MessageBox.Show("AccessDatabaseEngineのセットアップを開始してもいいですか？", "楽送セットアップツール", MessageBoxButtons.YesNo) Then Exit Sub
        WindowState = FormWindowState.Minimized
        Dim psFile As String = sFd & "AccessDatabaseEngine\AccessDatabaseEngine.exe"
        Dim pADBE As Process = Diagnostics.Process.Start(psFile, "/Quiet")
        pADBE.WaitForExit()
        pADBE.Dispose()
        If PF_ACEOLEDB() Then
            lblAccess.Text = "Ａｃｃｅｓｓデータベースエンジン　確認 ＝ ＯＫ"
            btnAccess.Enabled = False
        Else
            lblAccess.Text = "AccessDatabaseEngineをセットアップしてください。"
            btnAccess.Enabled = True
        End If
        If (btnFrame.Enabled = False) AndAlso (btnAccess.Enabled = False) AndAlso (btnCodeM.Enabled = False) Then
            If Not IO.File.Exists(sFd & "Torbenor\TorbenorSetup.exe") Then
                btnTorbenor.Enabled = False
            Else
                btnTorbenor.Enabled = True
            End If
        End If

        WindowState = FormWindowState.Normal
    End Sub

#Region "Sub BtnScutEVS_Click"
    ''' <summary>
    ''' Checks the desktop first so an existing shortcut is reported instead of overwritten;
    ''' PS_AddScut receives the mode "EVS" and the display name.
    ''' </summary>
    Private Sub BtnScutEVS_Click(sender As Object, e As EventArgs) Handles BtnSCutEVS.Click
        Dim strScutMsg As String = "楽送評価版"
        Dim shortcutFile As String = Path.Combine( _
                Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), _
                strScutMsg & ".lnk")

        If System.IO.File.Exists(shortcutFile) Then
            MsgBox("ショートカット " & strScutMsg & " は既に存在しています。")
        Else
            PS_AddScut("EVS", strScutMsg)
        End If
    End Sub
#End Region

#Region "Sub BtnScutEVD_Click"
    ''' <summary>
    ''' Same flow as the EVS button, with mode "EVD" and its own shortcut name.
    ''' </summary>
    Private Sub BtnScutEVD_Click(sender As Object, e As EventArgs) Handles BtnSCutEVD.Click
        Dim strScutMsg As String = "楽送ＤＭ評価版"
        Dim shortcutFile As String = Path.Combine( _
                Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), _
                strScutMsg & ".lnk")

        If System.IO.File.Exists(shortcutFile) Then
            MsgBox("ショートカット " & strScutMsg & " は既に存在しています。")
        Else
            PS_AddScut("EVD", strScutMsg)
        End If
    End Sub
#End Region

#Region "    Sub PS_AddScut"
    ''' <summary>
    ''' Creates a desktop .lnk named after PxText that starts the installed executable with the
    ''' argument "/" plus PxMode, so "EVS" gives "/EVS".
    ''' </summary>
    Private Sub PS_AddScut(PxMode As String, PxText As String)
        Dim shortcutFile As String = Path.Combine( _
                Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), _
                PxText & ".lnk")
        Dim targetFile As String = Application.ExecutablePath
        ' WSH オブジェクトを生成
        Dim WshShell As IWshRuntimeLibrary.WshShell = _
            New IWshRuntimeLibrary.WshShell()
        ' ショートカットの作成
        Dim shortcut As IWshRuntimeLibrary.IWshShortcut = _
            DirectCast(WshShell.CreateShortcut(shortcutFile), IWshRuntimeLibrary.IWshShortcut)
        ' ターゲットファイル
        shortcut.TargetPath = PF_PathTorbenor()
        ' An empty target means neither install location exists; the COM objects are released and
        ' nothing is saved.
        If "" = shortcut.TargetPath Then
            If Marshal.IsComObject(WshShell) Then
                Marshal.FinalReleaseComObject(shortcut)
                Marshal.FinalReleaseComObject(WshShell)
            End If
            MsgBox("楽送がインストールされていません。")
        Else
            'アイコンファイル
            shortcut.IconLocation = shortcut.TargetPath & ",0"
            ' 引数
            shortcut.Arguments = "/" & PxMode
            ' 開始フォルダ
            shortcut.WorkingDirectory = "C:\SytemexData\"
            ' 表示方法
            shortcut.WindowStyle = 1
            ' コメント
            shortcut.Description = PxText
            ' ショートカットを保存
            shortcut.Save()
            ' 参照の開放 (the WSH stand-in's objects, stubs/Wsh, are no COM objects)
            If Marshal.IsComObject(WshShell) Then
                Marshal.FinalReleaseComObject(shortcut)
                Marshal.FinalReleaseComObject(WshShell)
            End If

            MsgBox("ショートカット " & PxText & " を作成しました。")

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Checks the Program Files (x86) location first and then Program Files, returning the first
    ''' executable path that exists, or an empty string, which every caller tests for.
    ''' </summary>
    Private Function PF_PathTorbenor() As String
        Dim strEXE_OS64 As String = "C:\Program Files (x86)\Sytemex\楽送\SyreVex.exe"
        If File.Exists(strEXE_OS64) Then
            Return strEXE_OS64
        End If
        Dim strEXE_OS32 As String = "C:\Program Files\Sytemex\楽送\SyreVex.exe"
        If File.Exists(strEXE_OS32) Then
            Return strEXE_OS32
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Creates an empty Jet 4.0 format database at the timestamped desktop path unless that file
    ''' already exists; it returns True when the file already exists or was created, and False on
    ''' any exception.
    ''' </summary>
    Public Function PF_WORKMDBADD() As Boolean             'DBが存在しない場合作成
        Dim minRTN As Integer = 0

        Try
            If Not File.Exists(strPathTest & ".mdb") Then

                Dim objDbEngine As Dao.DBEngine = New Dao.DBEngine
                Dim objDb As Dao.Database
                ' The second argument sets the new database's locale, code page and country
                ' options.
                objDb = objDbEngine.CreateDatabase(strPathTest & ".mdb", _
                            ";LANGID=0x0411;CP=932;COUNTRY=0", Dao.DatabaseTypeEnum.dbVersion40)
                objDb.Close()
                objDb = Nothing
                objDbEngine = Nothing
            End If
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
