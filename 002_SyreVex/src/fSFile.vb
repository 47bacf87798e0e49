Imports System.Data.OleDb
''' <summary>
''' File management of the data files listed in _MaskList.Ap: a new one from the template 楽送.mdb
''' beside the exe, a copy with or without its data, deletion and optimisation. The list file
''' follows every change.
''' </summary>
Friend Class fSFile

    Private sMsg As PD_XML_MSGBOX_TYPE = Nothing

    '------------------------------------------------------------------------------------------------------------------
    '　機能：メニュークリックイベント
    '------------------------------------------------------------------------------------------------------------------
    Public Sub fncMenu_Click(ByVal Sender As Object, ByVal e As EventArgs)
        ' The menu item's Tag chooses the action.
        S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    '　機能：メニュー機能処理ルーチン
    '------------------------------------------------------------------------------------------------------------------
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        Select Case strRetSyori
            Case "AddNew"
                S_RET_FILENAME(1)
            Case "Copy"
                S_RET_FILENAME(0)
            Case "Delete"
                S_RET_DELETE()
            Case "Optimize"
                S_RET_OPTIMIZE()
            Case "Close"
                Me.Close()
                Me.Dispose()
        End Select
    End Sub

    Private Sub fSFile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Name = "fSFile"
        '　フォームタイトルを設定
        Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText
        '　フォントの設定
        Me.Font = PD_FONT_POPUP

        S_LISTSET(PD_SYSTEM_SETTING.sMdbName)

        '　メニューファンクションをセット
        fncMenu.Font = PD_FONT_MENUSTRIP
        If False = PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, "", fncMenu, True) Then
            MsgBox("Function Set Err")
        End If
        For Each tmsItem As ToolStripItem In fncMenu.Items
            AddHandler tmsItem.Click, AddressOf fncMenu_Click
        Next
        Me.fncMenu.SendToBack()
    End Sub

    ''' <summary>
    ''' Fills the list from _MaskList.Ap (Shift_JIS, one data name a line) and selects strSelect. A
    ''' missing or unreadable file gives the error message and an empty list.
    ''' </summary>
    Private Sub S_LISTSET(ByVal strSelect As String)
        listData.Items.Clear()
        Try
            listData.Items.AddRange(IO.File.ReadAllLines(PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap", System.Text.Encoding.GetEncoding("shift_jis")))
        Catch ex As Exception
            S_ERRMSG(ex)
        End Try
        listData.SelectedItem = strSelect
    End Sub

    ''' <summary>
    ''' True, after the message, when no data is selected.
    ''' </summary>
    Private Function S_NOTSELECT() As Boolean
        If 0 <= listData.SelectedIndex Then Return False
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("NameNothing"))
        Return True
    End Function

    Private Sub S_ERRMSG(ByVal ex As Exception)
        sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("Err"))
        MsgBox(sMsg.sMSGTEXT & vbCrLf & ex.Message, sMsg.sMSGSTYLE, sMsg.sMSGTITLE)
    End Sub

    ''' <summary>
    ''' bytSyori 1 adds a new data file copied from the template 楽送.mdb beside the exe (as
    ''' Drprogres does); 0 copies the selected one, and dSFileName makes that 2 when its clear box is
    ''' ticked, which empties the data tables of the copy. The new name is appended to _MaskList.Ap.
    ''' </summary>
    Private Sub S_RET_FILENAME(ByVal bytSyori As Byte)
        Dim strMoto As String = My.Application.Info.DirectoryPath & "\楽送.mdb"
        If bytSyori <> 1 Then
            If S_NOTSELECT() Then Exit Sub
            strMoto = PD_SYSTEM_SETTING.sDataFolder & listData.SelectedItem.ToString & ".mdb"
        End If

        Dim dsName As New dSFileName With {.customSyori = bytSyori, .StartPosition = FormStartPosition.CenterParent}
        If DialogResult.OK <> dsName.ShowDialog(Me) Then Exit Sub
        Dim strSaki As String = PD_SYSTEM_SETTING.sDataFolder & dsName.customFileName & ".mdb"

        Me.Cursor = Cursors.WaitCursor
        Try
            IO.File.Copy(strMoto, strSaki)
            Dim cn As New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & strSaki)
            Dim cmd As OleDbCommand = cn.CreateCommand
            ' The template holds no data tables, which PF_SETMDBCHANGE and the field setting read:
            ' they are made without fields, as the drop job makes them.
            If bytSyori = 1 Then
                cn.Open()
                For Each strTable As String In {"DMData:D_No INTEGER", "DWData:W_No INTEGER,D_No INTEGER", "DRData:W_No INTEGER,D_No INTEGER", "DigitData:D_No INTEGER",
                                                 "DHData:Print_Date DATETIME Null DEFAULT Now(),W_No INTEGER,D_No INTEGER", "DYData:D_No INTEGER,Update_No Integer default 0,Update_Date DATETIME NULL,Update_Text NVARCHAR(100) NULL,Set_Date DATETIME NULL,Update_Check BIT DEFAULT 0"}
                    cmd.CommandText = "CREATE TABLE " & strTable.Replace(":", " (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,") & ")"
                    cmd.ExecuteNonQuery()
                Next
                cn.Close()
            End If
            '複写時データクリア
            If dsName.customSyori = 2 Then
                cn.Open()
                For Each strTable As String In {"DMData", "DMDataLines", "DWData", "DWDataLines", "DRData", "DRDataLines", "DSData", "DSDataLines", "DHData", "DHDataLines", "DYData", "DYDataLines", "DigitData", "DigitDataLines"}
                    ' A table the file does not have (the Lines tables without line fields) is
                    ' skipped.
                    Try
                        cmd.CommandText = "Delete * From " & strTable
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                Next
                cn.Close()
            End If
            IO.File.AppendAllText(PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap", dsName.customFileName & vbCrLf, System.Text.Encoding.GetEncoding("shift_jis"))
            S_LISTSET(dsName.customFileName)
        Catch ex As Exception
            S_ERRMSG(ex)
        End Try
        Me.Cursor = Cursors.Default
        dsName.Dispose()
    End Sub

    ''' <summary>
    ''' Deletes the selected data file and its line in _MaskList.Ap. The data in use is refused.
    ''' </summary>
    Private Sub S_RET_DELETE()
        If S_NOTSELECT() Then Exit Sub
        Dim strName As String = listData.SelectedItem.ToString
        Dim strList As String = Nothing
        Dim strFile As String = PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap"

        If strName = PD_SYSTEM_SETTING.sMdbName Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("NowData"))
            Exit Sub
        End If
        sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))
        If MsgBoxResult.No = MsgBox(sMsg.sMSGTEXT.Replace("_NAME_", strName), sMsg.sMSGSTYLE, sMsg.sMSGTITLE) Then Exit Sub

        Try
            IO.File.Delete(PD_SYSTEM_SETTING.sDataFolder & strName & ".mdb")
            For Each strLine As String In IO.File.ReadAllLines(strFile, System.Text.Encoding.GetEncoding("shift_jis"))
                If strLine <> strName Then strList &= strLine & vbCrLf
            Next
            IO.File.WriteAllText(strFile, strList, System.Text.Encoding.GetEncoding("shift_jis"))
        Catch ex As Exception
            S_ERRMSG(ex)
        End Try
        S_LISTSET(Nothing)
    End Sub

    ''' <summary>
    ''' Optimises (compacts) the selected data file. Under the Access stand-in each data file is one
    ''' SQLite database, which VACUUM compacts in place.
    ''' </summary>
    Private Sub S_RET_OPTIMIZE()
        If S_NOTSELECT() Then Exit Sub
        Dim strName As String = listData.SelectedItem.ToString

        sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Optimize"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))
        If MsgBoxResult.No = MsgBox(sMsg.sMSGTEXT.Replace("_NAME_", strName), sMsg.sMSGSTYLE, sMsg.sMSGTITLE) Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Try
            Dim cn As New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sDataFolder & strName & ".mdb")
            cn.Open()
            Dim cmd As New OleDbCommand("VACUUM", cn)
            cmd.ExecuteNonQuery()
            cn.Close()
            Me.Cursor = Cursors.Default
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Optimize"), "MsgBox" & PF_XMLSTRING_INDEX("Complete"))
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            S_ERRMSG(ex)
        End Try
    End Sub

End Class
