' Reads or writes a text or Excel file using a field layout that the user builds in two grids.
' gridField lists every field that can be chosen, and gridOutput holds the chosen fields in file
' order. CustomInOut selects the mode: True reads a file through the input or check routines, and
' False writes one through the output routines. In every mode a dRProgres dialog does the actual
' work, and the result is read from its CustomSet. PD_SYORI.sMenuRet picks which fixed rows,
' controls and window titles appear, and which tables are reloaded into the owner's dgvSelect
' after an import. Sdefault applies a saved default layout on load, and Sretsettingsave passes the
' current layout to dRInOutSetting. The two grids keep their selections in step through
' SelectionChanged handlers, which are guarded by S_SELECTION and by detaching and re-attaching
' the handlers.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO

Partial Friend Class Drdatareadwrite

    ''' <summary>
    ''' Form that opened this one. After a completed import, if its Name is "FRSelectBox", its
    ''' "dgvSelect" control is rebound to the rows just read. Every dRProgres and dRInOutSetting
    ''' dialog gets this form, not this property, as its owner.
    ''' </summary>
    Public Property CustomOwnerForm As Form = Nothing
    ''' <summary>
    ''' True means input mode and False means output mode. It chooses the open or save file dialog,
    ''' the read or write branch in Sretrun, the menu strip and form-control XML keys ("Input" or
    ''' "Output"), and the visibility of the input-only options such as checkBlankLine, buttonCheck
    ''' and buttonSkip.
    ''' </summary>
    Public Property CustomInOut As Boolean = False
    ''' <summary>
    ''' When True, Load adds five extra gridField rows (type codes 512, 511, 513, 515 and 514) and
    ''' shows the zero-pad combo. When False, Sdefault refuses a saved default whose field list
    ''' contains KuwakeNo or PrintNo. The value is also passed on to dRInOutSetting.
    ''' </summary>
    Public Property CustomKuwake As Boolean = False

    ' 読込・抽込専用
    ' マッチング項目一覧用
    Private S_MATCHFIELD As DataTable
    ''' <summary>
    ''' Match field name read from the saved default's InOutMatch column by Sdefault. Load reads it
    ''' after Sdefault to preselect comboMatchField; an empty value leaves checkMatch unchecked.
    ''' </summary>
    Private S_MATCHVAL As String = ""
    ''' <summary>
    ''' Set to True while code changes the selection of one grid, so the other grid's
    ''' SelectionChanged handler returns at once instead of echoing the change back.
    ''' </summary>
    Private S_SELECTION As Boolean = False

    ''' <summary>
    ''' Message definition read from the message XML. It is used where the text must be altered
    ''' first (the _NAME_ placeholder) or where the answer to MsgBox is needed directly.
    ''' </summary>
    Private SMsg As PD_XML_MSGBOX_TYPE = Nothing
    ''' <summary>
    ''' Writes the gridOutput layout to an Excel workbook through dRProgres ("ExcelOutput"). An
    ''' existing target is first confirmed and copied aside. Only a Complete result keeps the new
    ''' file; any other result restores the copy or deletes the partial file.
    ''' </summary>
    Private Function Sretsaveexcel() As Boolean
        Dim bRet As Boolean = Nothing

        Dim hTemp As Boolean = False
        Dim sFileName As String = textFileSet.Text
        If PF_FILEEXISTS(textFileSet.Text) = True Then
            ' 出力ファイル退避
            hTemp = True
            ' Answering No leaves before the backup is made, and the GoTo skips the restore block,
            ' so the existing file is not touched.
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FileUpdateCheck")) Then GoTo EndSub
            ' The existing file is copied to "___temp" in the work folder so a cancelled export
            ' can restore it. A copy error ends the export, as a cancel would then delete the file.
            Try
                ' File.Copy refuses to overwrite, so any leftover backup from an earlier run must
                ' be deleted first.
                If PF_FILEEXISTS(PD_SYSTEM_SETTING.sWorkFolder & "___temp") = True Then
                    System.IO.File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                End If
                System.IO.File.Copy(sFileName, PD_SYSTEM_SETTING.sWorkFolder & "___temp")
            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Text データ出力エラー")
                GoTo EndSub
            End Try
        End If

        ' The progress dialog reads all of its inputs from these properties. CustomSyori names the
        ' job it performs.
        Dim migrationForm As New dRProgres()
        migrationForm.CustomOwnerForm = Me
        migrationForm.CustomSyori = "ExcelOutput"
        migrationForm.CustomSetFileName = textFileSet.Text
        migrationForm.CustomSetSheetName = comboSheetName.Text
        ' Output sends only five columns; the input and check routines also send FLeng. Cell
        ' values must convert to Integer for OrderNo and FLine, or Rows.Add throws.
        migrationForm.CustomDatatable = New DataTable
        With migrationForm.CustomDatatable
            .Columns.Add("OrderNo", GetType(Integer))
            .Columns.Add("FDsp", GetType(String))
            .Columns.Add("FName", GetType(String))
            .Columns.Add("FType", GetType(String))
            .Columns.Add("FLine", GetType(Integer))
        End With

        With gridOutput
            ' Rows are copied in grid order, which is the column order of the written file.
            For I As Integer = 0 To .Rows.Count - 1
                With .Rows(I)
                    migrationForm.CustomDatatable.Rows.Add(.Cells("OrderNo").Value, .Cells("FDsp").Value, .Cells("FName").Value, .Cells("FType").Value, .Cells("FLine").Value)
                End With
            Next I
        End With

        ' The dialog's return value is not used; success or failure is read from CustomSet after
        ' it closes.
        Dim DResult = migrationForm.ShowDialog
        ' Only Complete continues to the success path. Stop_ and every other state take the
        ' restore path.
        Select Case migrationForm.CustomSet
            Case clsdRProgres.CustomSet.Complete
                ' 進捗表示が正常に終了した場合

            Case Else
                GoTo CancelBtn_Click
        End Select

        ' Once the export succeeds the backup is no longer needed. File.Delete does not throw if
        ' the file is already gone.
        File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("OutputComplete"))
        GoTo EndSub

CancelBtn_Click:
        ' The partial output must be deleted before File.Move, because Move fails when the
        ' destination exists. Without a backup, the file did not exist before the run, so deleting
        ' it undoes the run.
        If hTemp = True Then
            File.Delete(sFileName)
            File.Move(PD_SYSTEM_SETTING.sWorkFolder & "___temp", sFileName)
        Else
            File.Delete(sFileName)
        End If
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("OutputCancel"))

EndSub:
    End Function

    ''' <summary>
    ''' Writes gridOutput as a delimited text file through dRProgres ("TextOutput"). Separator,
    ''' quote, encoding and zero padding are taken from the combos. An existing target is moved
    ''' aside first and restored if the run does not complete. After a successful run it checks for
    ''' an error file that carries a timestamp.
    ''' </summary>
    Private Function Sretsavetext() As Boolean
        Dim bRet As Boolean = Nothing

        Dim hTemp As Boolean = False
        Dim sFileName As String = textFileSet.Text
        If PF_FILEEXISTS(sFileName) = True Then
            ' 出力ファイル退避
            hTemp = True
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FileUpdateCheck")) Then GoTo EndSub
            Try
                ' Unlike the Excel path, the original is moved rather than copied, so the target
                ' path is free before writing begins. Deleting first lets File.Move succeed when a
                ' stale backup exists.
                File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
                File.Move(sFileName, PD_SYSTEM_SETTING.sWorkFolder & "___temp")
            Catch ex As Exception
                MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Text データ出力エラー")
                GoTo EndSub
            End Try
        End If

        ' Defaults are comma, double quote, Shift_JIS and zero padding. Index 0 of each combo, and
        ' -1 (nothing selected), keep these values.
        Dim Toolsep As String = "," : Dim Toolstr As String = """" : Dim Encode1 As String = "Shift_JIS" : Dim Toolzero As Integer = 0
        ' ｾﾊﾟﾚｰﾀー分設定
        Select Case ComboKugiriMoji.SelectedIndex
            Case 1 : Toolsep = ";"
            ' Chr(9) is the tab character, so SelectedIndex 2 produces tab-separated output.
            Case 2 : Toolsep = Chr(9)
        End Select

        ' クォーテーション設定
        Select Case ComboQuotation.SelectedIndex
            Case 1 : Toolstr = "'"
            ' Index 2 sends an empty quote string, so fields are written without quotation marks.
            Case 2 : Toolstr = ""
        End Select

        Select Case ComboEncode.SelectedIndex
            ' These encoding names go to the progress form. Sretsettingsave stores "Shift-JIS"
            ' instead, a label that only Sdefault reads back to pick the combo index.
            Case 1 : Encode1 = "Unicode"
        End Select

        ' An empty combo leaves padding at 0. Integer.Parse throws on text that is not a whole
        ' number.
        If "" = ComboZeroPad.Text Then
        Else
            Toolzero = Integer.Parse(ComboZeroPad.Text)
        End If
        Dim migrationForm As New dRProgres()
        migrationForm.CustomOwnerForm = Me
        migrationForm.CustomSyori = "TextOutput"
        migrationForm.CustomHeaderCheck = checkHeader.Checked
        migrationForm.CustomSetFileName = textFileSet.Text
        migrationForm.CustomZeroPad = Toolzero
        migrationForm.CustomKugiriMoji = Toolsep
        migrationForm.CustomQuotation = Toolstr
        migrationForm.CustomEncode = Encode1
        migrationForm.CustomDatatable = New DataTable
        With migrationForm.CustomDatatable
            .Columns.Add("OrderNo", GetType(Integer))
            .Columns.Add("FDsp", GetType(String))
            .Columns.Add("FName", GetType(String))
            .Columns.Add("FType", GetType(String))
            .Columns.Add("FLine", GetType(Integer))
        End With

        With gridOutput
            For I As Integer = 0 To .Rows.Count - 1
                With .Rows(I)
                    migrationForm.CustomDatatable.Rows.Add(.Cells("OrderNo").Value, .Cells("FDsp").Value, .Cells("FName").Value, .Cells("FType").Value, .Cells("FLine").Value)
                End With
            Next I
        End With
        ' As in the Excel export, only CustomSet decides between keeping and restoring the file.
        Dim DResult = migrationForm.ShowDialog
        Select Case migrationForm.CustomSet
            Case clsdRProgres.CustomSet.Complete
                ' 進捗表示が正常に終了した場合

            Case Else
                GoTo CancelBtn_Click
        End Select

        ' The backup is discarded before the error-file check; the check does not affect the
        ' written output.
        File.Delete(PD_SYSTEM_SETTING.sWorkFolder & "___temp")
        ' The error file name puts "_Err" and a 14-digit timestamp before the last dot, so
        ' "out\data.csv" becomes "out\data_Err" + digits + ".csv". The "hh" part is the hour on a
        ' 12-hour clock. The path must contain a dot, otherwise Substring receives -1 and throws.
        Dim sFilenameErr As String = sFileName.Substring(0, sFileName.LastIndexOf("."c)) & "_Err" & Now.ToString("yyyyMMddhhmmss") & sFileName.Substring(sFileName.LastIndexOf("."c))
        ' When that file exists, the OutputError message is shown with _NAME_ replaced by its full
        ' path, instead of the completion message.
        If PF_FILEEXISTS(sFilenameErr) = True Then
            SMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("OutputError"))
            MsgBox(SMsg.sMSGTEXT.Replace("_NAME_", sFilenameErr), SMsg.sMSGSTYLE, SMsg.sMSGTITLE)
        Else
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("OutputComplete"))
        End If

        GoTo EndSub

CancelBtn_Click:
        ' The restore runs inside Try. If it fails, the error text is shown and the cancel message
        ' still follows.
        If hTemp = True Then
            Try
                File.Delete(sFileName)
                File.Move(PD_SYSTEM_SETTING.sWorkFolder & "___temp", sFileName)
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
        Else
            File.Delete(sFileName)
        End If
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("OutputCancel"))

EndSub:
    End Function

    ''' <summary>
    ''' Checks a text file against the layout through dRProgres ("TextCheck") without importing it.
    ''' It sends the same parse options and input flags as SRET_GETTEXT. It then shows
    ''' CheckComplete, nothing (on Stop_), or CheckCancel for any other state.
    ''' </summary>
    Private Sub Sretchecktext()
        Dim sFileName As String = textFileSet.Text
        If PF_FILEEXISTS(sFileName) = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"))
            ' ファイル選択を促すメッセージを返す
            Exit Sub
        End If

        ' Unlike output, the input and check paths also send FLeng, the field length from cell 5.
        Dim dtOutput As New DataTable
        With dtOutput
            .Columns.Add("OrderNo", GetType(Integer))
            .Columns.Add("FDsp", GetType(String))
            .Columns.Add("FName", GetType(String))
            .Columns.Add("FType", GetType(String))
            .Columns.Add("FLine", GetType(Integer))
            .Columns.Add("FLeng", GetType(Integer))
        End With

        With gridOutput
            For i As Integer = 0 To .Rows.Count - 1
                With .Rows(i)
                    dtOutput.Rows.Add(.Cells("OrderNo").Value, .Cells("FDsp").Value, .Cells("FName").Value, .Cells("FType").Value, .Cells("FLine").Value, .Cells("FLeng").Value)
                End With
            Next
        End With

        Dim Toolsep As String = "," : Dim Toolstr As String = """" : Dim Encode1 As String = "Shift_JIS"
        ' ｾﾊﾟﾚｰﾀー分設定
        Select Case ComboKugiriMoji.SelectedIndex
            Case 1 : Toolsep = ";"
            Case 2 : Toolsep = Chr(9)
        End Select

        ' クォーテーション設定
        Select Case ComboQuotation.SelectedIndex
            Case 1 : Toolstr = "'"
            Case 2 : Toolstr = ""
        End Select

        Select Case ComboEncode.SelectedIndex
            Case 1 : Encode1 = "Unicode"
        End Select

        Dim migrationForm As New dRProgres()
        migrationForm.CustomOwnerForm = Me
        migrationForm.CustomSyori = "TextCheck"
        migrationForm.CustomHeaderCheck = checkHeader.Checked
        migrationForm.CustomSetFileName = textFileSet.Text
        migrationForm.CustomKugiriMoji = Toolsep
        migrationForm.CustomQuotation = Toolstr
        migrationForm.CustomEncode = Encode1
        migrationForm.CustomDNoCheck = checkDNoAdd.Checked
        migrationForm.CustomFileDelete = checkFileDelete.Checked
        ' A copy is handed over so the local table can be disposed straight away; the dialog keeps
        ' its own instance.
        migrationForm.CustomDatatable = dtOutput.Copy
        migrationForm.CustomSpaceCut = CheckBoxSpaceCut.Checked
        migrationForm.CustomDigitCut = CheckBoxDigitCut.Checked
        migrationForm.CustomFieldCut = CheckBoxFieldCut.Checked
        ' SelectedValue is Nothing when nothing in S_MATCHFIELD is selected, and then
        ' CustomMatchField is left at whatever dRProgres defaults to.
        If comboMatchField.SelectedValue IsNot Nothing Then migrationForm.CustomMatchField = comboMatchField.SelectedValue.ToString
        dtOutput.Dispose()

        Dim DResult = migrationForm.ShowDialog
        Dim rDno As Integer = migrationForm.CustomDno
        Dim rWno As Integer = migrationForm.CustomWno
        Dim strWhere As String = ""
        Select Case migrationForm.CustomSet
            Case clsdRProgres.CustomSet.Complete
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("CheckComplete"))

            ' Stop_ ends silently. Every other non-Complete state shows the CheckCancel message.
            Case clsdRProgres.CustomSet.Stop_
                ' 処理をキャンセルした場合
                Exit Sub
            Case Else
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("CheckCancel"))
        End Select
    End Sub

    ''' <summary>
    ''' Imports a text file through dRProgres ("TextInput"). On completion, if the owner is
    ''' FRSelectBox, it reloads the newly added rows from the database into the owner's dgvSelect.
    ''' rWno and rDno are the first numbers returned by the dialog, and every row numbered at or
    ''' above them is fetched. The filter is also recorded in WSELECTSTRING, and detail lines may be
    ''' loaded.
    ''' </summary>
    Private Sub SRET_GETTEXT()
        Dim sFileName As String = textFileSet.Text

        If PF_FILEEXISTS(sFileName) = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"))
            ' ファイル選択を促すメッセージを返す
            Exit Sub
        End If

        Dim dtOutput As New DataTable
        With dtOutput
            .Columns.Add("OrderNo", GetType(Integer))
            .Columns.Add("FDsp", GetType(String))
            .Columns.Add("FName", GetType(String))
            .Columns.Add("FType", GetType(String))
            .Columns.Add("FLine", GetType(Integer))
            .Columns.Add("FLeng", GetType(Integer))
        End With

        With gridOutput
            For i As Integer = 0 To .Rows.Count - 1
                With .Rows(i)
                    dtOutput.Rows.Add(.Cells("OrderNo").Value, .Cells("FDsp").Value, .Cells("FName").Value, .Cells("FType").Value, .Cells("FLine").Value, .Cells("FLeng").Value)
                End With
            Next
        End With

        Dim Toolsep As String = "," : Dim Toolstr As String = """" : Dim Encode1 As String = "Shift_JIS"
        ' ｾﾊﾟﾚｰﾀー分設定
        Select Case ComboKugiriMoji.SelectedIndex
            Case 1 : Toolsep = ";"
            Case 2 : Toolsep = Chr(9)
        End Select

        ' クォーテーション設定
        Select Case ComboQuotation.SelectedIndex
            Case 1 : Toolstr = "'"
            Case 2 : Toolstr = ""
        End Select

        Select Case ComboEncode.SelectedIndex
            Case 1 : Encode1 = "Unicode"
        End Select

        Dim migrationForm As New dRProgres()
        migrationForm.CustomOwnerForm = Me
        migrationForm.CustomSyori = "TextInput"
        migrationForm.CustomHeaderCheck = checkHeader.Checked
        migrationForm.CustomSetFileName = textFileSet.Text
        migrationForm.CustomKugiriMoji = Toolsep
        migrationForm.CustomQuotation = Toolstr
        migrationForm.CustomEncode = Encode1
        migrationForm.CustomDNoCheck = checkDNoAdd.Checked
        migrationForm.CustomFileDelete = checkFileDelete.Checked
        migrationForm.CustomDatatable = dtOutput.Copy
        migrationForm.CustomSpaceCut = CheckBoxSpaceCut.Checked
        migrationForm.CustomDigitCut = CheckBoxDigitCut.Checked
        migrationForm.CustomFieldCut = CheckBoxFieldCut.Checked
        If comboMatchField.SelectedValue IsNot Nothing Then migrationForm.CustomMatchField = comboMatchField.SelectedValue.ToString
        dtOutput.Dispose()

        Dim DResult = migrationForm.ShowDialog
        Dim rDno As Integer = migrationForm.CustomDno
        Dim rWno As Integer = migrationForm.CustomWno
        Dim strWhere As String = ""

        ' The wait cursor covers the database reload and is reset on both exits: the Stop_ branch
        ' and the end of the method.
        Cursor = Cursors.WaitCursor

        Select Case migrationForm.CustomSet
            Case clsdRProgres.CustomSet.Complete
                ' Both shared connections are opened if needed, because menu MS0201 reads from the
                ' work connection and MS0401 from the data connection.
                If PD_connection_WORK.State <> ConnectionState.Open Then PD_connection_WORK.Open()
                If PD_connection_DATA.State <> ConnectionState.Open Then PD_connection_DATA.Open()
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("InputComplete"))
                If CustomOwnerForm.Name = "FRSelectBox" Then
                    Select Case PD_SYORI.sMenuRet
                        Case "MS0201"
                            If PD_connection_WORK.State <> ConnectionState.Open Then PD_connection_WORK.Open()
                            ' Example: if the dialog returns rWno 120, strWhere becomes "[W_No] >=
                            ' 120" and DWData is read from row 120 upward in W_No order.
                            strWhere = "[W_No] >= " & rWno
                            PD_SQLWORK = "Select * From DWData Where W_No >= " & rWno & " Order By W_No"
                            PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                        Case "MS0401"
                            ' MS0401 reads DMData on the data connection, keyed by D_No instead of
                            ' W_No.
                            strWhere = "[D_No] >= " & rDno
                            PD_SQLWORK = "Select * From DMData Where D_No >= " & rDno & " Order By D_No"
                            PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                    End Select
                    PD_DATATABLE_DATA = New DataTable
                    PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

                    ' The filter just used is stored as SELECT_STRING with SELECT_ID 1. Double
                    ' quotes delimit the text, giving for example Values(1,"[W_No] >= 120").
                    PD_SQLWORK = "INSERT INTO WSELECTSTRING (SELECT_ID,SELECT_STRING) "
                    PD_SQLWORK = PD_SQLWORK & "Values(1,""" & strWhere & """)"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)

                    ' 明細行データ検索
                    If PD_SYSTEM_SETTING.sLinesCheck = True Then
                        ' Detail rows are loaded only when both the sLinesCheck setting is on and
                        ' the WInportLines table exists.
                        If PF_TABLEEXISTS("WInportLines", 1, Nothing, False) = True Then
                            Select Case PD_SYORI.sMenuRet
                                Case "MS0201"
                                    strWhere = "[W_No] >= " & rWno
                                    PD_SQLWORK = "Select * From DWDataLines Where W_No >= " & rWno & " Order By W_No"
                                    PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                                Case "MS0401"
                                    strWhere = "[D_No] >= " & rDno
                                    PD_SQLWORK = "Select * From DMData Where D_No >= " & rDno & " Order By D_No"
                                    PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                            End Select
                            PD_DATATABLE_LINES = New DataTable
                            PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                        End If
                    End If

                    ' The owner's dgvSelect is found by control name and cast to CS_DATAGRIDVIEW,
                    ' then bound to the freshly filled table.
                    With CType(CustomOwnerForm.Controls("dgvSelect"), CS_DATAGRIDVIEW)
                        .DataSource = PD_DATATABLE_DATA

                        ' The PF_STRINGWIDTH argument grows with the digits of the row count: 57
                        ' rows gives 4, 640 gives 5 and 5000 gives 6. With 10000 or more rows the
                        ' current width is kept.
                        Select Case PD_DATATABLE_DATA.Rows.Count
                            Case Is < 100
                                .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 4)
                            Case Is < 1000
                                .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 5)
                            Case Is < 10000
                                .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 6)
                            Case Else
                        End Select
                    End With
                End If

            ' Exit Sub would skip the final cursor reset, so the cursor is restored here first.
            Case clsdRProgres.CustomSet.Stop_
                ' 処理をキャンセルした場合
                Cursor = Cursors.Default
                Exit Sub
            Case Else
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("InputCancel"))
        End Select

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Checks an Excel sheet against the layout through dRProgres ("ExcelCheck"). It sends the
    ''' sheet name in place of delimiter, quote and encoding settings, and reports the result the
    ''' same way as Sretchecktext.
    ''' </summary>
    Private Sub Sretcheckexcel()
        Dim sFileName As String = textFileSet.Text
        If PF_FILEEXISTS(sFileName) = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"))
            ' ファイル選択を促すメッセージを返す
            Exit Sub
        End If

        Dim dtOutput As New DataTable
        With dtOutput
            .Columns.Add("OrderNo", GetType(Integer))
            .Columns.Add("FDsp", GetType(String))
            .Columns.Add("FName", GetType(String))
            .Columns.Add("FType", GetType(String))
            .Columns.Add("FLine", GetType(Integer))
            .Columns.Add("FLeng", GetType(Integer))
        End With

        With gridOutput
            For i As Integer = 0 To .Rows.Count - 1
                With .Rows(i)
                    dtOutput.Rows.Add(.Cells("OrderNo").Value, .Cells("FDsp").Value, .Cells("FName").Value, .Cells("FType").Value, .Cells("FLine").Value, .Cells("FLeng").Value)
                End With
            Next
        End With

        Dim migrationForm As New dRProgres()
        migrationForm.CustomOwnerForm = Me
        migrationForm.CustomSyori = "ExcelCheck"
        migrationForm.CustomHeaderCheck = checkHeader.Checked
        migrationForm.CustomSetFileName = textFileSet.Text
        migrationForm.CustomSetSheetName = comboSheetName.Text
        migrationForm.CustomDNoCheck = checkDNoAdd.Checked
        migrationForm.CustomFileDelete = checkFileDelete.Checked
        migrationForm.CustomDatatable = dtOutput.Copy
        migrationForm.CustomSpaceCut = CheckBoxSpaceCut.Checked
        migrationForm.CustomDigitCut = CheckBoxDigitCut.Checked
        migrationForm.CustomFieldCut = CheckBoxFieldCut.Checked
        If comboMatchField.SelectedValue IsNot Nothing Then migrationForm.CustomMatchField = comboMatchField.SelectedValue.ToString
        dtOutput.Dispose()

        Dim DResult = migrationForm.ShowDialog
        Dim rDno As Integer = migrationForm.CustomDno
        Dim rWno As Integer = migrationForm.CustomWno
        Dim strWhere As String = ""

        Select Case migrationForm.CustomSet
            Case clsdRProgres.CustomSet.Complete
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("CheckComplete"))
            Case clsdRProgres.CustomSet.Stop_
                ' 処理をキャンセルした場合
                Exit Sub
            Case Else
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("CheckCancel"))
        End Select
    End Sub

    ''' <summary>
    ''' Imports an Excel sheet through dRProgres ("ExcelInput"). After completion, menu MS0101
    ''' offers to continue in FRReserve. Other menus show InputComplete and, for an FRSelectBox
    ''' owner, reload the new rows into dgvSelect as SRET_GETTEXT does. This path does not open the
    ''' connections or change the cursor itself.
    ''' </summary>
    Private Sub Sretgetexcel()
        Dim sFileName As String = textFileSet.Text
        If PF_FILEEXISTS(sFileName) = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"))
            ' ファイル選択を促すメッセージを返す
            Exit Sub
        End If

        Dim dtOutput As New DataTable
        With dtOutput
            .Columns.Add("OrderNo", GetType(Integer))
            .Columns.Add("FDsp", GetType(String))
            .Columns.Add("FName", GetType(String))
            .Columns.Add("FType", GetType(String))
            .Columns.Add("FLine", GetType(Integer))
            .Columns.Add("FLeng", GetType(Integer))
        End With
        ' Same six-column copy as the other input routines, written without With blocks.
        For i As Integer = 0 To gridOutput.Rows.Count - 1
            dtOutput.Rows.Add(gridOutput.Rows(i).Cells("OrderNo").Value, gridOutput.Rows(i).Cells("FDsp").Value, gridOutput.Rows(i).Cells("FName").Value, gridOutput.Rows(i).Cells("FType").Value, gridOutput.Rows(i).Cells("FLine").Value, gridOutput.Rows(i).Cells("FLeng").Value)
        Next

        Dim migrationForm As New dRProgres()
        migrationForm.CustomOwnerForm = Me
        migrationForm.CustomSyori = "ExcelInput"
        migrationForm.CustomHeaderCheck = checkHeader.Checked
        migrationForm.CustomSetFileName = textFileSet.Text
        migrationForm.CustomSetSheetName = comboSheetName.Text
        migrationForm.CustomDNoCheck = checkDNoAdd.Checked
        migrationForm.CustomFileDelete = checkFileDelete.Checked
        migrationForm.CustomDatatable = dtOutput.Copy
        migrationForm.CustomSpaceCut = CheckBoxSpaceCut.Checked
        migrationForm.CustomDigitCut = CheckBoxDigitCut.Checked
        migrationForm.CustomFieldCut = CheckBoxFieldCut.Checked
        If comboMatchField.SelectedValue IsNot Nothing Then migrationForm.CustomMatchField = comboMatchField.SelectedValue.ToString
        dtOutput.Dispose()

        Dim DResult = migrationForm.ShowDialog
        Dim rDno As Integer = migrationForm.CustomDno
        Dim rWno As Integer = migrationForm.CustomWno
        Dim strWhere As String = ""

        Select Case migrationForm.CustomSet
            Case clsdRProgres.CustomSet.Complete
                If PD_SYORI.sMenuRet = "MS0101" Then
                    ' On Yes the reserve form opens and both FRFind and this form close. On No
                    ' nothing more is shown.
                    If MsgBoxResult.Yes = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("InputReserve")) Then
                        ' FRReserve is shown before FRFind and this form are closed and disposed.
                        ' The Exit Sub is needed because nothing in this form may run after
                        ' Dispose.
                        Call FRReserve.Show()
                        Call FRFind.Close() : Call FRFind.Dispose()
                        Close() : Dispose()
                        Exit Sub
                    End If
                Else
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("InputComplete"))
                    If CustomOwnerForm.Name = "FRSelectBox" Then
                        Select Case PD_SYORI.sMenuRet
                            Case "MS0201"
                                strWhere = "[W_No] >= " & rWno
                                PD_SQLWORK = "Select * From DWData Where W_No >= " & rWno & " Order By W_No"
                                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                            Case "MS0401"
                                strWhere = "[D_No] >= " & rDno
                                PD_SQLWORK = "Select * From DMData Where D_No >= " & rDno & " Order By D_No"
                                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                        End Select
                        ' The new table replaces PD_DATATABLE_DATA, which is what dgvSelect is
                        ' bound to below.
                        PD_DATATABLE_DATA = New DataTable
                        PD_adapter_WORK.Fill(PD_DATATABLE_DATA)

                        PD_SQLWORK = "INSERT INTO WSELECTSTRING (SELECT_ID,SELECT_STRING) "
                        PD_SQLWORK = PD_SQLWORK & "Values(1,""" & strWhere & """)"
                        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)

                        ' 明細行データ検索
                        If PD_SYSTEM_SETTING.sLinesCheck = True Then
                            If PF_TABLEEXISTS("WInportLines", 1, Nothing, False) = True Then
                                Select Case PD_SYORI.sMenuRet
                                    Case "MS0201"
                                        strWhere = "[W_No] >= " & rWno
                                        PD_SQLWORK = "Select * From DWDataLines Where D_No >= " & rWno & " Order By W_No"
                                        PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                                    Case "MS0401"
                                        strWhere = "[D_No] >= " & rDno
                                        PD_SQLWORK = "Select * From DMData Where D_No >= " & rDno & " Order By D_No"
                                        PDADAPTER_LINES = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                                End Select
                                PD_DATATABLE_LINES = New DataTable
                                PDADAPTER_LINES.Fill(PD_DATATABLE_LINES)
                            End If
                        End If

                        With CType(CustomOwnerForm.Controls("dgvSelect"), CS_DATAGRIDVIEW)
                            .DataSource = PD_DATATABLE_DATA
                            If PD_DATATABLE_WORK IsNot Nothing Then

                                ' Here the width is chosen from the bound grid's row count, using
                                ' the same thresholds of 100, 1000 and 10000 as the text import.
                                Select Case .Rows.Count
                                    Case Is < 100
                                        .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 4)
                                    Case Is < 1000
                                        .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 5)
                                    Case Is < 10000
                                        .RowHeadersWidth = PF_STRINGWIDTH(.Font, "", 6)
                                    Case Else

                                End Select
                            End If
                        End With
                    End If
                End If

            Case clsdRProgres.CustomSet.Stop_
                ' 処理をキャンセルした場合
                Exit Sub
            Case Else
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("InputCancel"))
        End Select
    End Sub

    ''' <summary>
    ''' Applies the saved default layout for the current menu from SWInOut, whose row has
    ''' DefaultCheck = True, and its field list from SWInOutList. It fills the checkboxes, file
    ''' fields, combos and gridOutput. With no default it only sets the header and D_No checkboxes.
    ''' It must run before Load builds S_MATCHFIELD, because it sets S_MATCHVAL and checkMatch.
    ''' </summary>
    Private Sub Sdefault()
        PD_SQLWORK = "Select * From SWInOut Where MenuRet = '" & PD_SYORI.sMenuRet & "' And DefaultCheck = True"
        Dim oleAdapter As OleDbDataAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim dtDataTbl As DataTable = New DataTable
        oleAdapter.Fill(dtDataTbl)
        If Not PF_DATATABLE_FIELDCHECK("InOutMatch", dtDataTbl) Then
            dtDataTbl.Clear()
            dtDataTbl.Dispose()
            oleAdapter.Dispose()
            PD_SQLWORK = "Alter Table SWInOut Add Column InOutMatch NVARCHAR(50) NULL"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            PD_SQLWORK = "Select * From SWInOut Where MenuRet = '" & PD_SYORI.sMenuRet & "' And DefaultCheck = True"
            oleAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            dtDataTbl = New DataTable
            oleAdapter.Fill(dtDataTbl)
        End If
        If dtDataTbl.Rows.Count = 0 Then
            ' デフォルトに設定されていない場合
            dtDataTbl.Clear()
            dtDataTbl.Dispose()
            oleAdapter.Dispose()
            ' 日転登録削除の場合のみデフォルトでD_No追加を無効とする
            If PD_SYORI.sMenuRet = "MS6701" Then
                checkDNoAdd.Checked = False
            Else
                checkDNoAdd.Checked = True
            End If
            checkHeader.Checked = True
        Else
            ' デフォルトに設定されている場合
            Dim InOutNo As Integer = dtDataTbl.Rows(0)("InOutNo").ToString
            S_MATCHVAL = dtDataTbl.Rows(0)("InOutMatch").ToString
            If CustomKuwake = False Then
                ' A non-zero count means the saved field list uses KuwakeNo or PrintNo, which
                ' gridField holds only when CustomKuwake is True.
                PD_SQLWORK = "Select Count(*) From SWInOutList Where MenuRet = '" & PD_SYORI.sMenuRet & "' And InOutNo = " & InOutNo.ToString & " And (InOutName='KuwakeNo' Or InOutName='PrintNo')"
                If "0" <> PF_EXECUTESCALAR(PD_SQLWORK, 0, False) Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("NotKuwake"))
                    Exit Sub
                End If
            End If
            ' These Boolean columns are assigned directly, so a DBNull value would throw on
            ' conversion.
            checkHeader.Checked = dtDataTbl.Rows(0)("InOutHeader")
            checkDNoAdd.Checked = dtDataTbl.Rows(0)("InOutDNoAdd")
            checkFileDelete.Checked = dtDataTbl.Rows(0)("InOutFileDelete")
            checkBlankLine.Checked = dtDataTbl.Rows(0)("InOutBlankLine")
            ' In Visual Basic, comparing a string with Nothing is also true for "". A null
            ' InOutMatch, which ToString turns into "", therefore leaves checkMatch off.
            If S_MATCHVAL = Nothing Then
                checkMatch.Checked = False
            Else
                checkMatch.Checked = True
            End If
            CheckBoxSpaceCut.Checked = dtDataTbl.Rows(0)("InOutSpaceCut")
            CheckBoxDigitCut.Checked = dtDataTbl.Rows(0)("InOutDigitCut")
            CheckBoxFieldCut.Checked = dtDataTbl.Rows(0)("InOutFieldCut")
            textFileSet.Text = dtDataTbl.Rows(0)("InOutFile").ToString
            comboSheetName.Text = dtDataTbl.Rows(0)("InOutSheet").ToString
            ComboZeroPad.Text = dtDataTbl.Rows(0)("InoutPrintNoZeroPad").ToString
            ' Both handlers are detached so that setting the combos and refilling gridOutput does
            ' not start Sfiletype or selection syncing midway. Load calls Sfiletype afterwards.
            RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
            RemoveHandler ComboFileType.SelectedIndexChanged, AddressOf ComboFileType_SelectedIndexChanged
            ' Each stored text is mapped back to a combo index, and any unknown value gives -1,
            ' which Sfiletype later turns into index 0.
            Select Case dtDataTbl.Rows(0)("InoutFileType").ToString
                Case "Text"
                    CType(Me.Controls.Item("ComboFileType"), ComboBox).SelectedIndex = 0
                Case "Excel"
                    CType(Me.Controls.Item("ComboFileType"), ComboBox).SelectedIndex = 1
                Case Else
                    CType(Me.Controls.Item("ComboFileType"), ComboBox).SelectedIndex = -1
            End Select
            Select Case dtDataTbl.Rows(0)("InoutKugiriMoji").ToString
                Case ","
                    CType(Me.Controls.Item("ComboKugiriMoji"), ComboBox).SelectedIndex = 0
                Case ";"
                    CType(Me.Controls.Item("ComboKugiriMoji"), ComboBox).SelectedIndex = 1
                ' The separator is stored as the word "Tab", not the tab character;
                ' Sretsettingsave writes it that way.
                Case "Tab"
                    CType(Me.Controls.Item("ComboKugiriMoji"), ComboBox).SelectedIndex = 2
                Case Else
                    CType(Me.Controls.Item("ComboKugiriMoji"), ComboBox).SelectedIndex = -1
            End Select
            Select Case dtDataTbl.Rows(0)("InoutQuotation").ToString
                Case """"
                    CType(Me.Controls.Item("ComboQuotation"), ComboBox).SelectedIndex = 0
                Case "'"
                    CType(Me.Controls.Item("ComboQuotation"), ComboBox).SelectedIndex = 1
                ' "No quotation" is stored as the literal text "Nothing".
                Case "Nothing"
                    CType(Me.Controls.Item("ComboQuotation"), ComboBox).SelectedIndex = 2
                Case Else
                    CType(Me.Controls.Item("ComboQuotation"), ComboBox).SelectedIndex = -1
            End Select
            Select Case dtDataTbl.Rows(0)("InoutEncode").ToString
                ' Stored with a hyphen, as Sretsettingsave writes it, unlike the "Shift_JIS" name
                ' sent to dRProgres.
                Case "Shift-JIS"
                    CType(Me.Controls.Item("ComboEncode"), ComboBox).SelectedIndex = 0
                Case "Unicode"
                    CType(Me.Controls.Item("ComboEncode"), ComboBox).SelectedIndex = 1
                Case Else
                    CType(Me.Controls.Item("ComboEncode"), ComboBox).SelectedIndex = -1
            End Select
            PD_SQLWORK = "Select * From SWInOutList Where MenuRet = '" & PD_SYORI.sMenuRet & "' And InOutNo = " & InOutNo.ToString & " Order By InOutOrder"
            oleAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            dtDataTbl = New DataTable
            oleAdapter.Fill(dtDataTbl)
            ' 項目設定
            Dim RowsSet As Integer = 0
            If dtDataTbl.Rows.Count > 0 Then
                With gridOutput
                    ' gridの初期化
                    If .Rows.Count > 0 Then
                        For i = 0 To .Rows.Count - 1
                            .Rows.RemoveAt(0)
                        Next
                    End If
                    For I As Integer = 0 To dtDataTbl.Rows.Count - 1
                        .Rows.Add()
                        RowsSet = .Rows.Count - 1
                        ' OrderNo is renumbered 1, 2, 3… from grid position. The saved InOutOrder
                        ' only sets the query order.
                        .Rows(RowsSet).Cells(0).Value = .Rows.Count
                        .Rows(RowsSet).Cells(1).Value = dtDataTbl.Rows(I)("InOutDsp").ToString
                        .Rows(RowsSet).Cells(2).Value = dtDataTbl.Rows(I)("InOutName").ToString
                        .Rows(RowsSet).Cells(3).Value = dtDataTbl.Rows(I)("InOutType").ToString
                        .Rows(RowsSet).Cells(4).Value = dtDataTbl.Rows(I)("InOutLines").ToString
                        .Rows(RowsSet).Cells(5).Value = dtDataTbl.Rows(I)("InOutLeng").ToString

                        ' Saved Skip rows get the same grey first two cells that ButtonSkip_Click
                        ' gives new ones.
                        If "Skip" = dtDataTbl.Rows(I)("InOutName").ToString Then
                            .Rows(RowsSet).Cells(0).Style.BackColor = Color.LightGray
                            .Rows(RowsSet).Cells(1).Style.BackColor = Color.LightGray
                        End If

                    Next
                End With

            End If

            dtDataTbl.Clear()
            dtDataTbl.Dispose()
            oleAdapter.Dispose()
            ' Removing before adding keeps exactly one subscription, because RemoveHandler does
            ' nothing when the handler is not attached.
            RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
            AddHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
            RemoveHandler ComboFileType.SelectedIndexChanged, AddressOf ComboFileType_SelectedIndexChanged
            AddHandler ComboFileType.SelectedIndexChanged, AddressOf ComboFileType_SelectedIndexChanged
        End If
    End Sub

    ''' <summary>
    ''' Fits the form to the selected file type. Text shows the separator, quote and encoding
    ''' controls and switches the extension to csv or txt. Excel enables the sheet combo, forces the
    ''' header checkbox on and switches to xls. The sheet list is then refreshed unless the file box
    ''' is empty.
    ''' </summary>
    Private Sub Sfiletype()
        Dim ToolPath As String = textFileSet.Text
        Dim ToolExt As String = ""
        Dim ToolInt As Integer = InStrRev(ToolPath, ".")
        If ToolInt <> 0 Then
            ' InStrRev is 1-based and Substring is 0-based, so this takes the text after the dot:
            ' for "data.xls" the dot is at 5 and Substring(5) gives "xls".
            ToolExt = ToolPath.Substring(ToolInt)
        End If
        ' ToolPath keeps everything up to and including the last dot (a path without a dot gets
        ' one appended), so a new extension can be appended directly: "data.xls" becomes "data."
        ' and then "data.csv".
        ToolPath = If(ToolInt = 0, ToolPath & ".", Strings.Left(ToolPath, ToolInt))

        ' With no file type chosen, every format combo is reset to its first entry, so the later
        ' branches always see a valid index.
        If ComboFileType.SelectedIndex = -1 Then
            ComboFileType.SelectedIndex = 0
            ComboKugiriMoji.SelectedIndex = 0
            ComboQuotation.SelectedIndex = 0
            ComboEncode.SelectedIndex = 0
        End If

        If ComboFileType.SelectedIndex = 0 Then
            LabelKugiriMoji.Visible = True : ComboKugiriMoji.Visible = True
            LabelQuotation.Visible = True : ComboQuotation.Visible = True
            LabelEncode.Visible = True : ComboEncode.Visible = True
            comboSheetName.Enabled = False
            checkHeader.Enabled = True
            ' Zero padding only applies to writing, so it is hidden in input mode.
            If CustomInOut = True Then
                LabelZeroPad.Visible = False
                ComboZeroPad.Visible = False
            Else
                LabelZeroPad.Visible = True
                ComboZeroPad.Visible = True
            End If

            If ComboKugiriMoji.SelectedIndex = -1 Then
                ComboKugiriMoji.SelectedIndex = 0
                ComboQuotation.SelectedIndex = 0
                ComboEncode.SelectedIndex = 0
            End If
            If textFileSet.Text = "" Then Exit Sub
            ' The comparison is case-sensitive, so "data.CSV" is also renamed. Example: "data.xls"
            ' with the comma separator becomes "data.csv"; with any other separator it becomes
            ' "data.txt".
            If (ToolExt <> "csv") AndAlso (ToolExt <> "txt") Then
                If ComboKugiriMoji.SelectedIndex = 0 Then
                    textFileSet.Text = ToolPath & "csv"
                Else
                    textFileSet.Text = ToolPath & "txt"
                End If
            End If
        Else
            ' The Excel branch hides every text-only control, and the header is forced on and
            ' locked.
            LabelKugiriMoji.Visible = False : ComboKugiriMoji.Visible = False
            LabelQuotation.Visible = False : ComboQuotation.Visible = False
            LabelEncode.Visible = False : ComboEncode.Visible = False
            LabelZeroPad.Visible = False
            ComboZeroPad.Visible = False
            comboSheetName.Enabled = True
            checkHeader.Checked = True
            checkHeader.Enabled = False
            If textFileSet.Text = "" Then Exit Sub
            ' Only "xls" and "xlsx" are kept; any other extension is replaced with "xls".
            If (ToolExt <> "xls") AndAlso (ToolExt <> "xlsx") Then textFileSet.Text = ToolPath & "xls"
        End If
        Ssheetname()
    End Sub

    ''' <summary>
    ''' Refills comboSheetName when the file type is Excel. For an existing workbook it lists the
    ''' worksheet names read through the ACE OLE DB provider; otherwise it adds one placeholder
    ''' entry taken from the message XML.
    ''' </summary>
    Private Sub Ssheetname()
        Dim tablename As String = ""
        Dim dtMataData As System.Data.DataTable
        If ComboFileType.SelectedIndex = 1 Then
            If PF_FILEEXISTS(textFileSet.Text) = True Then
                ' The .xls connection string is built first and replaced for names ending in
                ' ".xlsx", a case-sensitive check of the last five characters.
                Dim Myconnection As New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & textFileSet.Text & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
                If ".xlsx" = Strings.Right(textFileSet.Text, 5) Then
                    ' 2007以降用
                    Myconnection = New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & textFileSet.Text & ";Extended Properties=""Excel 12.0 Xml;HDR=Yes""")
                End If
                Myconnection.Open()
                ' The restriction array keeps only schema rows whose TABLE_TYPE is "TABLE".
                dtMataData = Myconnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                comboSheetName.Items.Clear()
                For I As Integer = 0 To dtMataData.Rows.Count - 1
                    tablename = dtMataData.Rows(I)("TABLE_NAME").ToString
                    ' Worksheet names end with "$", or with a quote when the name is quoted; the
                    ' quotes are stripped, so "'My Sheet$'" becomes "My Sheet$". Other entries are
                    ' skipped.
                    If tablename.EndsWith("$") = True Or tablename.EndsWith("'") = True Then
                        comboSheetName.Items.Add(tablename.Replace("'", ""))
                    End If
                Next
                Myconnection.Close()
                ' Selecting index 0 throws when no sheet was found, and that exception is ignored,
                ' leaving the combo empty.
                Try
                    comboSheetName.SelectedIndex = 0
                Catch ex As Exception

                End Try

            Else
                comboSheetName.Items.Clear()
                comboSheetName.Items.Add(PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control" & PF_XMLSTRING_INDEX("Output"), "Item" & PF_XMLSTRING_INDEX("comboSheetName"), "ComboBoxList", "Item" & PF_XMLSTRING_INDEX("0")).InnerText)
                comboSheetName.SelectedIndex = 0
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Replaces gridOutput with one row for every gridField row, in gridField order. Each row gets
    ''' a field name built from the type code in gridField cell 4.
    ''' </summary>
    Private Sub buttonAllSet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonAllSet.Click
        Dim xType As Integer = 0 : Dim xRow As Integer = 0
        RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        ' gridの初期化
        If gridOutput.Rows.Count > 0 Then
            For i = 0 To gridOutput.Rows.Count - 1
                gridOutput.Rows.RemoveAt(0)
            Next
        End If
        For i As Integer = 0 To gridField.Rows.Count - 1
            ' The cell text is converted implicitly to Integer, so a non-numeric type code throws
            ' here.
            xType = gridField.Rows(i).Cells(4).Value.ToString()
            gridOutput.Rows.Add()
            xRow = gridOutput.Rows.Count - 1
            With gridOutput
                .Rows(xRow).Cells(0).Value = .Rows.Count
                .Rows(xRow).Cells(1).Value = gridField.Rows(i).Cells("F_Name").Value
                Select Case xType
                    Case 0 : .Rows(xRow).Cells(2).Value = "D_No"
                    Case 501 : .Rows(xRow).Cells(2).Value = "W_No"
                    Case 502 : .Rows(xRow).Cells(2).Value = "Update_Date"
                    Case 503 : .Rows(xRow).Cells(2).Value = "Update_Text"
                    Case 511 : .Rows(xRow).Cells(2).Value = "KuwakeNo"
                    Case 512 : .Rows(xRow).Cells(2).Value = "PrintNo"
                    Case 515 : .Rows(xRow).Cells(2).Value = "KuwakeKubun"
                    Case 514 : .Rows(xRow).Cells(2).Value = "YamatoCode"
                    Case 513 : .Rows(xRow).Cells(2).Value = "Kugiri"
                    ' Any other code becomes "F" plus at least three digits: 7 gives "F007" and
                    ' 123 gives "F123".
                    Case Else : .Rows(xRow).Cells(2).Value = "F" & Format(xType, "000")
                End Select
                .Rows(xRow).Cells(3).Value = gridField.Rows(i).Cells("F_Type").Value
                .Rows(xRow).Cells(4).Value = gridField.Rows(i).Cells("F_Dnp").Value
                .Rows(xRow).Cells(5).Value = gridField.Rows(i).Cells("F_Leng").Value
            End With
        Next
        ' Load always adds a gridField row with type code 0, so the full layout already contains
        ' D_No and the automatic D_No is turned off.
        checkDNoAdd.Checked = False
        RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        AddHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged

    End Sub

    ''' <summary>
    ''' Clears the layout, turns automatic D_No back on and clears the match field choice and its
    ''' list.
    ''' </summary>
    Private Sub buttonReset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonReset.Click
        RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        ' gridの初期化
        If gridOutput.Rows.Count > 0 Then
            For i = 0 To gridOutput.Rows.Count - 1
                gridOutput.Rows.RemoveAt(0)
            Next
        End If
        ' Setting Checked to True runs CheckDNoAdd_CheckedChanged, which finds no D_No row in the
        ' now empty grid.
        checkDNoAdd.Checked = True
        comboMatchField.Text = ""
        S_MATCHFIELD.Rows.Clear()
    End Sub

    ''' <summary>
    ''' The form is disposed as well as closed.
    ''' </summary>
    Private Sub buttonClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonClose.Click
        Close()
        Dispose()
    End Sub

    ''' <summary>
    ''' Lets the user pick the file with an open dialog (input) or a save dialog (output), then
    ''' refreshes the sheet list for Excel in the same way Ssheetname does.
    ''' </summary>
    Private Sub buttonFileSet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonFileSet.Click
        If CustomInOut = True Then
            Sretopenfile()
        Else
            Sretsavefile()
        End If

        If ComboFileType.SelectedIndex = 1 Then
            If PF_FILEEXISTS(textFileSet.Text) = True Then
                ' As in Ssheetname, the .xls settings are replaced by the Excel 12.0 Xml settings
                ' for names ending in ".xlsx".
                Dim Myconnection As New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & textFileSet.Text & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
                If ".xlsx" = Strings.Right(textFileSet.Text, 5) Then
                    ' 2007以降用
                    Myconnection = New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & textFileSet.Text & ";Extended Properties=""Excel 12.0 Xml;HDR=Yes""")
                End If
                Myconnection.Open()
                Dim dtMataData As System.Data.DataTable = Myconnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                comboSheetName.Items.Clear()
                Dim tablename As String = ""
                For I As Integer = 0 To dtMataData.Rows.Count - 1
                    tablename = dtMataData.Rows(I)("TABLE_NAME").ToString
                    If tablename.EndsWith("$") = True Or tablename.EndsWith("'") = True Then
                        comboSheetName.Items.Add(tablename.Replace("'", ""))
                    End If
                Next
                Myconnection.Close()
                Try
                    ' An empty sheet list makes this throw; the exception is ignored.
                    comboSheetName.SelectedIndex = 0
                Catch ex As Exception

                End Try
            Else
                comboSheetName.Items.Clear()
                comboSheetName.Items.Add(PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control" & PF_XMLSTRING_INDEX("Output"), "Item" & PF_XMLSTRING_INDEX("comboSheetName"), "ComboBoxList", "Item" & PF_XMLSTRING_INDEX("0")).InnerText)
                comboSheetName.SelectedIndex = 0
            End If
        Else
        End If

    End Sub

    ''' <summary>
    ''' Shows a save dialog whose filter follows the file type and separator: csv or txt for
    ''' comma-separated text, txt for other separators, xls or xlsx for Excel. A cancelled dialog
    ''' leaves the path unchanged.
    ''' </summary>
    Private Sub Sretsavefile()
        Dim Toolstr As String = ""
        Select Case ComboFileType.SelectedIndex
            Case 0
                If ComboKugiriMoji.SelectedIndex = 0 Then
                    Toolstr = "ﾃｷｽﾄFile(*.csv)|*.csv|" & "ﾃｷｽﾄFile(*.txt)|*.txt"
                Else
                    Toolstr = "ﾃｷｽﾄFile(*.txt)|*.txt"
                End If
            Case 1
                Toolstr = "ExcelFile(*.xls)|*.xls|" & "ExcelFile(*.xlsx)|*.xlsx"
        End Select

        Dim dr As New SaveFileDialog()
        dr.FileName = textFileSet.Text
        dr.Filter = Toolstr
        ' No overwrite prompt is shown here; the overwrite question is the one asked in
        ' Sretsavetext and Sretsaveexcel.
        dr.OverwritePrompt = False
        If dr.ShowDialog(Me) = DialogResult.OK Then
            textFileSet.Text = dr.FileName
        Else
        End If
    End Sub

    ''' <summary>
    ''' Open-dialog counterpart of Sretsavefile, with each type's extensions joined into a single
    ''' filter entry.
    ''' </summary>
    Private Sub Sretopenfile()
        Dim Toolstr As String = ""
        Select Case ComboFileType.SelectedIndex
            Case 0
                If ComboKugiriMoji.SelectedIndex = 0 Then
                    Toolstr = "ﾃｷｽﾄFile(*.csv;*.txt)|*.csv;*.txt"
                Else
                    Toolstr = "ﾃｷｽﾄFile(*.txt)|*.txt"
                End If
            Case 1
                Toolstr = "ExcelFile(*.xls/*.xlsx)|*.xls;*.xlsx"
        End Select

        Dim dr As New OpenFileDialog()
        dr.FileName = textFileSet.Text
        dr.Filter = Toolstr
        If dr.ShowDialog(Me) = DialogResult.OK Then
            textFileSet.Text = dr.FileName
        Else
        End If
    End Sub

    ''' <summary>
    ''' Passes the current layout and options to dRInOutSetting and waits for it. The grid and combo
    ''' handlers are detached while the dialog is open. Afterwards it rebuilds the match list,
    ''' updates sReadDef, runs Sfiletype and Ssheetname again and re-attaches the handlers.
    ''' </summary>
    Private Sub Sretsettingsave()
        If checkMatch.Checked = True AndAlso comboMatchField.Text = "" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("MatchFieldNothing"))
            ' マッチング項目設定がされていない場合
            Exit Sub
        End If
        Dim Toolsep As String = ","
        Dim Toolstr As String = Chr(34)
        Dim ToolEncode As String = "Shift_JIS"
        ' Padding is sent as text, "0" unless the combo has a value.
        Dim ToolZero As String = "0"
        Dim ToolFileType As String = ""
        Dim ToolQuotation As String = ""

        If "" = ComboZeroPad.Text Then
        Else
            ToolZero = ComboZeroPad.Text
        End If
        ' With no file type selected, ToolFileType stays "", which Sdefault later maps to index
        ' -1.
        Select Case ComboFileType.SelectedIndex
            Case 0
                ToolFileType = "Text"
            Case 1
                ToolFileType = "Excel"
        End Select

        Select Case ComboKugiriMoji.SelectedIndex
            Case 1 : Toolsep = ";"
            Case 2 : Toolsep = "Tab"
            Case Else : Toolsep = ","
        End Select

        Select Case ComboQuotation.SelectedIndex
            ' With no quote selected, ToolQuotation stays "", which Sdefault maps to -1 when the
            ' setting is loaded back.
            Case 0 : ToolQuotation = Chr(34)
            Case 1 : ToolQuotation = "'"
            Case 2 : ToolQuotation = "Nothing"
        End Select

        Select Case ComboEncode.SelectedIndex
            Case 1 : ToolEncode = "Unicode"
            Case Else : ToolEncode = "Shift-JIS"
        End Select

        Dim migrationForm As New dRInOutSetting()
        migrationForm.CustomOwnerForm = Me
        migrationForm.CustomFileName = textFileSet.Text
        migrationForm.CustomSheetName = comboSheetName.Text
        migrationForm.FormBorderStyle = FormBorderStyle.Sizable
        migrationForm.CustomHeader = checkHeader.Checked
        migrationForm.CustomDNoAdd = checkDNoAdd.Checked
        migrationForm.CustomFileDelete = checkFileDelete.Checked
        migrationForm.CustomBlankLine = checkBlankLine.Checked
        migrationForm.CustomSpaceCut = CheckBoxSpaceCut.Checked
        migrationForm.CustomDigitCut = CheckBoxDigitCut.Checked
        migrationForm.CustomFieldCut = CheckBoxFieldCut.Checked
        migrationForm.CustomPrintNoZeroPad = ToolZero
        migrationForm.CustomFileType = ToolFileType
        migrationForm.CustomKugiriMoji = Toolsep
        migrationForm.CustomQuotation = ToolQuotation
        migrationForm.CustomEncode = ToolEncode
        If comboMatchField.SelectedValue IsNot Nothing Then migrationForm.CustomMatchField = comboMatchField.SelectedValue.ToString

        Dim ToolDataTbl As New DataTable
        With ToolDataTbl
            .Columns.Add("InOutOrder", GetType(Integer))
            .Columns.Add("InOutDsp", GetType(String))
            .Columns.Add("InOutName", GetType(String))
            .Columns.Add("InOutType", GetType(String))
            .Columns.Add("InOutLines", GetType(Integer))
            .Columns.Add("InOutLeng", GetType(Integer))
        End With

        With gridOutput
            Dim Tfline As String = ""
            For I As Integer = 0 To .Rows.Count - 1
                With .Rows(I)
                    ' An empty line number is saved as "0" and converted into the Integer column.
                    ' Value.ToString throws if the cell holds Nothing.
                    If "" = .Cells("FLine").Value.ToString Then
                        Tfline = "0"
                    Else
                        Tfline = .Cells("FLine").Value.ToString
                    End If
                    ToolDataTbl.Rows.Add(.Cells("OrderNo").Value, .Cells("FDsp").Value, .Cells("FName").Value, .Cells("FType").Value, Tfline, .Cells("FLeng").Value)
                End With
            Next I
        End With

        ' The dialog gets its own copy, so the local table can be cleared and disposed.
        migrationForm.CustomDataTbl = ToolDataTbl.Copy
        migrationForm.CustomKuwake = CustomKuwake
        ToolDataTbl.Clear()
        ToolDataTbl.Dispose()
        ' All three handlers are detached for the duration of the modal dialog and re-attached at
        ' the end of this method.
        RemoveHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
        RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        RemoveHandler ComboFileType.SelectedIndexChanged, AddressOf ComboFileType_SelectedIndexChanged
        migrationForm.ShowDialog()

        ' The match list is rebuilt from the grid and then set to the value the dialog returns in
        ' CustomMatchField.
        If checkMatch.Checked = True Then
            S_MATCHFIELD.Rows.Clear()

            Dim tRow As DataRow = S_MATCHFIELD.NewRow
            tRow("DspName") = ""
            tRow("FieldName") = ""
            S_MATCHFIELD.Rows.Add(tRow)

            With gridOutput
                If .Rows.Count > 0 Then
                    For I = 0 To .Rows.Count - 1
                        With .Rows(I)
                            If "0" = .Cells(4).Value.ToString Then
                                tRow = S_MATCHFIELD.NewRow
                                tRow("DspName") = .Cells(1).FormattedValue.ToString
                                tRow("FieldName") = .Cells(2).FormattedValue.ToString
                                S_MATCHFIELD.Rows.Add(tRow)
                            End If
                        End With
                    Next
                End If
            End With
            comboMatchField.SelectedValue = migrationForm.CustomMatchField
        End If
        If PF_TABLEEXISTS("SWInOut", 0, Nothing, False) = True Then
            ' sReadDef records whether any default layout exists for menu MS0101; the scalar
            ' result is compared as the string "0".
            If "0" <> PF_EXECUTESCALAR("Select Count(ID) As cc From SWInOut Where DefaultCheck=True And MenuRet='MS0101'", 0, False) Then
                PD_SYSTEM_SETTING.sReadDef = True
            Else
                PD_SYSTEM_SETTING.sReadDef = False
            End If
        End If

        ' Sfiletype runs with its combo handler detached. Ssheetname is called again because
        ' Sfiletype returns before reaching it when the file box is empty.
        Sfiletype()
        Ssheetname()
        AddHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
        AddHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        AddHandler ComboFileType.SelectedIndexChanged, AddressOf ComboFileType_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Each time the form becomes enabled, the menu strip is rebuilt from the XML, and every
    ''' top-level and drop-down item is wired to FncMenu_Click.
    ''' </summary>
    Private Sub DrDataReadWriteTest_EnabledChanged(sender As Object, e As EventArgs) Handles Me.EnabledChanged
        If Not Me.Enabled Then Exit Sub
        Dim toolstring As String
        If CustomInOut = False Then
            toolstring = "Output"
        Else
            toolstring = "Input"
        End If
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, toolstring, fncMenu, False)
        With fncMenu
            For i = 0 To .Items.Count - 1
                AddHandler .Items(i).Click, AddressOf FncMenu_Click
                For ii = 0 To CType(.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf FncMenu_Click
                Next
            Next
        End With
    End Sub

    Private Sub DrDataInOut_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If CustomOwnerForm Is Nothing Then
        Else
        End If

    End Sub

    ''' <summary>
    ''' Builds the form for the current menu and mode. It sets the title, menu strip and control
    ''' texts from the XML, then fills gridField with fixed rows plus one row per mask field. It
    ''' sets control visibility, applies the saved default, builds the match list, then adjusts for
    ''' the file type and attaches the grid handlers.
    ''' </summary>
    Private Sub FrmDataMent_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Name is the key for every XML lookup below and in the rest of the form, so it must be
        ' set before them.
        Name = "dRDataReadWrite"
        LabelZeroPad.Visible = False : ComboZeroPad.Visible = False
        Dim toolStartXml As String = ""
        ' The title key depends on the menu code, on the mode for MS0201 and MS0401, and on
        ' sSyskbn 2 for MS0201. Any other menu code leaves the key empty.
        Select Case PD_SYORI.sMenuRet
            Case "MS0101" : toolStartXml = "SearchInput"
            Case "MS0201"
                If CustomInOut = False Then
                    If PD_SYSTEM_SETTING.sSyskbn = 2 Then
                        toolStartXml = "DMSelectOutput"
                    Else
                        toolStartXml = "SelectOutput"
                    End If
                Else
                    If PD_SYSTEM_SETTING.sSyskbn = 2 Then
                        toolStartXml = "DMSelectInput"
                    Else
                        toolStartXml = "SelectInput"
                    End If
                End If
            Case "MS0301" : toolStartXml = "HistoryOutput"
            Case "MS0401"
                If CustomInOut = False Then
                    toolStartXml = "MasterOutput"
                Else
                    toolStartXml = "MasterInput"
                End If

            Case "MS6701" : toolStartXml = "AltertInput"
            Case "MS0601" : toolStartXml = "ListInput"
        End Select
        Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX(toolStartXml)).InnerText
        Font = PD_FONT_POPUP
        fncMenu.Font = PD_FONT_MENUSTRIP

        ' The same variable is reused as the "Output" or "Input" key for the menu strip, the
        ' control texts and the Skip button test.
        If CustomInOut = False Then
            toolStartXml = "Output"
        Else
            toolStartXml = "Input"
        End If
        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, toolStartXml, fncMenu, False)
        With fncMenu
            For i = 0 To .Items.Count - 1
                AddHandler .Items(i).Click, AddressOf FncMenu_Click
                For ii = 0 To CType(.Items(i), ToolStripMenuItem).DropDownItems.Count - 1
                    AddHandler CType(.Items(i), ToolStripMenuItem).DropDownItems(ii).Click, AddressOf FncMenu_Click
                Next
            Next
        End With

        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, toolStartXml) = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
        End If
        ' Skip placeholder rows are offered only in input mode.
        If toolStartXml = "Output" Then
            buttonSkip.Visible = False
        Else
            buttonSkip.Visible = True
        End If

        Dim iRowsSet As Integer = 0

        ' Each gridField row holds, by cell: number, display name, type text, line index (0 for
        ' single fields), type code and length. Cells 3 and 4 are what the selection sync and
        ' field-name mapping compare.
        With gridField
            ' The five fixed rows use type codes 512, 511, 513, 515 and 514, with lengths 8, 6, 5,
            ' 6 and 7.
            If CustomKuwake = True Then
                .Rows.Add()
                iRowsSet = .Rows.Count - 1
                .Rows(iRowsSet).Cells(0).Value = 0
                .Rows(iRowsSet).Cells(1).Value = "印刷順番"
                .Rows(iRowsSet).Cells(2).Value = "数値"
                .Rows(iRowsSet).Cells(3).Value = 0
                .Rows(iRowsSet).Cells(4).Value = 512
                .Rows(iRowsSet).Cells(5).Value = 8
                '

                .Rows.Add()
                iRowsSet = .Rows.Count - 1
                .Rows(iRowsSet).Cells(0).Value = 0
                .Rows(iRowsSet).Cells(1).Value = "区分番号"
                .Rows(iRowsSet).Cells(2).Value = "数値"
                .Rows(iRowsSet).Cells(3).Value = 0
                .Rows(iRowsSet).Cells(4).Value = 511
                .Rows(iRowsSet).Cells(5).Value = 6
                '
                .Rows.Add()
                iRowsSet = .Rows.Count - 1
                .Rows(iRowsSet).Cells(0).Value = 0
                .Rows(iRowsSet).Cells(1).Value = "区分区切"
                .Rows(iRowsSet).Cells(2).Value = "文字列"
                .Rows(iRowsSet).Cells(3).Value = 0
                .Rows(iRowsSet).Cells(4).Value = 513
                .Rows(iRowsSet).Cells(5).Value = 5
                '
                .Rows.Add()
                iRowsSet = .Rows.Count - 1
                .Rows(iRowsSet).Cells(0).Value = 0
                .Rows(iRowsSet).Cells(1).Value = "区分分類"
                .Rows(iRowsSet).Cells(2).Value = "文字列"
                .Rows(iRowsSet).Cells(3).Value = 0
                .Rows(iRowsSet).Cells(4).Value = 515
                .Rows(iRowsSet).Cells(5).Value = 6

                '
                .Rows.Add()
                iRowsSet = .Rows.Count - 1
                .Rows(iRowsSet).Cells(0).Value = 0
                .Rows(iRowsSet).Cells(1).Value = "着店/仕分CD"
                .Rows(iRowsSet).Cells(2).Value = "文字列"
                .Rows(iRowsSet).Cells(3).Value = 0
                .Rows(iRowsSet).Cells(4).Value = 514
                .Rows(iRowsSet).Cells(5).Value = 7
            ElseIf PD_SYORI.sMenuRet = "MS6701" Then
                .Rows.Add()
                iRowsSet = .Rows.Count - 1
                .Rows(iRowsSet).Cells(0).Value = 0
                .Rows(iRowsSet).Cells(1).Value = "指定更新日"
                .Rows(iRowsSet).Cells(2).Value = "日付"
                .Rows(iRowsSet).Cells(3).Value = 0
                .Rows(iRowsSet).Cells(4).Value = 502
                .Rows(iRowsSet).Cells(5).Value = 10
                '
                .Rows.Add()
                iRowsSet = .Rows.Count - 1
                .Rows(iRowsSet).Cells(0).Value = 0
                .Rows(iRowsSet).Cells(1).Value = "更新メモ"
                .Rows(iRowsSet).Cells(2).Value = "文字列"
                .Rows(iRowsSet).Cells(3).Value = 0
                .Rows(iRowsSet).Cells(4).Value = 503
                .Rows(iRowsSet).Cells(5).Value = 100
            End If
            ' This type-0 row is always added and becomes the D_No column when chosen.
            .Rows.Add()
            iRowsSet = .Rows.Count - 1
            .Rows(iRowsSet).Cells(0).Value = 0
            .Rows(iRowsSet).Cells(1).Value = "登録番号"
            .Rows(iRowsSet).Cells(2).Value = "数値"
            .Rows(iRowsSet).Cells(3).Value = 0
            .Rows(iRowsSet).Cells(4).Value = 0
            .Rows(iRowsSet).Cells(5).Value = 8

            ' A mask field flagged F_Dnp is repeated once per line, 1 to sLinesCount, with the
            ' line number in full-width form. With sLinesCount 3, a field named Item gives
            ' "Item（１）" to "Item（３）", with line index 1 to 3 in cell 3. Other fields get one row
            ' with line index 0.
            For I As Integer = 0 To PD_DATATABLE_MASKALL.Rows.Count - 1
                If CBool(PD_DATATABLE_MASKALL.Rows(I)("F_Dnp")) Then
                    For ii As Integer = 1 To PD_SYSTEM_SETTING.sLinesCount
                        .Rows.Add()
                        iRowsSet = .Rows.Count - 1
                        .Rows(iRowsSet).Cells(0).Value = PD_DATATABLE_MASKALL.Rows(I)("F_No").ToString
                        .Rows(iRowsSet).Cells(1).Value = PD_DATATABLE_MASKALL.Rows(I)("F_Name").ToString & "（" & StrConv(ii, vbWide) & "）"
                        .Rows(iRowsSet).Cells(2).Value = PD_DATATABLE_MASKALL.Rows(I)("F_Type").ToString
                        .Rows(iRowsSet).Cells(3).Value = ii
                        .Rows(iRowsSet).Cells(4).Value = PD_DATATABLE_MASKALL.Rows(I)("F_No").ToString
                        .Rows(iRowsSet).Cells(5).Value = PD_DATATABLE_MASKALL.Rows(I)("F_Leng").ToString
                    Next
                Else
                    .Rows.Add()
                    iRowsSet = .Rows.Count - 1
                    .Rows(iRowsSet).Cells(0).Value = PD_DATATABLE_MASKALL.Rows(I)("F_No").ToString
                    .Rows(iRowsSet).Cells(1).Value = PD_DATATABLE_MASKALL.Rows(I)("F_Name").ToString
                    .Rows(iRowsSet).Cells(2).Value = PD_DATATABLE_MASKALL.Rows(I)("F_Type").ToString
                    .Rows(iRowsSet).Cells(3).Value = 0
                    .Rows(iRowsSet).Cells(4).Value = PD_DATATABLE_MASKALL.Rows(I)("F_No").ToString
                    .Rows(iRowsSet).Cells(5).Value = PD_DATATABLE_MASKALL.Rows(I)("F_Leng").ToString
                End If
            Next
            ' The W_No row (code 501) is added only in output mode and for menus other than
            ' MS0401. Its number is one past the mask field count.
            If PD_SYORI.sMenuRet <> "MS0401" Then
                If CustomInOut = False Then
                    .Rows.Add()
                    iRowsSet = .Rows.Count - 1
                    .Rows(iRowsSet).Cells(0).Value = PD_DATATABLE_MASKALL.Rows.Count + 1
                    .Rows(iRowsSet).Cells(1).Value = "作業連番"
                    .Rows(iRowsSet).Cells(2).Value = "数値"
                    .Rows(iRowsSet).Cells(3).Value = 0
                    .Rows(iRowsSet).Cells(4).Value = 501
                    .Rows(iRowsSet).Cells(5).Value = 8
                End If
            End If
        End With

        ClientSize = New Size(checkHeader.Right + 20, textHint.Bottom + 20)
        ' The second size assignment is the one that takes effect.
        ClientSize = New Size(ComboFileType.Right + 20, buttonClose.Bottom + 20)

        Dim blnButtonSave As Boolean = False
        ' Each menu decides which input options are shown. For MS0201, MS0101, MS0401 and MS0601
        ' their visibility follows CustomInOut; MS6701 locks automatic D_No off.
        Select Case PD_SYORI.sMenuRet
            Case "MS0201", "MS0101"
                checkDNoAdd.Visible = CustomInOut
                checkFileDelete.Visible = CustomInOut
                checkMatch.Visible = CustomInOut
                comboMatchField.Visible = CustomInOut
                CheckBoxSpaceCut.Visible = CustomInOut
                CheckBoxDigitCut.Visible = CustomInOut
                CheckBoxFieldCut.Visible = CustomInOut
                buttonSave.Visible = True
            Case "MS0301"
                checkDNoAdd.Visible = False
                checkFileDelete.Visible = False
                buttonSave.Visible = True : blnButtonSave = True
                checkMatch.Visible = False
                comboMatchField.Visible = False
                CheckBoxSpaceCut.Visible = False
                CheckBoxDigitCut.Visible = False
            Case "MS0401"
                checkDNoAdd.Visible = CustomInOut
                checkFileDelete.Visible = CustomInOut
                checkMatch.Visible = CustomInOut
                comboMatchField.Visible = CustomInOut
                CheckBoxSpaceCut.Visible = CustomInOut
                CheckBoxDigitCut.Visible = CustomInOut
                CheckBoxFieldCut.Visible = CustomInOut
                buttonSave.Visible = True
            Case "MS6701" : checkDNoAdd.Checked = False : checkDNoAdd.Enabled = False
            Case "MS0601"
                checkDNoAdd.Visible = CustomInOut
                checkFileDelete.Visible = CustomInOut
                checkMatch.Visible = CustomInOut
                comboMatchField.Visible = CustomInOut
                buttonSave.Visible = True
        End Select
        checkBlankLine.Visible = CustomInOut
        buttonCheck.Visible = CustomInOut

        ' Must run here: the block below reads the checkMatch and S_MATCHVAL values that Sdefault
        ' sets.
        Sdefault()
        If CustomKuwake = True Then
            LabelZeroPad.Visible = True
            ComboZeroPad.Visible = True
        End If

        ' マッチング項目をデータグリッドビューから取得してnoに関連する項目名をコンボボックスにセット
        S_MATCHFIELD = New DataTable
        ' The match list contains one blank row and, when matching is on, the layout rows with
        ' line index 0. When matching is off the combo is disabled and the list stays empty.
        S_MATCHFIELD.Columns.Add("DspName", System.Type.GetType("System.String"))
        S_MATCHFIELD.Columns.Add("FieldName", System.Type.GetType("System.String"))
        If checkMatch.Checked = True Then
            Dim tRow As DataRow = S_MATCHFIELD.NewRow
            tRow("DspName") = ""
            tRow("FieldName") = ""
            S_MATCHFIELD.Rows.Add(tRow)
            With gridOutput
                If .Rows.Count > 0 Then
                    For I = 0 To .Rows.Count - 1
                        With .Rows(I)
                            If "0" = .Cells(4).Value.ToString Then
                                tRow = S_MATCHFIELD.NewRow
                                tRow("DspName") = .Cells(1).FormattedValue.ToString
                                tRow("FieldName") = .Cells(2).FormattedValue.ToString
                                S_MATCHFIELD.Rows.Add(tRow)
                            End If
                        End With
                    Next
                End If
            End With
        Else
            comboMatchField.Enabled = False
        End If

        ' DisplayMember and ValueMember are set before DataSource, so that binding uses them.
        ' SelectedValue then selects the saved match field when it is in the list.
        With comboMatchField
            .DisplayMember = "DspName"
            .ValueMember = "FieldName"
            .DataSource = S_MATCHFIELD
            .SelectedValue = S_MATCHVAL
        End With

        ' Sfiletype is called directly because Sdefault set the combos with the ComboFileType
        ' handler detached.
        Sfiletype()
        Ssheetname()
        RemoveHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
        AddHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
        RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        AddHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged

    End Sub

    ''' <summary>
    ''' Menu items carry their action name in Tag, and it is passed to Sfunctionret. A menu item
    ''' with no Tag throws on ToString.
    ''' </summary>
    Public Sub FncMenu_Click(ByVal Sender As Object, ByVal e As EventArgs)
        Dim strRetSyori As String
        strRetSyori = CType(Sender, ToolStripMenuItem).Tag.ToString
        Sfunctionret(strRetSyori)
    End Sub

    Private Sub Sfunctionret(Optional strRetSyori As String = Nothing)
        ' Any runtime error in the chosen action ends here and its description is shown.
        On Error GoTo Err_Renamed
        ' Unknown tags fall through and do nothing.
        Select Case strRetSyori
            Case "Check" : Sretcheck()
            Case "Run" : Sretrun()
            Case "Save" : Sretsettingsave()
            Case "Close" : Close() : Dispose()
            Case Else
        End Select

        Exit Sub
