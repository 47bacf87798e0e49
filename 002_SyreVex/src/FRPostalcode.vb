' Refreshes the local postal-code database _MailFile.mdb from a zip archive, in one of two modes.
' Load reads SURL from the FMMain URL node and sets SNET from PF_WEBCHECK, so Load must run before
' RET_RUN can pick a branch. In network mode, RET_RUN starts an asynchronous download into
' temp.zip. The progress and completed events of the shared WebClient then drive the bar, the
' extraction, the copy and the button states. In local mode, the user picks a folder that must
' hold a file named like the last segment of SURL, and the same extraction and copy run at once.
Imports System.Net
Imports System.ComponentModel

''' <summary>
''' Updates the local postal-code database in one of two ways. It downloads the archive at SURL, or
''' without network it extracts the same-named archive from a folder the user picks. Both ways end
''' with Torbenor-Post\_MailFile copied over _MailFile.mdb in the work folder.
''' </summary>
Public Class FRPostalcode
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to its progress and completion events. The
    ''' one client is shared by Run, Cancel and Close.
    ''' </summary>
    Private WithEvents DownloadClient As New WebClient
    ''' <summary>
    ''' Filled in Load. Network mode downloads from it, and local mode takes the text after its last
    ''' slash as the archive name to look for.
    ''' </summary>
    Private SURL As String = ""     'ダウンロードYB郵便番号ファイル情報
    ''' <summary>
    ''' Stays in network mode until Load replaces it with the PF_WEBCHECK result, which decides the
    ''' XML control set and the RET_RUN branch.
    ''' </summary>
    Private SNET As Boolean = True  'ネットワーク設定有無

    ''' <summary>
    ''' 実行ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click
        RET_RUN()
    End Sub

    ''' <summary>
    ''' Does the whole local-mode update synchronously, but only starts the network-mode download
    ''' and leaves the rest to DownloadFileCompleted.
    ''' </summary>
    Private Sub RET_RUN()
        If SNET <> True Then
            'ネットワークに接続させたインストール以外はLocalが選択され表示をする
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                                "DspMessage",
                                                Me.Name,
                                                "Control" & PF_XMLSTRING_INDEX("Local"),
                                                "Item" & PF_XMLSTRING_INDEX("buttonRun"),
                                                "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
                Exit Sub
            End If

            'ダウンロードフォルダの有無確認処理を追加
            Dim dialog As New FolderBrowserDialog With {
                .RootFolder = Environment.SpecialFolder.Desktop,
                .Description = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Dialog", "Text")
            }
            ' A fresh dialog starts with an empty SelectedPath, so cancelling it leaves the path
            ' empty and the check below ends the run.
            dialog.ShowDialog()

            Dim sFolderPath As String = dialog.SelectedPath

            If "" = sFolderPath Then
                Exit Sub
            End If

            Dim sFilename As String = ""
            ' Scans backward for the last slash. For example, a URL ending in /data/yb.zip gives
            ' sFilename yb.zip.
            For i As Integer = SURL.Length - 1 To 0 Step -1
                If "/" = SURL.Substring(i, 1) Then
                    sFilename = SURL.Substring(i + 1)
                    Exit For
                End If
            Next
            ' A missing archive only shows the error message and leaves the form open for another
            ' try.
            If PF_FILEEXISTS(sFolderPath & "\" & sFilename) <> True Then
                'ローカルにYB郵便番号のZIPファイルが見つかりません
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                                    "DspMessage",
                                                    Me.Name,
                                                    "Control" & PF_XMLSTRING_INDEX("Local"),
                                                    "Item" & PF_XMLSTRING_INDEX("buttonRun"),
                                                    "MsgBox" & PF_XMLSTRING_INDEX("Err"))
            Else
                '存在が確認された場合、ワークフォルダへ解凍処理をする
                If PF_FOLDEREXISTS(PD_SYSTEM_SETTING.sWorkFolder & "Torbenor-Post") Then
                    '直前のフォルダを削除する
                    System.IO.Directory.Delete(PD_SYSTEM_SETTING.sWorkFolder & "Torbenor-Post", True)
                End If
                Dim sSelectFileName = sFolderPath & "\" & sFilename
                Try
                    ' The archive must hold a Torbenor-Post folder so its entry lands as
                    ' Torbenor-Post\_MailFile under the work folder. Entry names are read as
                    ' Shift_JIS. ExtractToDirectory throws when a target file already exists, so
                    ' the old Torbenor-Post folder is deleted first.
                    System.IO.Compression.ZipFile.ExtractToDirectory(sSelectFileName,
                                                                     PD_SYSTEM_SETTING.sWorkFolder,
                                                                     System.Text.Encoding.GetEncoding("shift_jis"))
                    ' A successful extraction does not prove the archive held the expected entry,
                    ' so the file is checked before it is copied over the database.
                    If PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder & "Torbenor-Post\_MailFile") <> True Then
                        'クリア先にファイルが確認されなかった場合
                        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                                                "DspMessage",
                                                                Me.Name,
                                                                "Control" & PF_XMLSTRING_INDEX("Local"),
                                                                "Item" & PF_XMLSTRING_INDEX("buttonRun"),
                                                                "MsgBox" & PF_XMLSTRING_INDEX("Err"))
                        Exit Sub
                    Else
                        'ファイル解凍出来たとみなし、ワークフォルダへ移動する
                        System.IO.File.Copy(PD_SYSTEM_SETTING.sWorkFolder & "Torbenor-Post\_MailFile",
                                            PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb",
                                            True)
                    End If
                Catch ex As Exception
                    ' Any exception from extraction or copy is reported here and the routine
                    ' exits, so no completion message is shown and the form stays open.
                    MsgBox(Err.Description)
                    Exit Sub
                End Try
                'ローカルのYB郵便番号のZIPファイルを読み込み処理が完了しました
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                                "DspMessage",
                                                Me.Name,
                                                "Control" & PF_XMLSTRING_INDEX("Local"),
                                                "Item" & PF_XMLSTRING_INDEX("buttonRun"),
                                                "MsgBox" & PF_XMLSTRING_INDEX("Complete"))
                ' Reached only after a successful extraction and copy, so the completion
                ' message and closing follow success alone.
                Me.Close()
                Me.Dispose()
            End If
        Else
            'YB郵便番号のファイルをダウンロードしてよろしいですか
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                                  "DspMessage",
                                                  Me.Name,
                                                  "Control" & PF_XMLSTRING_INDEX("Network"),
                                                  "Item" & PF_XMLSTRING_INDEX("buttonRun"),
                                                  "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
                Exit Sub
            End If

            ' Run stays disabled and Cancel enabled for the length of the download.
            ' DownloadFileCompleted restores both on cancel or error.
            buttonRun.Enabled = False
            buttonCancel.Enabled = True
            ' Always the same path that DownloadFileCompleted extracts from, so an earlier
            ' temp.zip is overwritten.
            Dim fileName As String = PD_SYSTEM_SETTING.sWorkFolder & "temp.zip"
            Dim eventURI As New Uri(SURL)
            progressBarDownLoad.Value = 0
            progressBarDownLoad.Visible = True

            ' Returns at once. DownloadProgressChanged and DownloadFileCompleted carry on from
            ' here on the UI thread.
            DownloadClient.DownloadFileAsync(eventURI, fileName)
        End If
    End Sub

    ''' <summary>
    ''' キャンセルボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        RET_CANCEL()
    End Sub

    ''' <summary>
    ''' After the user confirms, CancelAsync makes DownloadFileCompleted fire with Cancelled set,
    ''' and that handler shows the cancel message and resets the buttons.
    ''' </summary>
    Private Sub RET_CANCEL()
        'キャンセルをよろしいですか。
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                                    "DspMessage",
                                                    Me.Name,
                                                    "Control",
                                                    "Item" & PF_XMLSTRING_INDEX("buttonCancel"),
                                                    "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If
        DownloadClient.CancelAsync()
        progressBarDownLoad.Visible = False
        progressBarDownLoad.Value = 1
    End Sub

    '進捗表示用
    Private Sub DownloadClient_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) _
        Handles DownloadClient.DownloadProgressChanged
        ' The bar is set straight from the percentage, so 42 percent received sets Value to 42.
        progressBarDownLoad.Value = e.ProgressPercentage
    End Sub
    '動作終了用
    Private Sub DownloadClient_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs) _
        Handles DownloadClient.DownloadFileCompleted
        ' ButtonClose_Click calls CancelAsync and then disposes the form, so this event can arrive
        ' after disposal. Leaving here keeps the handler off disposed controls.
        If Me.IsDisposed Then
            Exit Sub
        End If
        ' Three outcomes are handled: cancelled, failed with e.Error, and finished normally. Only
        ' success can close the form.
        If e.Cancelled = True Then
            'キャンセルがクリックされました
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                        "DspMessage",
                        Me.Name,
                        "Control" & PF_XMLSTRING_INDEX("Network"),
                        "Item" & PF_XMLSTRING_INDEX("buttonCancel"),
                        "MsgBox" & PF_XMLSTRING_INDEX("Cancel"))
        ElseIf e.Error IsNot Nothing Then
            'ダウンロードが完了出来なかった場合
            Dim msgBoxType As PD_XML_MSGBOX_TYPE
            '   ダウンロードが中止されました
            '　エラー内容:メッセージ内容
            msgBoxType = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                            "DspMessage",
                                            Me.Name,
                                            "Control" & PF_XMLSTRING_INDEX("Network"),
                                            "Item" & PF_XMLSTRING_INDEX("buttonRun"),
                                            "MsgBox" & PF_XMLSTRING_INDEX("Err"))
            ' The error text from the download is appended to the configured message, and the
            ' style and title come from the same XML entry.
            MsgBox(msgBoxType.sMSGTEXT & vbCrLf & "エラー内容:" & e.Error.Message, msgBoxType.sMSGSTYLE, msgBoxType.sMSGTITLE)
        Else
            '正常終了の場合
            Try
                '直前のフォルダを削除する
                If PF_FOLDEREXISTS(PD_SYSTEM_SETTING.sWorkFolder & "Torbenor-Post") Then
                    ' Same clearing as in local mode, since extraction would otherwise collide
                    ' with files from the previous run.
                    System.IO.Directory.Delete(PD_SYSTEM_SETTING.sWorkFolder & "Torbenor-Post", True)
                End If
                Dim sSelectFileName = PD_SYSTEM_SETTING.sWorkFolder & "temp.zip"
                '前提ファイルはtemp.zip というファイル名を想定し解凍処理をする
                System.IO.Compression.ZipFile.ExtractToDirectory(sSelectFileName,
                                                                    PD_SYSTEM_SETTING.sWorkFolder,
                                                                    System.Text.Encoding.GetEncoding("shift_jis"))
                ' Unlike local mode, there is no existence check first, so a missing entry throws
                ' and lands in the Catch below.
                System.IO.File.Copy(PD_SYSTEM_SETTING.sWorkFolder & "Torbenor-Post\_MailFile",
                                        PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb",
                                        True)


            '   ダウンロードが完了しました。
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                            "DspMessage",
                            Me.Name,
                            "Control" & PF_XMLSTRING_INDEX("Network"),
                            "Item" & PF_XMLSTRING_INDEX("buttonRun"),
                            "MsgBox" & PF_XMLSTRING_INDEX("Complete"))
            ' On success the form closes and Exit Sub skips the idle-state reset that follows.
            Me.Close()
            Me.Dispose()
            Exit Sub
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try

        End If
        ' Reached after a cancel, an error or a failed extraction. The form returns to its idle
        ' state and the title is rebuilt with the database's current last write date.
        progressBarDownLoad.Visible = False
        progressBarDownLoad.Value = 0
        buttonRun.Enabled = True
        buttonCancel.Enabled = False
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML,
                                  "DspMessage",
                                  Me.Name,
                                  "Form",
                                  "Text")
        '最終更新日の編集は失敗する可能性があるので エラー時動作を行っていない。
        Dim dTimestamp As DateTime

        ' No error handling, as the comment above says. The date shown is whatever the file system
        ' reports for _MailFile.mdb.
        dTimestamp = System.IO.File.GetLastWriteTime(PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb")

        Me.Text = Me.Text & "  (最終更新日:" & Format(dTimestamp, "yyyy/MM/dd") & ")"
    End Sub

    ''' <summary>
    ''' Clears PD_PRINTIMAGE_COPY on every close, whichever path closed the form.
    ''' </summary>
    Private Sub FRPostalcode_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        '画面最小化を最大化にして、アイコンに格納されないようにする。
        Me.WindowState = FormWindowState.Normal
        PD_PRINTIMAGE_COPY = Nothing
    End Sub

    ''' <summary>
    ''' Maps a command name to the same routines the buttons call. Nothing or an unknown name does
    ''' nothing, and On Error makes any failure end the call silently.
    ''' </summary>
    Private Sub FUNCTION_RET(Optional strRetSyori As String = Nothing)
        On Error GoTo ERR_TRAP
        Select Case strRetSyori
            Case "Run"          '実行ボタンクリック
                RET_RUN()
            Case "Cancel"       'キャンセルボタンクリック
                RET_CANCEL()
            Case "Close"       '閉じるボタンクリック
                Me.Close()
                Me.Dispose()
        End Select
        Exit Sub
