''' <summary>
''' Shows a "preparing" message while the database connection is switched. Load raises
''' PD_PREPARATION and draws the text. The first GotFocus calls PF_SETMDBCHANGE, builds PD_MSGTITLE
''' and closes the form. FormClosed then lowers PD_PREPARATION again.
''' </summary>
Public Class dRPreparation
    ''' <summary>
    ''' Read when the instance is created, before Load has set Me.Name, so the form name is given
    ''' literally.
    ''' </summary>
    Private S_TXT As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML,
                            "DspMessage",
                            "dRPreparation",
                            "Control",
                            "Item" & PF_XMLSTRING_INDEX("labelDsp"))
    Private S_Bol As Boolean = False


    Private Sub dRPreparation_Activated(sender As Object, e As EventArgs) Handles Me.Activated

    End Sub

    Private Sub dRPreparation_Enter(sender As Object, e As EventArgs) Handles Me.Enter

    End Sub

    Private Sub dRPreparation_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        PD_PREPARATION = False
    End Sub

    Private Sub dRPreparation_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        ' GotFocus can fire more than once, and S_Bol makes the switch and close run only on the
        ' first.
        If S_Bol = True Then
            Exit Sub
        End If
        S_Bol = True
        ' Repaints before the blocking call so the message is visible while it runs.
        Me.Refresh()                'メッセージの描画をする
        Dim sw As New Stopwatch
        sw.Stop()

        '変更接続先ファイルにDB接続するか？
        If PF_SETMDBCHANGE(PD_SYSTEM_SETTING.sMdbName) Then
            ' The database name appears in the title only when PF_SETMDBCHANGE returns True.
            PD_MSGTITLE = PD_APPTITLE & "( " & PD_FILEVERSION & " )   " & PD_SYSTEM_SETTING.sMdbName & " "
        Else
            PD_MSGTITLE = PD_APPTITLE & "( " & PD_FILEVERSION & " )   "
        End If

        ' Closing raises FormClosed, which resets PD_PREPARATION.
        Me.Close()                  'ClosePreparation() 相当になり閉じる
    End Sub

    Private Sub fRPreparation_Load(sender As Object, e As EventArgs) Handles Me.Load
        '準備中メッセージ
        PD_PREPARATION = True       '準備中メッセージ稼働中

        Me.Name = "dRPreparation"
        Me.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML,
                                         "DspMessage",
                                         Me.Name,
                                         "Form",
                                         "Text")
        Me.Font = PD_FONT_POPUP
        labelDsp.Text = S_TXT
        Me.Refresh()                'メッセージの描画をする
    End Sub

End Class
