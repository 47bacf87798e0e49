' Runs a data-cleaning dialog. The user picks fields from GridField and puts them into four target
' grids, one for each check: duplication, character check, mail file and digits. Fields go in by
' drag and drop or through a right-click menu built from XML. When Run is pressed, the form checks
' that each ticked option has the fields it needs and passes the flags and field lists to
' DrProgres. If that dialog returns OK, the form builds a result query in customSQL for the caller
' to read after this form closes with OK.
Imports basScript
Imports basXML
Imports System.Xml
''' <summary>
''' Modal form whose outputs are DialogResult, customSQL and customFLD; all three are meaningful
''' only after ButtonRun_Click has finished.
''' </summary>
Friend Class DrDataClean
  Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' Set only after DrProgres returns OK, and only for menu codes MS0201 and MS0401. For any other
  ''' code it keeps its previous value even though DialogResult becomes OK.
  ''' </summary>
  Public Property customSQL As String = ""
  ''' <summary>
  ''' After a run, holds DWDataDATACLEAN.[StrAll] when GridCheck had rows and is empty otherwise.
  ''' The same expression is the grouping and sort key inside customSQL.
  ''' </summary>
  Public Property customFLD As String = ""
  ''' <summary>
  ''' Receives the error message text, style and title when control setup fails in Load.
  ''' </summary>
  Private sMsg As PD_XML_MSGBOX_TYPE
  Private S_RECTANGLE_DRAGBOX_MOUSEDOWN As Rectangle
  Private S_INTEGER_ROWINDEX_MOUSEDOWN As Integer
  Private S_INTEGER_ROWINDEXOFITEMUNDER_MOUSETODROP As Integer
  ''' <summary>
  ''' Shared between GridField_MouseDown, which sets it, and GridField_MouseMove, which tests it and
  ''' then empties it, so one mouse press starts at most one drag.
  ''' </summary>
  Private dragBox As Rectangle
  Private S_LIST_ROWINDEXSELECT As New List(Of Integer)

  ''' <summary>
  ''' Closes with Cancel and leaves customSQL and customFLD untouched.
  ''' </summary>
  Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
    MyBase.Dispose()
  End Sub
  ''' <summary>
  ''' Empties all four target grids; the check boxes ticked automatically by the FieldAdd methods
  ''' stay ticked.
  ''' </summary>
  Private Sub ButtonClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonClear.Click
    GridCheck.Rows.Clear()
    GridCheck2.Rows.Clear()
    GridCheck3.Rows.Clear()
    GridCheck4.Rows.Clear()
  End Sub
  ''' <summary>
  ''' The checks run in a fixed order, and the first failing one shows its message and stops.
  ''' Duplication needs GridCheck, the character checks (Gaiji or Izon) need GridCheck2, MailFile
  ''' needs GridCheck or GridCheck3, and Digit needs GridCheck4. The "nothing ticked" test comes
  ''' last because, with no boxes ticked, every earlier test is skipped.
  ''' </summary>
  Private Sub ButtonRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRun.Click
    If CheckDuplication.Checked Then
      If GridCheck.Rows.Count = 0 Then
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("ButtonRun")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Nothing")))
        Exit Sub
      End If
    End If
    If CheckGaiji.Checked Or CheckIzon.Checked Then
      If GridCheck2.Rows.Count = 0 Then
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("ButtonRun")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Nothing")))
        Exit Sub
      End If
    End If
    If CheckMailFile.Checked Then
      ' Either the duplication grid or the mail-file grid is enough here, so a mail-file run can
      ' reuse the duplication fields.
      If GridCheck.Rows.Count = 0 AndAlso GridCheck3.Rows.Count = 0 Then
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("ButtonRun")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Nothing")))
        Exit Sub
      End If
    End If
    If CheckDigit.Checked Then
      If GridCheck4.Rows.Count = 0 Then
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("ButtonRun")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Nothing")))
        Exit Sub
      End If
    End If

    If CheckDuplication.Checked = False AndAlso CheckGaiji.Checked = False AndAlso
      CheckDigit.Checked = False AndAlso CheckMailFile.Checked = False AndAlso CheckIzon.Checked = False Then
      basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("ButtonRun")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("NoCheck")))
      Exit Sub
    End If

    ' DrProgres does the cleaning work from the flags and comma-separated field lists set below;
    ' this form only builds the query afterwards.
    Dim dlgProgres As New DrProgres()
    Dim flds As String = ""

    With dlgProgres
      .CustomOwnerForm = Me
      .CustomSyori = "DataClean"
      .CustomDataCleanDuplication = CheckDuplication.Checked
      .CustomDataCleanSpace = CheckSpace.Checked
      .CustomDataCleanSuji = CheckSuji.Checked
      .CustomDataCleanKana = CheckKana.Checked
      .CustomDataCleanGaiji = CheckGaiji.Checked
      .CustomDataCleanDigit = CheckDigit.Checked
      .CustomDataCleanMailFile = CheckMailFile.Checked
      .CustomDataCleanIzonMoji = CheckIzon.Checked
      .CustomDataCleanYBNOSUPPORT = CheckYBNOSUPPORT.Checked
      .CustomDataCleanAzaRemove = CheckAzaRemove.Checked
      Dim x As Integer
      ' Each field number is formatted to three digits. For example, F_No 7 gives "[F007]", so two
      ' rows with 3 and 12 give CustomDataCleanFields "[F003],[F012]". The comma is added only
      ' once the list is non-empty, so there is no leading separator.
      If 0 < GridCheck.Rows.Count Then
        For x = 0 To GridCheck.Rows.Count - 1
          flds = flds & " & " & "DWDataDATACLEAN.[F" & CInt(GridCheck.Rows(x).Cells(2).FormattedValue).ToString("000") & "]"
          If "" <> .CustomDataCleanFields Then .CustomDataCleanFields = .CustomDataCleanFields & ","
          .CustomDataCleanFields = .CustomDataCleanFields & "[F" & CInt(GridCheck.Rows(x).Cells(2).FormattedValue).ToString("000") & "]"
        Next x
        ' Replaces whatever the loop put into flds, so the key used in the query is always the
        ' StrAll column of DWDataDATACLEAN whenever GridCheck has rows.
        flds = "DWDataDATACLEAN.[StrAll]"
      End If

      ' Builds the same bracketed, comma-separated list for the character-check, mail-file and
      ' digit grids; an empty grid leaves its list unset.
      For x = 0 To GridCheck2.Rows.Count - 1
        If "" <> .CustomDataCleanFieldsGaiji Then .CustomDataCleanFieldsGaiji = .CustomDataCleanFieldsGaiji & ","
        .CustomDataCleanFieldsGaiji = .CustomDataCleanFieldsGaiji & "[F" & CInt(GridCheck2.Rows(x).Cells(2).FormattedValue).ToString("000") & "]"
      Next x
      For x = 0 To GridCheck3.Rows.Count - 1
        If "" <> .CustomDataCleanFieldsMailFile Then .CustomDataCleanFieldsMailFile = .CustomDataCleanFieldsMailFile & ","
        .CustomDataCleanFieldsMailFile = .CustomDataCleanFieldsMailFile & "[F" & CInt(GridCheck3.Rows(x).Cells(2).FormattedValue).ToString("000") & "]"
      Next x
      For x = 0 To GridCheck4.Rows.Count - 1
        If "" <> .CustomDataCleanFieldsDigits Then .CustomDataCleanFieldsDigits = .CustomDataCleanFieldsDigits & ","
        .CustomDataCleanFieldsDigits = .CustomDataCleanFieldsDigits & "[F" & CInt(GridCheck4.Rows(x).Cells(2).FormattedValue).ToString("000") & "]"
      Next x
    End With
    If Windows.Forms.DialogResult.OK = dlgProgres.ShowDialog(Me) Then
      customFLD = flds
      Dim db As String = "DWDataDATACLEAN"
      ' Text from the result section of the message XML; its apostrophes are doubled below so it
      ' can sit inside a single-quoted SQL literal.
      Dim comment As String = basXML.PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "DrDataCleanResult",
                                                                "Form", "Text" & basXML.PF_XMLSTRING_INDEX("CHKJUFUKU"))
      ' The menu code picks the data table: MS0201 joins DWData by W_No, and MS0401 joins DMData
      ' by D_No.
      Select Case PD_SYORI.sMenuRet
        Case "MS0201"
          If CheckDuplication.Checked Then
            ' COMMENT is the record's COM value. The duplicate text is put in front of it only
            ' when CNTSUM is non-zero, so records included only because a flag was set get just
            ' COM.
            customSQL = "SELECT IIf(CNTSUM=0,'','" & Replace(comment, "'", "''") & "') & " & db & ".COM As COMMENT, " & vbCrLf &
            db & ".RAKUSOPOST, " & db & ".RAKUSOFADR, " & vbCrLf &
            "DWData.* "
            ' TA groups the cleaning table by the non-empty key and keeps groups seen more than
            ' once, with their count. Joining back to TB on the key gives one row per member
            ' record carrying that count. For example, if key value ABC occurs for W_No 5, 8 and
            ' 9, the result has rows (5,3), (8,3) and (9,3).
            customSQL = customSQL &
              vbCrLf & " From ((Select W_No, Sum(CNT) As CNTSUM" & vbCrLf & "     From (Select W_No, CNT" & vbCrLf & "         From (Select Count(W_No) As CNT, " & flds &
              " As FLD" & vbCrLf & "             From " & db &
              vbCrLf & "                 WHERE Not '' = " & flds & " " & vbCrLf & "                 GROUP BY " & flds &
              vbCrLf & "                 HAVING Count([AutoNo]) > 1) As TA " & vbCrLf & "             Inner Join (Select W_No, " & flds & " As FLD" & vbCrLf & "             From " & db & ") As TB" & vbCrLf & "             On TA.FLD = TB.FLD"
            ' Records with GAIJI, Post or Digit set are added with a count of 0, and summing by
            ' W_No merges both sources. In the example above, if W_No 5 also has GAIJI set, it
            ' still sums to 3, while a record with only Post set sums to 0.
            customSQL = customSQL & vbCrLf & "     Union All" & vbCrLf & "     Select W_No, 0 From " & db & vbCrLf & "         WHERE GAIJI = 1 Or Post = 1 Or Digit = 1) As TC" & vbCrLf & "         Group by TC.W_No) As TD"
            ' Joins the summed numbers back to the cleaning table for COM and the RAKUSO columns,
            ' then to the data table. Ordering by the key first keeps the members of each
            ' duplicate group next to each other.
            customSQL = customSQL & vbCrLf & "INNER JOIN " & db & vbCrLf & " On TD.W_No = " & db & ".W_No)" &
            vbCrLf & "INNER JOIN DWData" & vbCrLf & " On " & db & ".W_No = DWData.W_No" & vbCrLf & " Order By " & flds & ", DWData.W_No"
          Else
            ' Without the duplication check, the result is just the flagged records in W_No order.
            customSQL = "SELECT " & db & ".COM As COMMENT, " & db & ".RAKUSOPOST," & db & ".RAKUSOFADR, " & vbCrLf &
            "DWData.* "
            customSQL = customSQL & vbCrLf & " FROM (Select W_No, COM, RAKUSOPOST, RAKUSOFADR FROM " & db & vbCrLf & "       WHERE GAIJI = 1 Or Digit = 1 Or Post = 1) As TC "
            customSQL = customSQL & vbCrLf & " INNER JOIN DWData" & vbCrLf & " On TC.W_No = DWData.W_No" & vbCrLf & " Order by DWData.W_No"
          End If
        Case "MS0401"
          If CheckDuplication.Checked Then
            ' Same structure as the MS0201 duplication query, keyed on D_No. Here COMMENT is COM
            ' alone, with no duplicate text in front.
            customSQL = "SELECT " & db & ".COM As COMMENT, " & db & ".RAKUSOPOST, " & db & ".RAKUSOFADR, " & vbCrLf &
            "DMData.* "
            customSQL = customSQL &
              vbCrLf & " From ((Select D_No, Sum(CNT) As CNTSUM" & vbCrLf & "     From (Select D_No, CNT" & vbCrLf & "         From (Select Count(D_No) As CNT, " & flds &
              " As FLD" & vbCrLf & "             From " & db &
              vbCrLf & "                 WHERE Not '' = " & flds & " " & vbCrLf & "                 GROUP BY " & flds &
              vbCrLf & "                 HAVING Count([AutoNo]) > 1) As TA " & vbCrLf & "             Inner Join (Select D_No, " & flds & " As FLD" & vbCrLf & "             From " & db & ") As TB" & vbCrLf & "             On TA.FLD = TB.FLD"
            customSQL = customSQL & vbCrLf & "     Union All" & vbCrLf & "     Select D_No, 0 From " & db & vbCrLf & "         WHERE GAIJI = 1 Or Post = 1 Or Digit = 1) As TC" & vbCrLf & "         Group by TC.D_No) As TD"
            ' DMData is read from a separate .mdb file whose path is made from the data folder and
            ' database name settings.
            customSQL = customSQL & vbCrLf & "INNER JOIN " & db & vbCrLf & " On TD.D_No = " & db & ".D_No)" &
            vbCrLf & "INNER JOIN [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].[DMData]" & vbCrLf & " On " & db & ".D_No = DMData.D_No" & vbCrLf & " Order By " & flds & ", DMData.D_No"
          Else
            ' Without duplication, the result is only the flagged records, joined to DMData in the
            ' external .mdb and ordered by D_No.
            customSQL = "SELECT " & db & ".COM As COMMENT, " & db & ".RAKUSOPOST," & db & ".RAKUSOFADR, " & vbCrLf &
            "DMData.* "
            customSQL = customSQL & vbCrLf & " FROM (Select D_No, COM, RAKUSOPOST, RAKUSOFADR FROM " & db & vbCrLf & "       WHERE GAIJI = 1 Or Digit = 1 Or Post = 1) As TC "
            customSQL = customSQL & vbCrLf & " INNER JOIN [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].[DMData]" & vbCrLf & " On TC.D_No = DMData.D_No" & vbCrLf & " Order by DMData.D_No"
          End If
      End Select
      Me.DialogResult = Windows.Forms.DialogResult.OK
    Else
      ' If the progress dialog does not return OK, this form closes with Cancel and customSQL is
      ' not rebuilt.
      Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End If
    dlgProgres.Dispose()
    Me.Close()
  End Sub
  ''' <summary>
  ''' The space, number and kana options only apply to the duplication check. Turning duplication
  ''' off disables them and clears them, so they are never passed to DrProgres as ticked without
  ''' duplication.
  ''' </summary>
  Private Sub CheckDuplication_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckDuplication.CheckedChanged
    If CheckDuplication.Checked = True Then
      CheckSpace.Enabled = True
      CheckSuji.Enabled = True
      CheckKana.Enabled = True
    Else
      CheckSpace.Enabled = False
      CheckSuji.Enabled = False
      CheckKana.Enabled = False
      CheckSpace.Checked = False
      CheckSuji.Checked = False
      CheckKana.Checked = False
    End If
  End Sub
  ''' <summary>
  ''' Gaiji and Izon exclude each other. Each handler clears the other box only when its own box
  ''' becomes ticked, so unticking one never loops back.
  ''' </summary>
  Private Sub CheckGaiji_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckGaiji.CheckedChanged
    If CheckGaiji.Checked Then
      CheckIzon.Checked = False
    End If
  End Sub
  Private Sub CheckIzon_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckIzon.CheckedChanged
    If CheckIzon.Checked Then
      CheckGaiji.Checked = False
    End If
  End Sub
  ''' <summary>
  ''' Shows a notice every time the mail-file option becomes ticked, including when
  ''' GridCheck3_FieldAdd ticks it.
  ''' </summary>
  Private Sub CheckMailFile_CheckedChanged(sender As Object, e As EventArgs) Handles CheckMailFile.CheckedChanged
    If CheckMailFile.Checked Then
      basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("CheckMailFile")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("YBSelect")))
    End If
  End Sub
  Private Sub DrDataClean_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    Dim y As Integer = 0
    Dim x As Integer = 0
    Dim smenuName As String = ""
    ' The title, control captions, tooltips and popup menu all come from message XML keyed by the
    ' form name.
    Me.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText
    Me.Font = PD_FONT_POPUP

    If Not BasForm.PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) Then
      sMsg = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("FormControlSetErr")))
      MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, String.Concat(sMsg.sMSGTITLE, "(" & Me.Name & ")"))
    End If

    ' The loop count comes from PD_DATATABLE_MASKBAS while the cell values are read from
    ' PD_DATATABLE_MASKALL at the same index. Column 0 holds the field number and column 1 its
    ' name, which the FieldAdd methods later read as F_No and F_Name.
    Me.AllowDrop = True
    Dim s As Integer = 0
    With Me.GridField
      For x = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
        .Rows.Add()
        s = .Rows.Count - 1
        .Rows(s).Cells(0).Value = PD_DATATABLE_MASKALL.Rows(x)("F_No").ToString
        .Rows(s).Cells(1).Value = PD_DATATABLE_MASKALL.Rows(x)("F_Name").ToString
      Next
    End With
    ' Sizes the form so that ButtonClear, treated as the bottom-right control, has a 20-pixel
    ' margin.
    Me.ClientSize = New System.Drawing.Size(ButtonClear.Right + 20, ButtonClear.Bottom + 20)
    popMenu.Items.Clear()
    ' Each Item node becomes one menu entry. Its Index attribute is used as both Name and Tag, and
    ' the Name is what the wiring loop below matches on.
    Dim nodes As XmlNodeList = basXML.PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "PopMenu", "Item")
    For y = 0 To nodes.Count - 1
      Dim element As XmlElement = CType(nodes.Item(y), XmlElement)
      smenuName = element.GetAttribute("Index")
      Dim cm As ToolStripMenuItem = New ToolStripMenuItem
      'Menuセット
      cm.Tag = smenuName
      cm.Name = smenuName
      '明細項目名称をセット
      Dim node As XmlNode = nodes(y)
      ' Only the Text, KeyCode and ToolTip child nodes are applied; Name and DropDownItem are
      ' matched and ignored. KeyCode must be an integer, which is cast straight to a Keys value.
      For x = 0 To node.ChildNodes.Count - 1
        Select Case node.ChildNodes.Item(x).Name
          Case "Name"
          Case "Text"
            cm.Text = node.ChildNodes.Item(x).InnerText
          Case "KeyCode"
            cm.ShortcutKeys = CType(CInt(node.ChildNodes.Item(x).InnerText), Keys)
          Case "ToolTip"
            cm.ToolTipText = node.ChildNodes.Item(x).InnerText
          Case "DropDownItem"
        End Select
      Next
      node = Nothing
      popMenu.Items.Add(cm)
    Next

    ' Links each menu entry to the grid it fills by its Index name. An entry whose name is not one
    ' of these four gets no Click handler.
    With Me.popMenu
      For y = 0 To .Items.Count - 1
        If (TypeOf (.Items.Item(y)) Is ToolStripMenuItem) Then
          Select Case .Items.Item(y).Name
            Case "CheckDuplication"
              AddHandler Me.popMenu.Items.Item(y).Click, AddressOf GridField_CheckDuplication_Click
            Case "CheckGaiji"
              AddHandler Me.popMenu.Items.Item(y).Click, AddressOf GridField_CheckGaiji_Click
            Case "CheckMailFile"
              AddHandler Me.popMenu.Items.Item(y).Click, AddressOf GridField_CheckMailFile_Click
            Case "CheckDigits"
              AddHandler Me.popMenu.Items.Item(y).Click, AddressOf GridField_CheckDigit_Click
          End Select
        End If
      Next
    End With

    ' Applies the same enable/clear rule as CheckDuplication_CheckedChanged, since that handler
    ' does not run for the starting state.
    If CheckDuplication.Checked Then
      CheckSpace.Enabled = True
      CheckSuji.Enabled = True
      CheckKana.Enabled = True
    Else
      CheckSpace.Enabled = False
      CheckSuji.Enabled = False
      CheckKana.Enabled = False
      CheckSpace.Checked = False
      CheckSuji.Checked = False
      CheckKana.Checked = False
    End If
  End Sub
  ''' <summary>
  ''' Double-clicking a data row removes that field; header clicks (row index below 0) are ignored.
  ''' Numbers in column 0 are not reassigned after a removal.
  ''' </summary>
  Private Sub GridCheck_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridCheck.CellMouseDoubleClick
    If GridCheck.Rows.Count = 0 OrElse e.RowIndex < 0 Then Exit Sub
    GridCheck.Rows.RemoveAt(e.RowIndex)
  End Sub
  Private Sub GridCheck2_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridCheck2.CellMouseDoubleClick
    If GridCheck2.Rows.Count = 0 OrElse e.RowIndex < 0 Then Exit Sub
    GridCheck2.Rows.RemoveAt(e.RowIndex)
  End Sub
  Private Sub GridCheck3_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridCheck3.CellMouseDoubleClick
    If GridCheck3.Rows.Count = 0 OrElse e.RowIndex < 0 Then Exit Sub
    GridCheck3.Rows.RemoveAt(e.RowIndex)
  End Sub
  Private Sub GridCheck4_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridCheck4.CellMouseDoubleClick
    If GridCheck4.Rows.Count = 0 OrElse e.RowIndex < 0 Then Exit Sub
    GridCheck4.Rows.RemoveAt(e.RowIndex)
  End Sub
  ''' <summary>
  ''' The dropped array only has to be present. The field that is added is read from
  ''' GridField.CurrentRow by the matching FieldAdd method, not from the dropped values. The sender
  ''' decides which grid is filled.
  ''' </summary>
  Private Sub GridCheck_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridCheck.DragDrop, GridCheck2.DragDrop, GridCheck3.DragDrop, GridCheck4.DragDrop
    Dim data As Object() = CType(e.Data.GetData(GetType(Object())), Object())
    If Nothing Is data Then Exit Sub
    Select Case True
      Case sender Is GridCheck
        Call GridCheck_FieldAdd()
      Case sender Is GridCheck2
        Call GridCheck2_FieldAdd()
      Case sender Is GridCheck3
        Call GridCheck3_FieldAdd()
      Case sender Is GridCheck4
        Call GridCheck4_FieldAdd()
    End Select

  End Sub
  ''' <summary>
  ''' Copy is chosen only if the data also offers a String format.
  ''' </summary>
  Private Sub GridCheck_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridCheck.DragEnter, GridCheck2.DragEnter, GridCheck3.DragEnter, GridCheck4.DragEnter
    Dim data As Object() = CType(e.Data.GetData(GetType(Object())), Object())
    If Nothing Is data Then Exit Sub

    If e.Data.GetDataPresent(GetType(String)) Then e.Effect = System.Windows.Forms.DragDropEffects.Copy
  End Sub
  ''' <summary>
  ''' Runs on every pointer move over a target grid and sets Move, which is one of the effects
  ''' allowed by GridField_MouseMove's DoDragDrop call.
  ''' </summary>
  Private Sub GridCheck_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GridCheck.DragOver, GridCheck2.DragOver, GridCheck3.DragOver, GridCheck4.DragOver
    e.Effect = System.Windows.Forms.DragDropEffects.Move
  End Sub
  ''' <summary>
  ''' Adding is refused once the grid already has more than 9 rows, so it holds at most 10. The same
  ''' field number cannot appear twice, compared as text against column FNo. A new row gets its
  ''' 1-based position, the field name and the field number in columns 0 to 2; ButtonRun_Click reads
  ''' column 2.
  ''' </summary>
  Private Sub GridCheck_FieldAdd()
    With GridCheck
      If 9 < .Rows.Count Then
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("GridCheck")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Over")))
        Exit Sub
      Else
        Dim x As Integer
        For x = 0 To .Rows.Count - 1
          If 0 < .Rows.Count Then
            If .Rows(x).Cells("FNo").Value.ToString = GridField.CurrentRow.Cells("F_No").Value.ToString Then
              basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("GridCheck")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Overlap")))
              Exit Sub
            End If
          End If
        Next
        Dim V As Integer = 0
        .Rows.Add()
        V = .Rows.Count - 1
        .Rows(V).Cells(0).Value = .Rows.Count
        .Rows(V).Cells(1).Value = GridField.CurrentRow.Cells("F_Name").Value
        .Rows(V).Cells(2).Value = GridField.CurrentRow.Cells("F_No").Value
        If 0 <> .Rows.Count Then
          ' Adding a duplication field ticks CheckDuplication, which through its CheckedChanged
          ' handler also enables the space, number and kana options.
          If Me.CheckDuplication.Checked = False Then
            Me.CheckDuplication.Checked = True
          End If
        End If
      End If
    End With
  End Sub
  ''' <summary>
  ''' Same 10-row limit and duplicate rule as GridCheck_FieldAdd, but it compares column index 2
  ''' directly, and adding a field ticks CheckGaiji, which in turn clears CheckIzon.
  ''' </summary>
  Private Sub GridCheck2_FieldAdd()
    With GridCheck2
      If 9 < .Rows.Count Then
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("GridCheck")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Over")))
        Exit Sub
      Else
        Dim x As Integer
        For x = 0 To .Rows.Count - 1
          If 0 < .Rows.Count Then
            If .Rows(x).Cells(2).Value.ToString = GridField.CurrentRow.Cells("F_No").Value.ToString Then
              basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("GridCheck")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Overlap")))
              Exit Sub
            End If
          End If
        Next
        Dim v As Integer = 0
        .Rows.Add()
        v = .Rows.Count - 1
        .Rows.Item(v).Cells(0).Value = .Rows.Count
        .Rows.Item(v).Cells(1).Value = GridField.CurrentRow.Cells("F_Name").Value
        .Rows.Item(v).Cells(2).Value = GridField.CurrentRow.Cells("F_No").Value
        If 0 <> .Rows.Count Then
          If Me.CheckGaiji.Checked = False Then
            Me.CheckGaiji.Checked = True
          End If
        End If
      End If
    End With
  End Sub
  ''' <summary>
  ''' Same as the other FieldAdd methods, matching on column FNo3; ticking CheckMailFile here raises
  ''' its notice.
  ''' </summary>
  Private Sub GridCheck3_FieldAdd()
    With GridCheck3
      If 9 < .Rows.Count Then
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("GridCheck")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Over")))
        Exit Sub
      Else
        Dim x As Integer
        For x = 0 To .Rows.Count - 1
          If 0 < .Rows.Count Then
            If .Rows(x).Cells("FNo3").Value.ToString = GridField.CurrentRow.Cells("F_No").Value.ToString Then
              basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("GridCheck")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Overlap")))
              Exit Sub
            End If
          End If
        Next
        Dim V As Integer = 0
        .Rows.Add()
        V = .Rows.Count - 1
        .Rows(V).Cells(0).Value = .Rows.Count
        .Rows(V).Cells(1).Value = GridField.CurrentRow.Cells("F_Name").Value
        .Rows(V).Cells(2).Value = GridField.CurrentRow.Cells("F_No").Value
        If 0 <> .Rows.Count Then
          If Me.CheckMailFile.Checked = False Then
            Me.CheckMailFile.Checked = True
          End If
        End If
      End If
    End With
  End Sub
  ''' <summary>
  ''' Same pattern for the digit grid, matching on column FNo4 and ticking CheckDigit.
  ''' </summary>
  Private Sub GridCheck4_FieldAdd()
    With GridCheck4
      If 9 < .Rows.Count Then
        basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("GridCheck")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Over")))
        Exit Sub
      Else
        Dim x As Integer
        For x = 0 To .Rows.Count - 1
          If 0 < .Rows.Count Then
            If .Rows(x).Cells("FNo4").Value.ToString = GridField.CurrentRow.Cells("F_No").Value.ToString Then
              basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", String.Concat("Item", basXML.PF_XMLSTRING_INDEX("GridCheck")), String.Concat("MsgBox", basXML.PF_XMLSTRING_INDEX("Overlap")))
              Exit Sub
            End If
          End If
        Next
        Dim V As Integer = 0
        .Rows.Add()
        V = .Rows.Count - 1
        .Rows(V).Cells(0).Value = .Rows.Count
        .Rows(V).Cells(1).Value = GridField.CurrentRow.Cells("F_Name").Value
        .Rows(V).Cells(2).Value = GridField.CurrentRow.Cells("F_No").Value
        If 0 <> .Rows.Count Then
          If Me.CheckDigit.Checked = False Then
            Me.CheckDigit.Checked = True
          End If
        End If
      End If
    End With
  End Sub


  ''' <summary>
  ''' A right-click on a data row makes that cell current before the menu opens, so the menu's
  ''' FieldAdd call acts on the clicked row; disabled grids and header rows are ignored.
  ''' </summary>
  Private Sub GridField_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles GridField.CellMouseUp
    ' 選択されているデータグリッドビューを
    Dim objGRD As DataGridView
    objGRD = CType(sender, DataGridView)
    If objGRD.Enabled = False Then Exit Sub
    If e.Button = MouseButtons.Right Then
      If e.RowIndex < 0 Then Exit Sub
      ' マウス右クリックがなされたセルをCurrentに
      GridField.CurrentCell = GridField.Rows(e.RowIndex).Cells(e.ColumnIndex)
      Dim iColIdx As Integer = e.ColumnIndex
      ' 列インデクスを有効に
      If iColIdx < 0 Then iColIdx = 0
      popMenu.Show(Cursor.Position)
    End If
  End Sub
  ''' <summary>
  ''' Menu handlers linked by name in DrDataClean_Load; each simply fills its grid from GridField's
  ''' current row.
  ''' </summary>
  Private Sub GridField_CheckDuplication_Click(sender As System.Object, e As System.EventArgs)
    Call GridCheck_FieldAdd()
  End Sub
  Private Sub GridField_CheckGaiji_Click(sender As System.Object, e As System.EventArgs)
    Call GridCheck2_FieldAdd()
  End Sub
  Private Sub GridField_CheckMailFile_Click(sender As System.Object, e As System.EventArgs)
    Call GridCheck3_FieldAdd()
  End Sub
  Private Sub GridField_CheckDigit_Click(sender As System.Object, e As System.EventArgs)
    Call GridCheck4_FieldAdd()
  End Sub

  Private Sub GridField_MouseDown(ByVal sender As Object, ByVal e As _
     System.Windows.Forms.MouseEventArgs) Handles GridField.MouseDown

    ' Remember the point where the mouse down occurred. 
    ' The DragSize indicates the size that the mouse can move 
    ' before a drag event should be started.                
    Dim dragSize As Size = SystemInformation.DragSize

    ' Create a rectangle using the DragSize, with the mouse position being
    ' at the center of the rectangle.
    dragBox = New Rectangle(e.X - (dragSize.Width \ 2), e.Y - (dragSize.Height \ 2), dragSize.Width, dragSize.Height)
  End Sub
  Private Sub GridField_MouseMove(ByVal sender As Object,
                              ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridField.MouseMove
    ' A drag starts only with the left button held, after a press has set the box and once the
    ' pointer leaves it. Emptying the box stops further moves of the same press from starting
    ' another drag.
    If (e.Button = Windows.Forms.MouseButtons.Left) AndAlso (Not dragBox.IsEmpty) AndAlso Not dragBox.Contains(e.X, e.Y) Then
      dragBox = Rectangle.Empty

    Else
      Return
    End If

    ' Proceed with the drag and drop, passing in the list item.   
    Dim hitInfo As DataGridView.HitTestInfo = GridField.HitTest(e.X, e.Y)
    If Not (hitInfo.RowIndex < 0) Then
      Dim selectedRow As DataGridViewRow = GridField.Rows(hitInfo.RowIndex)
      Dim list As New ArrayList

      For Each col As DataGridViewCell In selectedRow.Cells
        list.Add(col.Value)
      Next

      ' The array of this row's cell values is what GridCheck_DragEnter and GridCheck_DragDrop
      ' look for as Object(). DoDragDrop returns only when the drop has finished or been
      ' cancelled.
      Dim dropEffect As DragDropEffects = GridField.DoDragDrop(list.ToArray(), DragDropEffects.Copy Or DragDropEffects.Move)
    End If
  End Sub

End Class