ERR_TRAP:
    End Sub

    Private Sub FRPostalcode_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set explicitly because every XML lookup in this form is keyed on Me.Name.
        Me.Name = "FRPostalcode"
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML,
                                  "DspMessage",
                                  Me.Name,
                                  "Form",
                                  "Text")
        '最終更新日の編集は失敗する可能性があるので エラー時動作を行っていない。
        Dim dTimestamp As DateTime

        dTimestamp = System.IO.File.GetLastWriteTime(PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb")

        Me.Text = Me.Text & "  (最終更新日:" & Format(dTimestamp, "yyyy/MM/dd") & ")"

        'ネットワーク用
        SURL = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML,
                                        "DspMessage",
                                        "FMMain",
                                        "URL",
                                        "YbcodeFile")

        Me.KeyPreview = True
        Me.Font = PD_FONT_POPUP

        SNET = PF_WEBCHECK()
        ' Errors from PF_FORMCONTROLSET are ignored so the form still loads with its designer
        ' layout.
        Try
            If SNET Then
                'ネットワークへの接続がある場合で、郵便番号インストールボタンは実行ボタンのみ使用可能ある
                'ネットワークに接続があるTForm_Popupタイプを設定する場合
                PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, "Network")
            Else
                'ネットワークに接続がない場合で、郵便番号ファイルの場所を選択し実行する。
                'ネットワークに接続がないTForm_Popupタイプを設定する場合
                PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, "Local")
            End If
        Catch ex As Exception

        End Try
        ' Uses Run's left edge as the margin on the right and bottom. For example, Run at left 12
        ' and Close ending at 300 give a width of 312.
        Me.ClientSize = New Size(buttonClose.Right + buttonRun.Left, buttonRun.Bottom + buttonRun.Left)
        Me.StartPosition = FormStartPosition.CenterParent

        ' Leaves the same margin on both sides of the bar as its left offset.
        progressBarDownLoad.Width = Me.ClientSize.Width - progressBarDownLoad.Left * 2

        ' Cancel is enabled only while a download runs.
        buttonCancel.Enabled = False
        If SNET <> True Then
            '郵便番号最終更新日情報は必要ない為、返却条件にて返却する
            Exit Sub
        End If

        ' dDateTime starts at Date.MinValue, so a value still at MinValue after a False result
        ' means no date was obtained and Run is disabled. A real date with False only shows the
        ' not-latest hint, and True changes nothing.
        Dim dDateTime As Date = Date.MinValue
        '第1引数「TRUE」時にYB最新ファイルは関数内にてダウンロードする
        If PF_UPDATEYBCHECK(True, dDateTime) = False Then
            '未取得の場合
            If dDateTime = Date.MinValue Then
                '未取得の場合
                '   インターネットに接続できない為、
                '　最終更新日時を確認する事が出来ません。
                labelHint.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML,
                                "DspMessage",
                                Me.Name,
                                "Control" & PF_XMLSTRING_INDEX("NotAcquired"),
                                "Item" & PF_XMLSTRING_INDEX("labelHint"),
                                "Text")
                '実行ボタンは実行できない
                buttonRun.Enabled = False
            Else
                '取得が古い場合
                '   YB郵便番号の最新情報ではありません。
                labelHint.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML,
                                "DspMessage",
                                Me.Name,
                                "Control" & PF_XMLSTRING_INDEX("Latest"),
                                "Item" & PF_XMLSTRING_INDEX("labelHint"),
                                "Text")
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Cancels any running download before closing. The completion event that may follow is then
    ''' skipped by the IsDisposed check.
    ''' </summary>
    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
        DownloadClient.CancelAsync()
        Me.Close()
        Me.Dispose()
    End Sub
End Class
