''' <summary>
''' Lists the data names of _MaskList.Ap and switches the program to the chosen one. OK is returned
''' only when PF_SETMDBCHANGE has opened it, so that the menu is rebuilt for the new data.
''' </summary>
Public Class dRMdbChange

    Private sMsg As PD_XML_MSGBOX_TYPE

    Private Sub dRMdbChange_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'フォント設定
        Me.Font = PD_FONT_POPUP

        'フォームタイトル設定
        Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText

        If Not PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
        End If

        'データ一覧（Shift_JIS、1行1データ名）
        For Each strName As String In IO.File.ReadAllLines(PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap", System.Text.Encoding.GetEncoding("shift_jis"))
            ' A name whose .mdb is missing is left out, as in dRDropReadData.
            If PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & strName & ".mdb") = False Then Continue For
            listData.Items.Add(strName)
        Next
        '使用中のデータを選択
        listData.SelectedItem = PD_SYSTEM_SETTING.sMdbName
    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        '未選択ならメッセージして終了
        If listData.SelectedIndex < 0 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("NameNothing"))
            listData.Focus()
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' The reserve and the list held in _work.mdb go back to the database left, as at the exit.
        PS_SAVE_RESERVE()
        PS_SAVE_LIST()
        'データベース切替
        PD_SYSTEM_SETTING.sMdbName = listData.SelectedItem.ToString
        If PF_SETMDBCHANGE(PD_SYSTEM_SETTING.sMdbName) Then
            ' A switch that works also lifts a failed check left from the start.
            PD_SYSTEMTABLE_CHECK = True
            PD_MSGTITLE = PD_APPTITLE & "( " & PD_FILEVERSION & " )   " & PD_SYSTEM_SETTING.sMdbName & " "
            Call PF_SETXMLSTRING(PD_SYSTEM_SETTING.sMdbName, PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "SetMdb")
            Me.DialogResult = DialogResult.OK
        Else
            ' As in fSSystem, a data file that does not open leaves no name set.
            PD_SYSTEM_SETTING.sMdbName = Nothing
            PD_MSGTITLE = PD_APPTITLE & "( " & PD_FILEVERSION & " )   "
            Me.DialogResult = DialogResult.Cancel
        End If
        FMMain.Text = PD_MSGTITLE
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    Private Sub listData_DoubleClick(sender As Object, e As EventArgs) Handles listData.DoubleClick
        buttonOK.PerformClick()
    End Sub

End Class
