Imports System.IO
Imports System.Text
Imports CodeMeter

''' <summary>
''' Decides at startup whether the program may run, and in which mode, then handles the licence and
''' evaluation periods. PF_CODEMETERCHECK looks for a CodeMeter key and reads the command-line
''' switches, storing the mode in PD_SYSTEM_SETTING.sSyskbn. PF_LIMITTIMEMSG and PF_LIMITTIME later
''' read that mode. Evaluation.xml, LicensePeriod.xml and _Message.xml under the shared Sytemex or
''' work folder are created on first use when absent, and are then read back. PF_LICENCE_FUNCTION
''' sets the sKushizashi flag from LicensePeriod.xml.
''' </summary>
Module basProtect

    ''' <summary>
    ''' プロテクト  制御
    ''' </summary>
    ''' <remarks></remarks>
    Public Function PF_CODEMETERCHECK() As Boolean

        ' A "Pass" Check node returns True straight away, so no key lookup, command-line handling
        ' or sSyskbn assignment happens.
        If "Pass" = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "CodeMeter", "Check") Then
            Return True
        End If

        Dim sFirm As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "CodeMeter", "FirmCode")
        Dim sProduct As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "CodeMeter", "ProductCode")
        Dim sDMProduct As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "CodeMeter", "DMProductCode")
        Dim sLan As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "CodeMeter", "Lan")
        ' In VB a Nothing-versus-string comparison is also true for an empty string, so a blank
        ' node falls back to firm code 10 or product code 13.
        If Nothing = sFirm Then sFirm = "10"
        If Nothing = sProduct Then sProduct = "13"

        Dim oApi As Api
        Dim oCmAccess As CmAccess
        Dim oBoxInfo As CmBoxInfo
        Dim oMark As HCMSysEntry
        Try
            oApi = New CodeMeter.Api
            oCmAccess = New CmAccess
            ' Adds the NoUserLimit option bit to whatever Ctrl already holds.
            oCmAccess.Ctrl = oCmAccess.Ctrl Or CmAccess.Option.NoUserLimit
            ' Non-numeric text makes Convert.ToInt32 throw, and a negative value makes ToUInt32
            ' throw; the Catch below turns either into False.
            oCmAccess.FirmCode = Convert.ToUInt32(Convert.ToInt32(sFirm))
            oCmAccess.ProductCode = Convert.ToUInt32(Convert.ToInt32(sProduct))
            oBoxInfo = Nothing
            oMark = Nothing

            ' Only the exact, case-sensitive text "True" selects a LocalLan lookup; anything else
            ' passes option 0.
            If sLan = "True" Then
                oMark = oApi.CmAccess(CmAccessOption.LocalLan, oCmAccess)
            Else
                oMark = oApi.CmAccess(0, oCmAccess)
            End If

            ' When the main product code has no key, the search is repeated with DMProductCode. A
            ' hit there sets sSyskbn to 2, while a hit on the main product sets 0.
            If oMark Is Nothing Then
                oCmAccess.ProductCode = Convert.ToUInt32(Convert.ToInt32(sDMProduct))
                If sLan = "True" Then
                    oMark = oApi.CmAccess(CmAccessOption.LocalLan, oCmAccess)
                Else
                    oMark = oApi.CmAccess(0, oCmAccess)
                End If

                If oMark Is Nothing = True Then
                    PF_CODEMETERCHECK = False
                Else
                    PD_SYSTEM_SETTING.sSyskbn = 2
                    PF_CODEMETERCHECK = True
                End If
            Else
                PD_SYSTEM_SETTING.sSyskbn = 0
                PF_CODEMETERCHECK = True
            End If
            oApi.CmRelease(oMark)

        Catch Ex As Exception
            ' Any key or conversion failure yields False, but the command-line switches below
            ' still run and can change the result.
            PF_CODEMETERCHECK = False
        End Try

        Dim lCommandLine As String()

        lCommandLine = System.Environment.GetCommandLineArgs()

        ' Index 0 is the executable path, so only the later entries are examined as switches.
        If 1 < lCommandLine.Length Then
            For index As Integer = 1 To lCommandLine.Length - 1

                Dim sCheckCommand As String
                sCheckCommand = lCommandLine(index).ToLower.ToString
                ' With /evs or /evd the function returns True whatever the key check gave, as long
                ' as the evaluation month has not run out.
                If sCheckCommand = "/evs" OrElse sCheckCommand = "/evd" Then

                    Dim psAppPath As String
                    psAppPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Sytemex"
                    Dim oEncode As Encoding = Encoding.GetEncoding("utf-8")

                    If Not PF_FOLDEREXISTS(psAppPath) Then
                        System.IO.Directory.CreateDirectory(psAppPath)
                    End If
                    'こんな感じのを作ってみる

                    psAppPath = psAppPath + "\Evaluation.xml"
                    If Not PF_FILEEXISTS(psAppPath) Then
                        Dim sArray As String() = New String(4) {}
                        sArray(0) = "<?xml version=""1.0"" encoding=""utf-8""?>"
                        sArray(1) = "<Root>"
                        ' Start and Complete are written, but the expiry test below uses the
                        ' file's creation time, not these nodes.
                        sArray(2) = "  <Start>" + Date.Today.ToString("yyyy/MM/dd") + "</Start>"
                        sArray(3) = "  <Complete>" + Date.Today.AddMonths(1).ToString("yyyy/MM/dd") + "</Complete>"
                        sArray(4) = "</Root>"
                        System.IO.File.WriteAllLines(psAppPath, sArray, oEncode)
                    Else
                        ' The zero-padded yyyy/MM/dd text is fixed width, so comparing the strings
                        ' orders them as dates. A file created on the 31st of a month before a
                        ' 30-day month expires after the 30th, because AddMonths clamps the day.
                        If Today.ToString("yyyy/MM/dd") > (File.GetCreationTime(psAppPath).AddMonths(1).ToString("yyyy/MM/dd")) Then
                            ' Shows the EvaluationOut message, then End stops the whole process at
                            ' once.
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("EvaluationOut"))
                            End
                        End If
                    End If
                    PF_CODEMETERCHECK = True
                End If
            Next

            'デモ版
            For index As Integer = 1 To lCommandLine.Length - 1
                ' The first recognised switch wins and overrides any mode the key check set: /dm
                ' and /evd give 2, /evs gives 0 and /rp gives 3.
                If lCommandLine(index).ToLower.ToString = "/dm" Then
                    PD_SYSTEM_SETTING.sSyskbn = 2
                    Exit For
                ElseIf lCommandLine(index).ToLower.ToString = "/evd" Then
                    PD_SYSTEM_SETTING.sSyskbn = 2
                    Exit For
                ElseIf lCommandLine(index).ToLower.ToString = "/evs" Then
                    PD_SYSTEM_SETTING.sSyskbn = 0
                    Exit For
                ElseIf lCommandLine(index).ToLower.ToString = "/rp" Then
                    PD_SYSTEM_SETTING.sSyskbn = 3
                    Exit For
                End If
            Next

        End If

        Console.WriteLine(Environment.MachineName.ToString())
        ' On the four listed machine names the function returns True. On any other machine it
        ' returns the value assigned earlier, or False if none was assigned.
        Select Case Environment.MachineName.ToString()
            Case "PC-DEV01"
                Return True
            Case "DEV-PC"
                Return True
            Case "DEV-HOME-NOTE"
                Return True
            Case "DEV2-PC"
                Return True
        End Select

    End Function

    ''' <summary>
    ''' ライセンス期間  制御
    ''' </summary>
    ''' <remarks></remarks>
    Public Function PF_LIMITTIMEMSG() As Boolean

        '※楽太郎CD版プロテクトキーの場合は制御を行わない
        If 2 = PD_SYSTEM_SETTING.sSyskbn Then
            ' Mode 2 skips the period check, so the result depends on PF_CODEMETERCHECK having set
            ' sSyskbn first.
            Return True
        End If

        Dim sLimitDate As Date
        Dim sAddDate As Date
        Dim sValue As Integer
        Dim sPath As String
        Dim sLimitPeriod As String
        Dim sstringLimitDate As String

        sPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Sytemex\LicensePeriod.xml"

        'ライセンス期間の取得
        '-------------------
        sstringLimitDate = PF_GETXMLSELECTNODESINNERTEXT(sPath, "Root", "Deliverydate")
        ' Returns True only when no limit applies (mode 2 or period "99") or once the period has
        ' expired and the message has been shown. It returns False before expiry and when the
        ' delivery date is missing or unreadable.
        If Nothing = sstringLimitDate Then Return False

        '日付チェック
        If Not IsDate(sstringLimitDate) Then Return False

        sLimitPeriod = PF_GETXMLSELECTNODESINNERTEXT(sPath, "Root", "Period")

        '無期限の場合
        If "99" = sLimitPeriod Then
            Return True
        End If
        ' An empty or non-numeric Period counts as five years.
        If Nothing = sLimitPeriod Then sLimitPeriod = "5"
        If Not IsNumeric(sLimitPeriod) Then sLimitPeriod = "5"
        sLimitDate = sstringLimitDate

        '期限切れチェック
        '---------------
        sAddDate = sLimitDate.AddYears(sLimitPeriod)
        ' The limit is delivery date plus the period in years minus one day, measured against the
        ' time from PF_GETNTPTIME. For a delivery on the 1st of a month with period 5, expiry
        ' begins on the last day of the previous month five years on.
        sValue = DateTime.Compare(PF_GETNTPTIME(), sAddDate.AddDays(-1))
        If sValue < 0 Then
            Return False
        Else
            'メッセージが表示されていない時のメッセージ
            If PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder & "_Message.xml") Then
                Dim sMsg As String
                ' The work-folder message file takes precedence; otherwise the LimitOver text
                ' comes from the run-message XML.
                sMsg = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sWorkFolder & "_Message.xml", "Message", "LimitOver")
                MsgBox(sMsg, MsgBoxStyle.Information, "楽送")
            Else
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("LimitOver"))
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' Builds the expiry label shown to the user. It creates LicensePeriod.xml on first call, so
    ''' later calls of PF_LIMITTIMEMSG find a delivery date.
    ''' </summary>
    Public Function PF_GETLIMITTIME() As String

        Dim lCommandLine As String()

        lCommandLine = System.Environment.GetCommandLineArgs()

        If 1 < lCommandLine.Length Then
            For index As Integer = 1 To lCommandLine.Length - 1

                Dim sCheckCommand As String
                sCheckCommand = lCommandLine(index).ToLower.ToString
                ' In evaluation mode the label is the Evaluation.xml creation time plus one month.
                ' This assumes PF_CODEMETERCHECK has already created that file.
                If sCheckCommand = "/evs" OrElse sCheckCommand = "/evd" Then
                    Dim psAppPath As String
                    psAppPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Sytemex\Evaluation.xml"
                    Return "試用期間:" + File.GetCreationTime(psAppPath).AddMonths(1).ToString("yyyy/MM/dd") + "迄"
                End If
            Next
        End If

        Dim sPath As String

        sPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Sytemex\LicensePeriod.xml"

        If Not PF_FILEEXISTS(sPath) Then
            sPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Sytemex"
            If Not PF_FOLDEREXISTS(sPath) Then
                System.IO.Directory.CreateDirectory(sPath)
            End If

            'こんな感じのを作ってみる
            sPath = sPath + "\LicensePeriod.xml"
            Dim oEncode As Encoding = Encoding.GetEncoding("utf-8")
            Dim sArray As String() = New String(4) {}
            sArray(0) = "<?xml version=""1.0"" encoding=""utf-8""?>"
            sArray(1) = "<Root>"
            ' The delivery date is the first day of next month. It is concatenated with the
            ' current culture's default date text, which is later read back through IsDate.
            sArray(2) = "  <Deliverydate>" & New Date(Now.Year, Now.Month, 1).AddMonths(1) & "</Deliverydate>"
            ' Mode 2 writes an empty Period. The fallback below still treats it as five years,
            ' both here and in PF_LIMITTIMEMSG.
            If 2 = PD_SYSTEM_SETTING.sSyskbn Then
                'デモモードの場合は期間を空にする
                sArray(3) = "  <Period></Period>"
            Else
                sArray(3) = "  <Period>5</Period>"
            End If
            sArray(4) = "</Root>"
            System.IO.File.WriteAllLines(sPath, sArray, oEncode)
        End If

        Dim sLimitDate As Date
        Dim sAddDate As Date
        Dim sLimitPeriod As String
        Dim sstringLimitDate As String

        'ライセンス期間の取得
        '-------------------
        sstringLimitDate = PF_GETXMLSELECTNODESINNERTEXT(sPath, "Root", "Deliverydate")
        ' Nothing is returned when the delivery date is missing or unreadable, and two spaces for
        ' an unlimited period.
        If Nothing = sstringLimitDate Then Return Nothing

        '日付チェック
        If Not IsDate(sstringLimitDate) Then Return Nothing

        sLimitPeriod = PF_GETXMLSELECTNODESINNERTEXT(sPath, "Root", "Period")

        '無期限の場合
        If "99" = sLimitPeriod Then
            Return "  "
        End If
        If Nothing = sLimitPeriod Then sLimitPeriod = "5"
        If Not IsNumeric(sLimitPeriod) Then sLimitPeriod = "5"
        sLimitDate = sstringLimitDate

        sAddDate = sLimitDate.AddYears(sLimitPeriod)
        ' The result is the LabelLimitdate caption followed by the last valid day, computed as in
        ' PF_LIMITTIMEMSG.
        PF_GETLIMITTIME = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "Item" & PF_XMLSTRING_INDEX("LabelLimitdate"), "Text")
        PF_GETLIMITTIME = PF_GETLIMITTIME & sAddDate.AddDays(-1).ToString("yyyy/MM/dd")

    End Function

    ''' <summary>
    ''' ライセンス期間内にメッセージが無い時のメッセージ出力
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PS_LICENSEMESSAGE()

        Dim lsAppPath As String
        lsAppPath = PD_SYSTEM_SETTING.sWorkFolder & "\_Message.xml"
        ' Writes the default message file only when it is absent, so an edited file is never
        ' overwritten. Each element spans several lines, so the text read back contains line
        ' breaks.
        If Not PF_FILEEXISTS(lsAppPath) Then
            Dim oEncode As Encoding = Encoding.GetEncoding("utf-8")
            Dim sArray As String() = New String(20) {}
            sArray(0) = "<?xml version=""1.0"" encoding=""utf-8""?>"
            sArray(1) = "<Message>"
            sArray(2) = "  <CodeMater>プロテクトキーが見つかりません。"
            sArray(3) = "楽送のプロテクトキーをセットしてください。"
            sArray(4) = "ご不明な場合は、下記にご連絡してください。"
            sArray(5) = "     開発元　株式会社　サンプル"
            sArray(6) = "             TEL 00-0000-0000"
            sArray(7) = "             FAX 00-0000-0001"
            sArray(8) = "  </CodeMater>"
            sArray(9) = "  <LimitOver>ライセンス使用期限を超過しています。"
            sArray(10) = "    販売店　株式会社　サンプル"
            sArray(11) = "            TEL 00-0000-0000"
            sArray(12) = "            FAX 00-0000-0001"
            sArray(13) = "  </LimitOver>"
            sArray(14) = " <ContactInformation>楽送　お問い合わせ先"
            sArray(15) = "    開発元　株式会社　サンプル"
            sArray(16) = "            TEL 00-0000-0000"
            sArray(17) = "            FAX 00-0000-0001"
            sArray(18) = "            URL : www.sample.example"
            sArray(19) = " </ContactInformation>"
            sArray(20) = "</Message>"
            System.IO.File.WriteAllLines(lsAppPath, sArray, oEncode)
        End If

    End Sub

    ''' <summary>
    ''' ライセンス制御
    ''' </summary>
    ''' <remarks></remarks>
    Public Function PF_LICENCE_FUNCTION() As Boolean

        '※ライセンスパスを作成
        PD_LicenseXML = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Sytemex\LicensePeriod.xml"
        Dim sKushizashi As String
        With PD_SYSTEM_SETTING

            ' A missing licence file counts as "ON". The function value itself is never assigned,
            ' so it returns False, and the outcome is carried in PD_SYSTEM_SETTING.sKushizashi.
            If Not PF_FILEEXISTS(PD_LicenseXML) Then
                sKushizashi = "ON"
            Else
                sKushizashi = PF_GETXMLSTRING(PD_LicenseXML, "Root", "Kushizashi")
            End If


            Select Case sKushizashi

                Case ""
                    .sKushizashi = False
                Case "ON"
                    .sKushizashi = True
                ' "Test" keeps the flag on only until one month after the licence file was last
                ' written.
                Case "Test"

                    If System.IO.File.GetLastWriteTime(PD_LicenseXML).AddMonths(1) < Date.Now Then
                        .sKushizashi = False

                    Else
                        .sKushizashi = True

                    End If
                ' Any other text, including different letter case, turns the flag off.
                Case Else
                    .sKushizashi = False
            End Select

        End With

    End Function

End Module