Err_Renamed:
        MsgBox(Err.Description)
    End Sub

    Private Sub ButtonRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonRun.Click
        Sretrun()
    End Sub

    ''' <summary>
    ''' Validates the input setup, asks for confirmation, then checks the file through Sretchecktext
    ''' or Sretcheckexcel. It needs a file name, at least one layout row and, when matching is on, a
    ''' chosen match field. For MS6701 without matching it also needs a D_No row.
    ''' </summary>
    Private Sub Sretcheck()
        ' ファイルの設定
        If textFileSet.Text = "" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"))
            Exit Sub
        End If

        ' 移送項目の設定有無
        If gridOutput.Rows.Count = 0 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FieldSetNothing"))
            Exit Sub
        End If
        ' マッチング項目設定の確認
        If checkMatch.Checked = True AndAlso comboMatchField.Text = "" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("MatchFieldNothing"))
            Exit Sub
        End If
        ' D_Noの設定の確認
        Dim DNoAdd As Boolean = True
        ' DNoAdd is reused here as "no D_No row found"; finding one clears it and stops the
        ' search.
        If PD_SYORI.sMenuRet = "MS6701" Then
            If checkMatch.Checked = False Then
                For I As Integer = 0 To gridOutput.Rows.Count - 1
                    If gridOutput.Rows(I).Cells(2).Value.ToString = "D_No" Then
                        DNoAdd = False
                        Exit For
                    End If
                Next
                If DNoAdd = True Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("AlterInputErr"))
                    Exit Sub
                End If
            End If
        End If
        Dim TFileType As Integer = 0

        ' D_Noの設定
        If CustomInOut = True Then
            If PD_SYORI.sMenuRet = "MS0401" Then
                For I As Integer = 0 To gridOutput.Rows.Count - 1
                    If gridOutput.Rows(I).Cells(2).Value.ToString = "D_No" Then
                        DNoAdd = False
                    End If
                Next
                ' The warning appears only when the layout has no D_No and automatic D_No is off.
                ' The checkbox is then set from DNoAdd either way, so automatic D_No ends up on
                ' exactly when the layout lacks D_No.
                If DNoAdd = True AndAlso checkDNoAdd.Checked = False Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("DNoCheck"))
                End If
                checkDNoAdd.Checked = DNoAdd
            End If
        End If

        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("Input"), "Item" & PF_XMLSTRING_INDEX("Check"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If

        ' Index 0 (text) maps to 1 and index 1 (Excel) to 3. With index -1 the value stays 0,
        ' matching neither branch below, so nothing runs.
        Select Case ComboFileType.SelectedIndex
            Case 0 : TFileType = 1
            Case 1 : TFileType = 3
        End Select

        If TFileType = 3 Then
            ' A string compared with Nothing is true for "", so an empty sheet name stops the run.
            If Nothing = comboSheetName.Text Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ExcelSheetNothing"))
                Exit Sub
            End If
        End If

        Select Case TFileType
            Case 1, 2, 4 : Sretchecktext()
            Case 3 : Sretcheckexcel()
        End Select
    End Sub

    ''' <summary>
    ''' Validates the setup and runs the selected job: text or Excel, written (output mode) or read
    ''' (input mode). Besides the checks in Sretcheck it requires the file's folder to exist. For
    ''' MS6701 it requires an Update_Date row and matching turned on.
    ''' </summary>
    Private Sub Sretrun()
        ' ファイルの設定
        If textFileSet.Text = "" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"))
            ' ファイル選択を促すメッセージを返す
            Exit Sub
        End If

        ' 出力先の存在チェック
        If PF_FOLDEREXISTS(IO.Path.GetDirectoryName(textFileSet.Text)) = False Then
            ' The folder part of the path comes from Path.GetDirectoryName and is checked before
            ' any file is touched.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FolderNothing"))
            Exit Sub
        End If

        ' 移送項目の設定有無
        If gridOutput.Rows.Count = 0 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("FieldSetNothing"))
            Exit Sub
        End If

        ' マッチング項目設定の確認
        If checkMatch.Checked = True AndAlso comboMatchField.Text = "" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("MatchFieldNothing"))
            Exit Sub
        End If

        ' D_Noの設定の確認
        Dim DNoAdd As Boolean = True

        Dim TFileType As Integer = 0

        ' 日転登録削除メニューの場合に更新日が設定されているか確認
        If PD_SYORI.sMenuRet = "MS6701" Then
            ' For MS6701 the layout must contain an Update_Date row; DNoAdd serves here as "not
            ' found".
            For I As Integer = 0 To gridOutput.Rows.Count - 1
                If gridOutput.Rows(I).Cells(2).Value.ToString = "Update_Date" Then
                    DNoAdd = False
                    Exit For
                End If
            Next
            If DNoAdd = True Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("AlterInputDate"))
                Exit Sub
            End If

            ' マッチング設定の確認
            DNoAdd = True
            ' MS6701 also requires matching to be on. DNoAdd was reset just above so the D_No
            ' logic below starts from True.
            If checkMatch.Checked = False Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("AlterInputErr"))
                Exit Sub
            End If

        End If

        If CustomInOut = True Then
            If PD_SYORI.sMenuRet = "MS0401" Then
                ' D_Noの設定
                With gridOutput
                    For I As Integer = 0 To .Rows.Count - 1
                        If .Rows(I).Cells(2).Value.ToString = "D_No" Then
                            DNoAdd = False
                        End If
                    Next
                End With
                If DNoAdd = True AndAlso checkDNoAdd.Checked = False Then
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("DNoCheck"))
                End If
                checkDNoAdd.Checked = DNoAdd
            End If
        End If

        ' The confirmation text is chosen by mode, and answering No ends without doing anything.
        If CustomInOut = False Then
            SMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("Output"), "Item" & PF_XMLSTRING_INDEX("Run"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))
        Else
            SMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function" & PF_XMLSTRING_INDEX("Input"), "Item" & PF_XMLSTRING_INDEX("Run"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))
        End If
        If MsgBoxResult.No = MsgBox(SMsg.sMSGTEXT, SMsg.sMSGSTYLE, SMsg.sMSGTITLE) Then
            Exit Sub
        End If

        Select Case ComboFileType.SelectedIndex
            Case 0 : TFileType = 1
            Case 1 : TFileType = 3
        End Select

        If TFileType = 3 Then
            If Nothing = comboSheetName.Text Then
                PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ExcelSheetNothing"))
                ' EXCELシート名未選択
                Exit Sub
            End If
        End If

        ' Output writes with Sretsavetext or Sretsaveexcel; input reads with SRET_GETTEXT or
        ' Sretgetexcel.
        If CustomInOut = False Then
            Select Case TFileType
                Case 1, 2, 4 : Sretsavetext()
                Case 3 : Sretsaveexcel()
            End Select
        Else
            Select Case TFileType
                Case 1, 2, 4 : SRET_GETTEXT()
                Case 3 : Sretgetexcel()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a layout row removes it and renumbers the rest from 1. If that row was the
    ''' chosen match field, the match selection is cleared. Automatic D_No is then turned on exactly
    ''' when no D_No row is left. Any exception is ignored.
    ''' </summary>
    Private Sub GridOutput_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles gridOutput.CellMouseDoubleClick
        Try
            If 0 > e.RowIndex Then Exit Sub
            RemoveHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
            Dim bOBatu As Boolean = True
            ' The match field is compared by the removed row's field name (cell 2) before the row
            ' disappears.
            If comboMatchField.Text <> "" Then
                If comboMatchField.SelectedValue IsNot Nothing Then
                    If gridOutput.Rows(e.RowIndex).Cells(2).FormattedValue.ToString = comboMatchField.SelectedValue.ToString() Then
                        comboMatchField.SelectedValue = ""
                    End If
                End If
            End If
            gridOutput.Rows.RemoveAt(e.RowIndex)
            For I = 0 To gridOutput.Rows.Count - 1
                gridOutput.Rows(I).Cells(0).Value = I + 1
                If gridOutput.Rows(I).Cells(2).Value.ToString = "D_No" Then bOBatu = False
            Next
            ' Setting the box to True runs CheckDNoAdd_CheckedChanged, which finds no D_No row to
            ' remove because none remain.
            checkDNoAdd.Checked = bOBatu
            RemoveHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
            AddHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
            S_SELECTION = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a field appends it to the end of the layout, with its type code mapped to a
    ''' field name, then selects and scrolls to the new row. Adding the D_No field turns automatic
    ''' D_No off.
    ''' </summary>
    Private Sub GridField_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles gridField.CellMouseDoubleClick
        If 0 > e.RowIndex Then Exit Sub
        ' Cell 4 holds the type code that decides the field name below.
        Dim iType As Integer = gridField.Rows(e.RowIndex).Cells(4).Value
        Dim iRow As Integer = 0
        Dim bDnoSet As Boolean = False
        RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        ' The flag, together with the detached handler, stops the new row's selection from being
        ' echoed back to gridField.
        S_SELECTION = True
        gridOutput.Rows.Add()
        iRow = gridOutput.Rows.Count - 1
        With gridOutput
            .Rows(iRow).Cells(0).Value = .Rows.Count
            .Rows(iRow).Cells(1).Value = gridField.Rows(e.RowIndex).Cells("F_Name").Value
            Select Case iType
                Case 0 : .Rows(iRow).Cells(2).Value = "D_No" : bDnoSet = True
                Case 501 : .Rows(iRow).Cells(2).Value = "W_No"
                Case 511 : .Rows(iRow).Cells(2).Value = "KuwakeNo"
                Case 512 : .Rows(iRow).Cells(2).Value = "PrintNo"
                Case 502 : .Rows(iRow).Cells(2).Value = "Update_Date"
                Case 503 : .Rows(iRow).Cells(2).Value = "Update_Text"
                Case 515 : .Rows(iRow).Cells(2).Value = "KuwakeKubun"
                Case 514 : .Rows(iRow).Cells(2).Value = "YamatoCode"
                Case 513 : .Rows(iRow).Cells(2).Value = "Kugiri"
                Case Else : .Rows(iRow).Cells(2).Value = "F" & Format(iType, "000")
            End Select
            .Rows(iRow).Cells(3).Value = gridField.Rows(e.RowIndex).Cells("F_Type").Value
            ' Output cell 4 receives the line index, which GridField_SelectionChanged compares
            ' with gridField cell 3 and which the match list checks for "0".
            .Rows(iRow).Cells(4).Value = gridField.Rows(e.RowIndex).Cells("F_Dnp").Value
            .Rows(iRow).Cells(5).Value = gridField.Rows(e.RowIndex).Cells("F_Leng").Value
            .Rows(iRow).Selected = True
            .FirstDisplayedScrollingRowIndex = iRow
        End With
        If bDnoSet = True Then checkDNoAdd.Checked = False
        RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        AddHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        S_SELECTION = False
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSave.Click
        Sretsettingsave()
    End Sub

    ''' <summary>
    ''' Turning automatic D_No on removes the first D_No row from the layout, if any, and renumbers
    ''' the rows. Turning it off changes nothing.
    ''' </summary>
    Private Sub CheckDNoAdd_CheckedChanged(sender As Object, e As EventArgs) Handles checkDNoAdd.CheckedChanged
        If checkDNoAdd.Checked = False Then Exit Sub
        Dim blnRemove As Boolean = False
        With gridOutput
            For I = 0 To .Rows.Count - 1
                If "D_No" = .Rows(I).Cells("FName").FormattedValue.ToString Then
                    blnRemove = True
                    ' The loop stops straight after RemoveAt, so the shifted indexes are not used
                    ' again.
                    .Rows.RemoveAt(I)
                    Exit For
                End If
            Next
            If blnRemove = True Then
                For I = 0 To .Rows.Count - 1
                    .Rows(I).Cells("OrderNo").Value = I + 1
                Next
            End If
        End With
    End Sub

    Private Sub ButtonCheck_Click(sender As Object, e As EventArgs) Handles buttonCheck.Click
        Sretcheck()
    End Sub

    ''' <summary>
    ''' When the current gridField row changes, the layout row with the same field name and line
    ''' index is selected and scrolled into view. It returns at once if either grid is empty or a
    ''' sync is already running.
    ''' </summary>
    Private Sub GridField_SelectionChanged(sender As Object, e As EventArgs)

        Try
            If gridField.RowCount < 1 Then Exit Sub
            With gridOutput
                If .RowCount < 1 Then Exit Sub
                If S_SELECTION = True Then Exit Sub
                S_SELECTION = True
                RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
                Dim seletType As Integer = gridField.Rows(gridField.CurrentCell.RowIndex).Cells(4).Value
                Dim seletNo As Integer = 0
                Dim seletname As String = Nothing
                ' Only codes 0, 501, 511 and 512 have named mappings here. Every other code is
                ' compared as "F" plus at least three digits.
                Select Case seletType
                    Case 0 : seletname = "D_No"
                    Case 501 : seletname = "W_No"
                    Case 511 : seletname = "KuwakeNo"
                    Case 512 : seletname = "PrintNo"
                    Case Else : seletname = "F" & Format(seletType, "000")
                End Select
                Dim seletDno As Integer = gridField.Rows(gridField.CurrentCell.RowIndex).Cells(3).Value
                For I As Integer = 0 To .RowCount - 1
                    If .Rows(I).Cells(2).Value.ToString = seletname Then
                        If CInt(.Rows(I).Cells(4).Value.ToString) = seletDno Then
                            ' 出力されるCellのRowIndex
                            If .Rows(I).Cells(0).Displayed = False Then .CurrentCell = .Rows(I).Cells(0)
                            ' Only the first matching layout row is selected.
                            .Rows(I).Selected = True
                            Exit For
                        End If
                    End If
                Next
                RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
                AddHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
                S_SELECTION = False

            End With

        Catch ex As Exception
            ' Any exception in the sync is reported only by this handler's name.
            MsgBox("GridField_SelectionChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Reverse of GridField_SelectionChanged. The current layout row's field name is turned back
    ''' into a type code and line index, and the matching gridField row is selected. Skip rows map
    ''' to 999 and select nothing.
    ''' </summary>
    Private Sub GridOutput_SelectionChanged(sender As Object, e As EventArgs)
        If gridOutput.RowCount < 1 Then Exit Sub
        With gridField
            If .RowCount < 1 Then Exit Sub
            If S_SELECTION = True Then Exit Sub
            S_SELECTION = True
            RemoveHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
            Dim selType As Integer = 0 : Dim selDno As Integer = 0
            Select Case gridOutput.Rows(gridOutput.CurrentCell.RowIndex).Cells(2).Value.ToString
                Case "D_No" : selType = 0 : selDno = 0
                Case "W_No" : selType = 501 : selDno = 0
                Case "KuwakeNo" : selType = 511 : selDno = 0
                Case "KuwakeKubun" : selType = 515 : selDno = 0
                Case "PrintNo" : selType = 512 : selDno = 0
                Case "YamatoCode" : selType = 514 : selDno = 0
                Case "Kugiri" : selType = 513 : selDno = 0
                Case "Update_Date" : selType = 502 : selDno = 0
                Case "Update_Text" : selType = 503 : selDno = 0
                Case "Skip" : selType = 999 : selDno = 0
                ' A name such as "F012" becomes type code 12, from the text after the first
                ' character. A name with no number after the "F" would throw in CInt.
                Case Else : selType = CInt(gridOutput.Rows(gridOutput.CurrentCell.RowIndex).Cells(2).Value.ToString.Substring(1))
            End Select

            If selType <> 999 Then
                ' An empty line index counts as 0, which is the value gridField uses for single
                ' fields.
                If "" = gridOutput.Rows(gridOutput.CurrentCell.RowIndex).Cells(4).Value.ToString Then
                    selDno = 0
                Else
                    selDno = CInt(gridOutput.Rows(gridOutput.CurrentCell.RowIndex).Cells(4).Value)
                End If
                For I As Integer = 0 To .RowCount - 1
                    If CInt(.Rows(I).Cells(4).Value.ToString) = selType Then
                        If CInt(.Rows(I).Cells(3).Value.ToString) = selDno Then
                            ' 出力されるCellのRowIndex
                            If .Rows(I).Cells(0).Displayed = False Then
                                .CurrentCell = .Rows(I).Cells(0)
                            End If
                            .Rows(I).Selected = True
                            Exit For
                        End If
                    End If
                Next
            End If

            RemoveHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
            AddHandler gridField.SelectionChanged, AddressOf GridField_SelectionChanged
            S_SELECTION = False
        End With
    End Sub

    ''' <summary>
    ''' The match combo is usable only while matching is on. Unchecking also clears the selected
    ''' field.
    ''' </summary>
    Private Sub CheckMatch_CheckedChanged(sender As Object, e As EventArgs) Handles checkMatch.CheckedChanged

        If checkMatch.Checked = True Then
            comboMatchField.Enabled = True
        Else
            comboMatchField.Enabled = False
            comboMatchField.SelectedValue = ""
        End If
    End Sub

    ''' <summary>
    ''' Each time the list opens it is rebuilt from the current layout rows with line index 0, so
    ''' rows added or removed since the last build are reflected. The previous choice is restored
    ''' when still present.
    ''' </summary>
    Private Sub ComboMatchField_DropDown(sender As Object, e As EventArgs) Handles comboMatchField.DropDown
        Dim MatchItem As String = ""
        If comboMatchField.SelectedValue IsNot Nothing Then
            MatchItem = comboMatchField.SelectedValue.ToString
        End If
        S_MATCHFIELD.Rows.Clear()
        Dim tRow As DataRow = S_MATCHFIELD.NewRow
        tRow("DspName") = ""
        tRow("FieldName") = ""
        S_MATCHFIELD.Rows.Add(tRow)

        With gridOutput
            If .Rows.Count > 0 Then
                For I = 0 To .Rows.Count - 1
                    If "0" = .Rows(I).Cells(4).Value.ToString Then
                        tRow = S_MATCHFIELD.NewRow
                        tRow("DspName") = .Rows(I).Cells(1).FormattedValue.ToString
                        tRow("FieldName") = .Rows(I).Cells(2).FormattedValue.ToString
                        S_MATCHFIELD.Rows.Add(tRow)
                    End If
                Next
            End If
        End With

        comboMatchField.SelectedValue = MatchItem
    End Sub

    ''' <summary>
    ''' Adds a grey Skip placeholder row to the end of the layout. Its label comes from the message
    ''' XML, and its line and length are 0. The selection sync treats "Skip" as code 999 and matches
    ''' no gridField row.
    ''' </summary>
    Private Sub ButtonSkip_Click(sender As Object, e As EventArgs) Handles buttonSkip.Click
        Dim iRow As Integer = 0 : Dim bDnoSet As Boolean = False
        RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        S_SELECTION = True
        gridOutput.Rows.Add()
        iRow = gridOutput.Rows.Count - 1
        With gridOutput
            ' スキップ行色付け
            .Rows(iRow).Cells(0).Style.BackColor = Color.LightGray
            .Rows(iRow).Cells(0).Value = .Rows.Count
            .Rows(iRow).Cells(1).Style.BackColor = Color.LightGray
            .Rows(iRow).Cells(1).Value = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control" & PF_XMLSTRING_INDEX("Output"), "Item" & PF_XMLSTRING_INDEX("buttonSkip"), "GridText").InnerText
            .Rows(iRow).Cells(2).Value = "Skip"
            .Rows(iRow).Cells(3).Value = "Skip"
            .Rows(iRow).Cells(4).Value = 0
            .Rows(iRow).Cells(5).Value = 0
            .Rows(iRow).Selected = True
            .FirstDisplayedScrollingRowIndex = iRow
        End With
        RemoveHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        AddHandler gridOutput.SelectionChanged, AddressOf GridOutput_SelectionChanged
        S_SELECTION = False
    End Sub

    ''' <summary>
    ''' For the zero-pad combo, a key is discarded when PF_KEYPRESS with mode 2 returns True.
    ''' </summary>
    Private Sub ComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case CType(sender, ComboBox).Name
            Case "ComboZeroPad"
                If PF_KEYPRESS(2, e.KeyChar) = True Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Any change of file type re-runs the visibility and extension logic. Sdefault and
    ''' Sretsettingsave detach this handler while they set the index themselves.
    ''' </summary>
    Private Sub ComboFileType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboFileType.SelectedIndexChanged
        Sfiletype()
    End Sub

    ''' <summary>
    ''' For text files, choosing a separator other than the comma changes the extension to "txt".
    ''' Going back to the comma does not restore "csv"; Sfiletype handles that only when the
    ''' extension is neither csv nor txt.
    ''' </summary>
    Private Sub ComboKugiriMoji_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboKugiriMoji.SelectedIndexChanged
        Dim ToolPath As String = textFileSet.Text
        Dim ToolInt As Integer = InStrRev(ToolPath, ".")
        ToolPath = Strings.Left(ToolPath, ToolInt)
        If "" = textFileSet.Text Then
            Exit Sub
        End If
        If ComboFileType.SelectedIndex = 0 Then
            If ComboKugiriMoji.SelectedIndex <> 0 Then
                textFileSet.Text = ToolPath & "txt"
            End If
        Else
        End If
    End Sub
End Class
