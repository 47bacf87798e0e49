' Shows a dialog that reports the current state, fetches the newest release text from a URL, and
' records what the user chooses to do. On load it fills the captions from the message XML and puts
' either the assembly file version or the work database's last write date into the status label,
' depending on csSyori. It then downloads a tab-separated reply from the URL keyed by csSyori plus
' "Check" and shows one of its fields. On run, the checked radio button in groupSyori either
' confirms and returns OK, or writes a next date into the settings XML. csSyori must be set before
' the form loads, because both handlers read it.
Imports SyreVex.basXML
Imports SyreVex.basConst
Imports SyreVex.BasForm

Public Class fRUpdate

    ''' <summary>
    ''' "Ybcode" selects the date path and the YbcodeNext key; any other value selects the version
    ''' path and the UpdateNext key.
    ''' </summary>
    Public Property csSyori As String = "System"
    ''' <summary>
    ''' Shared by the load handler, which only calls its synchronous DownloadString.
    ''' </summary>
    Private WithEvents downloadClient As New Net.WebClient()

    Private Sub fRUpdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fileVersion As FileVersionInfo = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location)

        'メッセージセット
        Me.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form",
                                               "Text")
        Me.Font = PD_FONT_POPUP
        'バージョン
        Dim Version As String = fileVersion.FileVersion.ToString
        ' Last write time of _MailFile.mdb in the work folder; it is shown only when csSyori is
        ' "Ybcode".
        Dim dateV As Date = IO.File.GetLastWriteTime(PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb")
        'DB最終更新日はファイルの情報から取得

        'ローカルフォームコントロールセット
        Call PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Name, Me, ToolTip1, csSyori)

        If csSyori = "Ybcode" Then
            labelStatus.Text = labelStatus.Text.Replace("_DATE_", dateV.ToString("yyyy/MM/dd"))
        Else
            labelStatus.Text = labelStatus.Text.Replace("_VERSION_", Version)
        End If

        'ダウンロード
        Dim urlNow As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "URL",
                                               csSyori & "Check")
        ' With no URL configured, the load error is shown and End stops the whole application, not
        ' just this form.
        If "" = urlNow Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form",
                         "MsgBox" & PF_XMLSTRING_INDEX("LoadErr"))
            End
        End If

        Dim SetupURL As New Uri(urlNow)
        Dim downloadFile As String() = Nothing
        Try
            Dim newest As String = downloadClient.DownloadString(SetupURL)
            ' A reply that does not start with "torbenor" (any case) counts as no release
            ' information: a placeholder with the not-acquired text as its last field is shown and
            ' the run button is disabled. A reply under eight characters throws and goes to the
            ' Catch below.
            If "torbenor" <> newest.Substring(0, 8).ToLower Then
                '郵便番号更新時のチェック
                If csSyori = "Ybcode" Then
                    downloadFile = {"SyreVex", Date.Today.ToString("yyyy/MM/dd"), "コメント",
                                  PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name,
                                                                "Control" & PF_XMLSTRING_INDEX("NotAcquired"),
                                            "Text" & PF_XMLSTRING_INDEX("Postal"))}
                Else
                    downloadFile = {"SyreVex", "99.99.99.99", Date.Today.ToString("yyyy/MM/dd"),
                                  PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name,
                                                                "Control" & PF_XMLSTRING_INDEX("NotAcquired"),
                                            "Text" & PF_XMLSTRING_INDEX("System"))}
                End If
                buttonRun.Enabled = False
            Else
                ' For example, a reply with five tab-separated fields gives an array of length 5.
                downloadFile = newest.Split(vbTab)
            End If
        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Form",
                         "MsgBox" & PF_XMLSTRING_INDEX("LoadErr"))
            Me.Close()
            Exit Sub
        End Try
        ' Placeholders always have four entries, so they show their not-acquired text at index 3.
        ' A reply of five fields shows field 3, while one of exactly three fields shows field 2.
        If 3 < downloadFile.Length Then
            rtxtNewest.Text = downloadFile(3).ToString
        Else
            rtxtNewest.Text = downloadFile(2).ToString
        End If
    End Sub

    Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click
        Dim radioChecked As String = Nothing
        Dim cs As String = Nothing

        ' Takes the first checked RadioButton in the group; if none is checked, radioChecked stays
        ' Nothing.
        For Each c As Control In groupSyori.Controls
            If TypeOf c Is RadioButton Then
                If CType(c, RadioButton).Checked Then
                    radioChecked = c.Name
                    Exit For
                End If
            End If
        Next
        If csSyori = "Ybcode" Then
            cs = "YbcodeNext"
        Else
            cs = "UpdateNext"
        End If

        Dim d As Date = Date.Today
        Select Case radioChecked
            Case Is = "radioRun"
                ' Only a Yes answer sets OK; declining leaves DialogResult unset before the Close
                ' below.
                If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name,
                               "Control" & PF_XMLSTRING_INDEX(csSyori), "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
                    Me.DialogResult = DialogResult.OK
                End If

            ' Any other checked button stores a next date built from its Tag. A numeric Tag adds
            ' that many days to today, so Tag "3" stores today plus 3 days. "Week" adds 7 days,
            ' other text adds one month, and a missing Tag stores nothing.
            Case Is <> Nothing
                Dim _rb As RadioButton = CType(groupSyori.Controls.Item(radioChecked), RadioButton)
                If _rb.Tag IsNot Nothing Then
                    If IsNumeric(_rb.Tag.ToString) Then
                        PF_SETXMLSTRING(d.AddDays(CInt(_rb.Tag.ToString)).ToString("yyyy/MM/dd"),
                        PD_SYSTEM_SETTING.sSettingXML, "System_Setting", cs)
                    Else
                        If _rb.Tag.ToString = "Week" Then
                            PF_SETXMLSTRING(d.AddDays(7).ToString("yyyy/MM/dd"),
                            PD_SYSTEM_SETTING.sSettingXML, "System_Setting", cs)
                        Else
                            PF_SETXMLSTRING(d.AddMonths(1).ToString("yyyy/MM/dd"),
                            PD_SYSTEM_SETTING.sSettingXML, "System_Setting", cs)

                        End If
                    End If
                End If
                _rb = Nothing
        End Select
        ' Runs on every path, whether a date was written, OK was set, or nothing was checked.
        Me.Close()
    End Sub
End Class
