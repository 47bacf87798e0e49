''' <summary>
''' Copies report layouts between the program's own database and an Access file the user picks, in
''' either direction, using one form with two lists. Loading reads customMenu to choose the table
''' family (PL tables for "List", SWDataLinkage tables for "Linkage", PP tables otherwise), titles
''' the form and columns from the message XML, and fills listInuse from the local tables. buttonFile
''' picks or creates the file, adds the tables it lacks and fills listTarget from it. Selection
''' handlers enable exactly one of buttonWrite and buttonRead. S_RET_WRITE copies the selected local
''' layouts out and S_RET_READ copies file layouts in, each under a new number one above the highest
''' in the receiving list. A read that reaches the end of its iteration sets sReadCeck, and closing
''' then returns DialogResult.Yes.
''' </summary>
Friend Class dSLayoutReadWrite
    ''' <summary>
    ''' Chooses the table family for every query here: "List" selects the PL tables, "Linkage" the
    ''' SWDataLinkage tables, and any other value, Nothing included, the PP tables. The Load handler
    ''' reads it, so it must be set before the form is shown.
    ''' </summary>
    Public Property customMenu As String = Nothing
    ''' <summary>
    ''' Confirmation or error text for the current action, reloaded from the XML before each use, so
    ''' its contents depend on the last lookup made.
    ''' </summary>
    Dim sMsg As PD_XML_MSGBOX_TYPE = Nothing           ' MSGBOX項目

    ''' <summary>
    ''' Set once at least one read reaches the end of its iteration, including when an Access error
    ''' in the Linkage branch was only reported; FormClosing turns it into DialogResult.Yes so the
    ''' caller can tell local data may have changed.
    ''' </summary>
    Dim sReadCeck As Boolean = False                   ' レイアウト読込チェック

    ''' <summary>
    ''' XML control key used when the write and read confirmation messages are looked up; the Load
    ''' handler switches it to "Linkage" for that menu, so those dialogs take their text from a
    ''' different node.
    ''' </summary>
    Dim S_CTLCLASS As String = "Format"                ' Labelカスタム

    ''' <summary>
    ''' Constructing the form also shows FMMain.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        FMMain.Show()
    End Sub

#Region "レイアウト書出"
    '''=========================================================================
    '''<summary>レイアウト書出</summary>
    Private Sub S_RET_WRITE()
        ' S_RET_WRITE copies each selected listInuse layout into the chosen file, asking first for
        ' each one: the main row, its printer rows and its image table, or the two SWDataLinkage
        ' tables for the Linkage menu. Every copied layout gets a new number and is appended to
        ' listTarget, so later iterations see it when they pick the next number.
        Dim sRetName As String = Nothing                               ' レイアウト名
        Dim iRetNo As Integer = 0                                      ' レイアウトＮｏ
        Dim sPName As String = Nothing                                 ' printer名
        Dim sPPName As String = Nothing                                ' ppパス名
        Dim sImgName As String = Nothing                               ' 登録イメージ名
        Dim sMenuName As String = Nothing                              ' 読書アクセスメニュー名
        Dim iForm As Integer = 0

        ' データ取得
        Select Case customMenu
            ' Maps customMenu to the layout table, the printer settings table and the image table
            ' prefix; "Linkage" falls to Case Else here, but its branch below never uses these
            ' names.
            Case "List"
                sPName = "PLTable"
                sPPName = "PLPrinter"
                sImgName = "PLImg"
                sMenuName = "List"
            Case Else
                sPName = "PPTable"
                sPPName = "PPPrinter"
                sImgName = "PPImg"
                sMenuName = "Form"
        End Select

        ' メッセージの取得
        sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name,
                                "Control" & PF_XMLSTRING_INDEX(S_CTLCLASS), "Item" & PF_XMLSTRING_INDEX("buttonWrite"), "MsgBox" & PF_XMLSTRING_INDEX("Run"),
                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '選択された項目名の配列を作成
        For iCnt2 As Integer = 0 To listInuse.SelectedItems.Count - 1
            ' Column layout of both lists: Text holds the layout number and SubItems(1) the layout
            ' name.
            sRetName = listInuse.SelectedItems(iCnt2).SubItems(1).Text

            ' 書込確認メッセージ
            Select Case MsgBox(sMsg.sMSGTEXT.Replace("_NAME_", sRetName), sMsg.sMSGSTYLE, sMsg.sMSGTITLE)
                ' Cancel ends the whole run, so later selections are not copied, but layouts
                ' already copied stay in the file and in the list.
                Case MsgBoxResult.Cancel
                    Exit Sub
                ' No skips only this layout and asks about the next selected one.
                Case MsgBoxResult.No
                    Continue For
            End Select

            ' The number shown in the list is the source key; CInt throws on text that is not
            ' numeric.
            iRetNo = CInt(listInuse.SelectedItems(iCnt2).Text)

            ' New number = highest number in listTarget + 1. For example, with 3, 7 and 5 listed,
            ' iForm becomes 8. iForm is not reset between selections, but the item added at the
            ' end of each pass makes the next maximum equal to it, so a second layout gets 9.
            For iCnt3 As Integer = 0 To listTarget.Items.Count - 1
                If iForm < CInt(listTarget.Items(iCnt3).Text) Then iForm = CInt(listTarget.Items(iCnt3).Text)
            Next iCnt3
            iForm += 1

            ' The file path is read again on each pass from the text box that buttonFile_Click
            ' fills.
            Dim sMdbName As String = textMdbName.Text


            ' 同じmdb、違う表への書込
            If "Linkage" = customMenu Then
                Try
                    PD_SQLWORK = "Insert Into SWDataLinkage ( LinkageNo, LinkageName, LinkagePath, LinkageTimeStamp, LinkageType, LinkageFieldDelimiter, LinkageTextDelimiter, LinkageHeader, LinkageWriting, LinkageComment, LinkageCode ) In '" & sMdbName.Replace("'", "''") & "' "
                    PD_SQLWORK &= "Select " & iForm.ToString & " As Ct, LinkageName, LinkagePath, LinkageTimeStamp, LinkageType, LinkageFieldDelimiter, LinkageTextDelimiter, LinkageHeader, LinkageWriting, LinkageComment, LinkageCode "
                    PD_SQLWORK &= "From SWDataLinkage "
                    PD_SQLWORK &= "Where LinkageNo = " & iRetNo
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                    ' Field rows are copied under the same new LinkageNo and keep their
                    ' LinkageOrder values, so the field sequence is preserved.
                    PD_SQLWORK = "Insert Into SWDataLinkageField  ( LinkageNo, LinkageOrder, LinkageField, LinkageCharacter,LinkageFullHalf, LinkageDigit, LinkageType, LinkageValue ) In '" & sMdbName.Replace("'", "''") & "' "
                    PD_SQLWORK &= "Select " & iForm.ToString & " As Cnt, LinkageOrder, LinkageField, LinkageCharacter, LinkageFullHalf, LinkageDigit, LinkageType, LinkageValue "
                    PD_SQLWORK &= "From SWDataLinkageField "
                    PD_SQLWORK &= "Where LinkageNo = " & iRetNo & " "
                    PD_SQLWORK &= "Order By LinkageOrder "
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                Catch ex As Exception
                    ' On an error the message is shown and the loop continues, so the layout is
                    ' still added to listTarget.
                    MsgBox(Name & "/S_RET_WRITE Error" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, PD_APPTITLE)
                End Try

            Else
                ' mdb取得
                Dim connection As New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sMdbName)
                Dim command As New OleDb.OleDbCommand
                Dim builder As New OleDb.OleDbCommandBuilder

                PD_SQLWORK = "Select * From " & sPName & " Order by FormNo"
                Dim Adapter As New OleDb.OleDbDataAdapter(PD_SQLWORK, connection)
                Dim Dt_Table As New DataTable
                Dim DRow As DataRow

                ' Dt_Table holds every row of the target file's table, and Dt_Tbl holds the single
                ' source row read through the shared PD_connection_DATA.
                Adapter.Fill(Dt_Table)
                PD_SQLWORK = "Select * From " & sPName & " Where FormNo=" & iRetNo
                Dim Adp_Table As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                Dim Dt_Tbl As New DataTable
                Adp_Table.Fill(Dt_Tbl)

                ' With no source row, nothing is written for the main table. Otherwise the new row
                ' takes every target column except ID (left for the file to number) and FormNo
                ' (set to iForm), copied by name from the source. A target column missing in the
                ' source throws.
                If Dt_Tbl.Rows.Count > 0 Then
                    DRow = Dt_Table.NewRow
                    For iCnt As Integer = 0 To Dt_Table.Columns.Count - 1
                        If "ID" = Dt_Table.Columns(iCnt).ColumnName Then Continue For
                        If "FormNo" = Dt_Table.Columns(iCnt).ColumnName Then
                            DRow("FormNo") = iForm
                        Else
                            DRow(Dt_Table.Columns(iCnt).ColumnName) = Dt_Tbl.Rows(0)(Dt_Table.Columns(iCnt).ColumnName)
                        End If
                    Next iCnt
                    Dt_Table.Rows.Add(DRow)
                    ' OleDbCommandBuilder generates the INSERT from the adapter's select; Update
                    ' writes only rows in the Added state, so the existing rows loaded in Fill are
                    ' left untouched.
                    Dt_Table.Rows(Dt_Table.Rows.Count - 1).EndEdit()
                    builder = New OleDb.OleDbCommandBuilder(Adapter)
                    Adapter.Update(Dt_Table)
                End If

                ' Same copy for the printer settings, which can have several rows per layout: each
                ' source row, read in SettingNo order, becomes a new target row with PFormNo set
                ' to iForm.
                PD_SQLWORK = "Select * From " & sPPName
                Adapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, connection)
                Dt_Table = New DataTable
                Adapter.Fill(Dt_Table)
                PD_SQLWORK = "Select * From " & sPPName & " Where PFormNo=" & iRetNo & " Order By SettingNo"
                Adp_Table = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                Dt_Tbl = New DataTable
                Adp_Table.Fill(Dt_Tbl)

                If Dt_Tbl.Rows.Count > 0 Then
                    For iRow As Integer = 0 To Dt_Tbl.Rows.Count - 1
                        DRow = Dt_Table.NewRow
                        For iCnt As Integer = 0 To Dt_Table.Columns.Count - 1
                            If "ID" = Dt_Table.Columns(iCnt).ColumnName Then Continue For
                            If "PFormNo" = Dt_Table.Columns(iCnt).ColumnName Then
                                DRow("PFormNo") = iForm
                            Else
                                DRow(Dt_Table.Columns(iCnt).ColumnName) = Dt_Tbl.Rows(iRow)(Dt_Table.Columns(iCnt).ColumnName)
                            End If
                        Next iCnt
                        Dt_Table.Rows.Add(DRow)
                    Next iRow

                    ' EndEdit on the last row only; rows added with Rows.Add are already in the
                    ' Added state that Update acts on.
                    Dt_Table.Rows(Dt_Table.Rows.Count - 1).EndEdit()
                    builder = New OleDb.OleDbCommandBuilder(Adapter)
                    Adapter.Update(Dt_Table)
                End If

                ' If neither table had source rows, this disposes the builder created unattached
                ' at the top of the branch.
                builder.Dispose()
                Dt_Table.Dispose()
                Adapter.Dispose()

                ' SELECT INTO creates the image table in the file, naming it from the five-digit
                ' padded number: copying layout 3 to 8 reads PLImg00003 and creates PLImg00008 for
                ' the List menu. An existing table of that name makes the statement fail.
                PD_SQLWORK = "Select * Into " & sImgName & Format(iForm, "00000") & " In '" & sMdbName.Replace("'", "''") & "' From " & sImgName & Format(iRetNo, "00000")
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                Try

                    ' SELECT INTO carries no key, so AutoNo is made the primary key through a
                    ' direct connection to the file; any failure is ignored and the connection
                    ' closed.
                    PD_SQLWORK = "ALTER TABLE " & sImgName & Format(iForm, "00000") & " ADD CONSTRAINT AutoNo PRIMARY KEY (AutoNo);"
                    command.Connection = connection
                    connection.Open()

                    command.CommandText = PD_SQLWORK
                    command.ExecuteNonQuery()
                    connection.Close()
                Catch ex As Exception
                    If connection.State = ConnectionState.Open Then
                        connection.Close()
                    End If
                End Try

                command.Dispose()
                connection.Dispose()
            End If

            ' Assigning the Integer to Text converts it implicitly, so the new entry shows the
            ' number just used.
            Dim item = New ListViewItem()
            item.Text = iForm
            item.SubItems.Add(sRetName)
            listTarget.Items.Add(item)
        Next iCnt2

    End Sub

#End Region

#Region "レイアウト読込"
    '''=========================================================================
    ''' <summary>レイアウト読込</summary>
    Private Sub S_RET_READ()
        ' S_RET_READ mirrors S_RET_WRITE in the other direction: each selected listTarget layout
        ' is copied from the file into the local tables under a new number one above the highest
        ' in listInuse, appended to listInuse, and marks sReadCeck.
        Dim sRetName As String = Nothing                               ' レイアウト名
        Dim iRetNo As Integer = 0                                      ' レイアウトＮｏ
        Dim sPName As String = Nothing                                 ' printer名
        Dim sPPName As String = Nothing                                ' ppパス名
        Dim sImgName As String = Nothing                               ' 登録イメージ名
        Dim sMenuName As String = Nothing                              ' 読書アクセスメニュー名
        Dim iForm As Integer = 0

        ' データ取得
        Select Case customMenu
            Case "List"
                sPName = "PLTable"
                sPPName = "PLPrinter"
                sImgName = "PLImg"
                sMenuName = "List"
            Case Else
                sPName = "PPTable"
                sPPName = "PPPrinter"
                sImgName = "PPImg"
                sMenuName = "Form"
        End Select
        ' メッセージの取得
        sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name,
                                "Control" & PF_XMLSTRING_INDEX(S_CTLCLASS), "Item" & PF_XMLSTRING_INDEX("buttonRead"), "MsgBox" & PF_XMLSTRING_INDEX("Run"),
                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        '選択された項目名の配列を作成
        For iCnt2 As Integer = 0 To listTarget.SelectedItems.Count - 1
            ' Same list layout as listInuse: number in Text, name in SubItems(1).
            sRetName = listTarget.SelectedItems(iCnt2).SubItems(1).Text

            ' 書込確認メッセージ
            Select Case MsgBox(sMsg.sMSGTEXT.Replace("_NAME_", sRetName), sMsg.sMSGSTYLE, sMsg.sMSGTITLE)
                ' Cancel stops the remaining reads, but earlier ones stay applied and sReadCeck
                ' keeps the value they set.
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.No
                    Continue For
            End Select

            ' Key of the layout in the chosen file.
            iRetNo = CInt(listTarget.SelectedItems(iCnt2).Text)

            ' Example: listInuse holding 1, 2 and 4 gives iForm 5.
            For iCnt3 As Integer = 0 To listInuse.Items.Count - 1
                If iForm < CInt(listInuse.Items(iCnt3).Text) Then iForm = CInt(listInuse.Items(iCnt3).Text)
            Next iCnt3
            iForm += 1

            Dim sMdbName As String = textMdbName.Text

            ' 同じDB,違う表への書込
            If "Linkage" = customMenu Then
                Try
                    PD_SQLWORK = "Insert Into SWDataLinkage ( LinkageNo, LinkageName, LinkagePath, LinkageTimeStamp, LinkageType, LinkageFieldDelimiter, LinkageTextDelimiter, LinkageHeader, LinkageWriting, LinkageComment, LinkageCode ) "
                    PD_SQLWORK &= "Select " & iForm.ToString & " As Ct, LinkageName, LinkagePath, LinkageTimeStamp, LinkageType, LinkageFieldDelimiter, LinkageTextDelimiter, LinkageHeader, LinkageWriting, LinkageComment, LinkageCode "
                    PD_SQLWORK &= "From SWDataLinkage In '" & sMdbName.Replace("'", "''") & "' "
                    PD_SQLWORK &= "Where LinkageNo = " & iRetNo
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                    PD_SQLWORK = "Insert Into SWDataLinkageField ( LinkageNo, LinkageOrder, LinkageField, LinkageCharacter,LinkageFullHalf, LinkageDigit, LinkageType, LinkageValue ) "
                    PD_SQLWORK &= "Select " & iForm.ToString & " As Cnt, LinkageOrder, LinkageField, LinkageCharacter, LinkageFullHalf, LinkageDigit, LinkageType, LinkageValue "
                    PD_SQLWORK &= "From SWDataLinkageField In '" & sMdbName.Replace("'", "''") & "' "
                    PD_SQLWORK &= "Where LinkageNo = " & iRetNo & " "
                    PD_SQLWORK &= "Order By LinkageOrder "
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                Catch ex As Exception
                    ' Continue For skips adding the list item and setting sReadCeck for this
                    ' layout, unlike the write, but a main row inserted before the failure
                    ' remains.
                    MsgBox(Name & "/S_RET_READ Error" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, PD_APPTITLE)
                    Continue For
                End Try

            Else
                ' mdb取得
                Dim connection As New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sMdbName)
                Dim command As New OleDb.OleDbCommand
                Dim builder As New OleDb.OleDbCommandBuilder

                PD_SQLWORK = "Select * From " & sPName & " Where FormNo=" & iRetNo & " Order by FormNo"
                Dim Adapter As New OleDb.OleDbDataAdapter(PD_SQLWORK, connection)
                Dim Dt_Table As New DataTable
                Dim DRow As DataRow

                Adapter.Fill(Dt_Table)
                PD_SQLWORK = "Select * From " & sPName
                Dim Adp_Table As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                Dim Dt_Tbl As New DataTable
                Adp_Table.Fill(Dt_Tbl)

                ' The new row is built against the local table but takes its column names from the
                ' file's table, so each file column must exist locally; ID is skipped and FormNo
                ' becomes iForm.
                If Dt_Table.Rows.Count > 0 Then
                    DRow = Dt_Tbl.NewRow
                    For iCnt As Integer = 0 To Dt_Table.Columns.Count - 1
                        If "ID" = Dt_Table.Columns(iCnt).ColumnName Then Continue For
                        If "FormNo" = Dt_Table.Columns(iCnt).ColumnName Then
                            DRow("FormNo") = iForm
                        Else
                            DRow(Dt_Table.Columns(iCnt).ColumnName) = Dt_Table.Rows(0)(Dt_Table.Columns(iCnt).ColumnName)
                        End If
                    Next iCnt
                    Dt_Tbl.Rows.Add(DRow)
                    Dt_Tbl.Rows(Dt_Tbl.Rows.Count - 1).EndEdit()
                    ' The builder is bound to the local adapter, so Update inserts into the
                    ' program's database over PD_connection_DATA.
                    builder = New OleDb.OleDbCommandBuilder(Adp_Table)
                    Adp_Table.Update(Dt_Tbl)
                End If

                ' All printer rows of the source layout are read from the file in SettingNo order
                ' and appended locally under PFormNo = iForm.
                PD_SQLWORK = "Select * From " & sPPName & " Where PFormNo=" & iRetNo & " Order By SettingNo"
                Adapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, connection)
                Dt_Table = New DataTable
                Adapter.Fill(Dt_Table)
                PD_SQLWORK = "Select * From " & sPPName
                Adp_Table = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                Dt_Tbl = New DataTable
                Adp_Table.Fill(Dt_Tbl)

                If Dt_Table.Rows.Count > 0 Then
                    For iRow As Integer = 0 To Dt_Table.Rows.Count - 1
                        DRow = Dt_Tbl.NewRow
                        For iCnt As Integer = 0 To Dt_Table.Columns.Count - 1
                            If "ID" = Dt_Table.Columns(iCnt).ColumnName Then Continue For
                            If "PFormNo" = Dt_Table.Columns(iCnt).ColumnName Then
                                DRow("PFormNo") = iForm
                            Else
                                DRow(Dt_Table.Columns(iCnt).ColumnName) = Dt_Table.Rows(iRow)(Dt_Table.Columns(iCnt).ColumnName)
                            End If
                        Next iCnt
                        Dt_Tbl.Rows.Add(DRow)
                    Next iRow

                    Dt_Tbl.Rows(Dt_Tbl.Rows.Count - 1).EndEdit()
                    builder = New OleDb.OleDbCommandBuilder(Adp_Table)
                    Adp_Table.Update(Dt_Tbl)

                End If

                builder.Dispose()
                Dt_Table.Dispose()
                Adapter.Dispose()

                ' Creates the local image table from the file's table, for example PPImg00002 in
                ' the file becomes PPImg00005 locally; it fails if that name already exists.
                PD_SQLWORK = "Select * Into " & sImgName & Format(iForm, "00000") & " From " & sImgName & Format(iRetNo, "00000") & " In '" & sMdbName.Replace("'", "''") & "'"
                PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                Try

                    ' The primary key is added through PF_EXECUTENONQUERY against the local
                    ' database; any exception is discarded.
                    PD_SQLWORK = "ALTER TABLE " & sImgName & Format(iForm, "00000") & " ADD CONSTRAINT AutoNo PRIMARY KEY (AutoNo);"
                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
                Catch ex As Exception
                End Try
                command.Dispose()
                connection.Dispose()
            End If

            ' The new local layout appears in listInuse, and its number feeds the next iteration's
            ' maximum.
            Dim item = New ListViewItem()
            item.Text = iForm
            item.SubItems.Add(sRetName)
            listInuse.Items.Add(item)

            ' Only reached when the iteration runs to the end, so a read skipped with No leaves
            ' the flag unchanged.
            sReadCeck = True
        Next iCnt2

    End Sub

#End Region

#Region "処理選択"

    '=========================================================================
    '	処理名	: buttonFile_Click
    '	機能	: 対象データ(mdb)の選択
    '	返り値	: なし
    '	引数	: ByVal eventSender As System.Object
    '	       : ByVal eventArgs As System.EventArgs
    '	稼働	: 
    '=========================================================================
    Private Sub buttonFile_Click(eventSender As Object, eventArgs As EventArgs) Handles buttonFile.Click

        'MDBファイル選択のダイヤログ
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        ' CheckFileExists is off, so the user can type a new file name; that file is created below
        ' after confirmation.
        ofd.AddExtension = True
        ofd.DefaultExt = "mdb"
        ofd.CheckFileExists = False
        ofd.Filter = "mdbファイル(*.mdb)|*.mdb"
        ofd.InitialDirectory = PD_SYSTEM_SETTING.sWorkFolder
        If ofd.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then
            Return
        End If

        Dim file_Name As String = ofd.FileName

        ' For a missing file the user is asked first; No returns without changing the current file
        ' or list.
        If PF_FILEEXISTS(file_Name) = False Then '対象mdbファイルが存在しない場合、作成する
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonFile"), "MsgBox" & PF_XMLSTRING_INDEX("FileNothing"),
                                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            If MsgBoxResult.No = MsgBox(sMsg.sMSGTEXT.Replace("_FILENAME_", file_Name), sMsg.sMSGSTYLE, sMsg.sMSGTITLE) Then Exit Sub
            'MDB(ACCESSファイルの作成)
            Dim engine As Microsoft.Office.Interop.Access.Dao.DBEngine = New Microsoft.Office.Interop.Access.Dao.DBEngine()

            ' Creates an empty Access database in the Jet 4.0 format, then closes it so the OLE DB
            ' connection below can open the file.
            Dim db As Microsoft.Office.Interop.Access.Dao.Database = engine.CreateDatabase(file_Name, ";LANGID=0x0411;CP=932;COUNTRY=0", Microsoft.Office.Interop.Access.Dao.DatabaseTypeEnum.dbVersion40)
            db.Close()

            db = Nothing
            engine = Nothing

        End If


        ' Opening and closing once checks that the provider can read the file; on failure the
        ' "MdbNothing" message is shown and the handler exits, keeping the previous file
        ' selection.
        Dim connection As New OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & file_Name)
        Try
            If Not connection.State = ConnectionState.Open Then
                connection.Open()
            End If
            connection.Close()
        Catch ex As Exception
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonFile"), "MsgBox" & PF_XMLSTRING_INDEX("MdbNothing"),
                                              Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(sMsg.sMSGTEXT.Replace("_FILENAME_", file_Name), sMsg.sMSGSTYLE, sMsg.sMSGTITLE)
            connection.Dispose()
            Exit Sub
        End Try

        Dim command As New OleDb.OleDbCommand
        command.Connection = connection

        Dim PTableName As String = Nothing
        Dim PPrinterName As String = Nothing
        ' Same family mapping as the copy routines, except that "Linkage" gets its own two tables
        ' here.
        Select Case customMenu
            Case "Linkage"
                PTableName = "SWDataLinkage"
                PPrinterName = "SWDataLinkageField"
            Case "List"
                PTableName = "PLTable"
                PPrinterName = "PLPrinter"
            Case Else
                PTableName = "PPTable"
                PPrinterName = "PPPrinter"
        End Select

        ' When the file lacks the layout table, both tables are created with SELECT INTO from the
        ' local ones. The ID Is Null filter copies the columns with only the rows whose ID is
        ' null, and the missing primary keys are added next, with any error ignored.
        If PF_TABLEEXISTS(PTableName, 3, connection, False) = False Then
            PD_SQLWORK = "SELECT * INTO " & PTableName & " In '" & file_Name.Replace("'", "''") & "' From " & PTableName & " Where ID Is Null;"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

            PD_SQLWORK = "SELECT * INTO " & PPrinterName & " In '" & file_Name.Replace("'", "''") & "' From " & PPrinterName & " Where ID Is Null;"
            PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)
            Try
                If Not connection.State = ConnectionState.Open Then connection.Open()

                PD_SQLWORK = "Alter Table " & PTableName & " add CONSTRAINT ID PRIMARY KEY (ID)"
                command.CommandText = PD_SQLWORK
                command.ExecuteNonQuery()
                PD_SQLWORK = "Alter Table " & PPrinterName & " add CONSTRAINT ID PRIMARY KEY (ID)"
                command.CommandText = PD_SQLWORK
                command.ExecuteNonQuery()
                connection.Close()
            Catch ex As Exception
            End Try
        End If

        ' The file is accepted only after these checks: the path goes into the text box that both
        ' copy routines read, and listTarget is rebuilt from the file.
        textMdbName.Text = file_Name
        listTarget.Items.Clear()

        Dim item = New ListViewItem()
        If "Linkage" = customMenu Then
            ' Linkage columns are aliased to FormNo and FormName so the reader loop below reads
            ' the same names for every menu.
            PD_SQLWORK = "Select LinkageNo As FormNo, LinkageName As FormName From SWDataLinkage  Order By LinkageNo"
        Else
            PD_SQLWORK = "Select * From " & PTableName & " Order By FormNo"
        End If

        Dim Dt_Table As New DataTable
        Dim Adapter As New OleDb.OleDbDataAdapter(PD_SQLWORK, connection)

        If Not connection.State = ConnectionState.Open Then
            connection.Open()
        End If
        command.CommandText = PD_SQLWORK
        ' The reader fills listTarget in number order; with an empty table the list stays cleared.
        Dim dr As OleDb.OleDbDataReader = command.ExecuteReader
        If dr.HasRows Then
            Do While dr.Read
                item = New ListViewItem
                item.Text = dr("FormNo").ToString
                item.SubItems.Add(dr("FormName").ToString)
                listTarget.Items.Add(item)
            Loop
        End If

        connection.Close()

        command.Dispose()
        connection.Dispose()

    End Sub

    ''' <summary>
    ''' Returns Yes to the caller only when a read reached the end of its iteration; otherwise the
    ''' dialog result is left as it is.
    ''' </summary>
    Private Sub dSLayoutReadWrite_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If sReadCeck Then DialogResult = DialogResult.Yes
    End Sub

    '	処理名	: dSLayoutReadWrite_Load
    '	機能	: フォームロード時の処理
    '	返り値	: なし
    '	引数	: ByVal eventSender As System.Object
    '	       : ByVal eventArgs As System.EventArgs
    '	稼働	: 
    '=========================================================================
    Private Sub frmMaskPrnInOut_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        ' Font and title come from program settings and the XML; the title node is keyed by
        ' customMenu, so each menu gets its own caption.
        Font = PD_FONT_POPUP

        ' XMLファイルよりタイトルを取得する
        Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Form",
                                                        "Text" & PF_XMLSTRING_INDEX(customMenu),
                                                        Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        ' Must come before any write or read, because S_CTLCLASS picks the XML node for their
        ' confirmation messages.
        If "Linkage" = customMenu Then S_CTLCLASS = "Linkage"

        ' XMLファイルよりコントロールの初期値をセットする
        If Not PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Name, Me, ToolTip1, customMenu) Then
            ' A failed control setup only shows an error; loading continues.
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"),
                                                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Name & ")")
        End If

        ' sTitle and iSize are shared across all fields of both lists, so a Field without Text or
        ' Digit keeps the previous field's value.
        Dim sTitle As String = Nothing                           ' タイトル保管
        Dim iSize As Integer = 0                                ' サイズ保管
        Dim xmlFields As Xml.XmlNodeList

        If "Linkage" = customMenu Then
            xmlFields = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "ListView" & PF_XMLSTRING_INDEX("LinkageTarget"), "Field",
                                           Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            xmlFields = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "ListView" & PF_XMLSTRING_INDEX("listTarget"), "Field",
                                           Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        ' Each XML Field sets the header of the column at the same index, and a Digit of 0 hides
        ' the column by setting its width to 0. The XML must not list more fields than the
        ' ListView has columns, or the indexer throws.
        If 0 < xmlFields.Count Then
            For iCN1 As Integer = 0 To xmlFields.Count - 1
                For iCN2 As Integer = 0 To xmlFields(iCN1).ChildNodes.Count - 1
                    Select Case xmlFields(iCN1).ChildNodes(iCN2).Name
                        Case "Text"
                            sTitle = xmlFields(iCN1).ChildNodes(iCN2).InnerText
                        Case "Digit"
                            iSize = CInt(xmlFields(iCN1).ChildNodes(iCN2).InnerText)
                    End Select
                Next iCN2

                ' A nonzero Digit leaves the designer width unchanged; it is not applied as a
                ' size.
                listTarget.Columns(iCN1).Text = sTitle
                If iSize = 0 Then listTarget.Columns(iCN1).Width = 0

            Next iCN1
        End If

        If "Linkage" = customMenu Then
            xmlFields = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "ListView" & PF_XMLSTRING_INDEX("LinkageInuse"), "Field",
                                           Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Else
            xmlFields = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "ListView" & PF_XMLSTRING_INDEX("listInuse"), "Field",
                                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If
        ' Same header setup for listInuse from its own XML node.
        If 0 < xmlFields.Count Then
            For iCN1 As Integer = 0 To xmlFields.Count - 1
                For iCN2 As Integer = 0 To xmlFields(iCN1).ChildNodes.Count - 1
                    Select Case xmlFields(iCN1).ChildNodes(iCN2).Name
                        Case "Text"
                            sTitle = xmlFields(iCN1).ChildNodes(iCN2).InnerText
                        Case "Digit"
                            iSize = CInt(xmlFields(iCN1).ChildNodes(iCN2).InnerText)
                    End Select
                Next iCN2

                listInuse.Columns(iCN1).Text = sTitle
                If iSize = 0 Then listInuse.Columns(iCN1).Width = 0

            Next iCN1
        End If

        ' Fills listInuse from the local database with the same FormNo/FormName shape as
        ' listTarget; Linkage uses aliases to get those names.
        Select Case customMenu
            Case "Linkage"
                PD_SQLWORK = "Select LinkageNo As FormNo, LinkageName as FormName From SWDataLinkage Order By LinkageNo"
            Case "List"
                PD_SQLWORK = "Select * From PLTable Order By FormNo"
            Case Else
                PD_SQLWORK = "Select * From PPTable Order By FormNo"
        End Select
        Dim item = New ListViewItem()
        Dim Dt_Table As New DataTable
        Dim Adapter As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Adapter.Fill(Dt_Table)
        If Dt_Table.Rows.Count > 0 Then
            For ict As Integer = 0 To Dt_Table.Rows.Count - 1
                item = New ListViewItem
                item.Text = Dt_Table.Rows(ict)("FormNo").ToString
                item.SubItems.Add(Dt_Table.Rows(ict)("FormName").ToString)
                listInuse.Items.Add(item)
            Next ict
        End If
        Adapter.Dispose()

        ' The client area is sized to reach 15 pixels beyond listInuse's right and bottom edges,
        ' so the layout follows the designer's placement of that list.
        ClientSize = New Size(listInuse.Right + 15, listInuse.Bottom + 15)
        StartPosition = FormStartPosition.CenterParent

    End Sub
#End Region

#Region "ボタン処理"

    '=========================================================================
    '	処理名	: buttonClose_Click
    '	機能	: 閉じる
    '	返り値	: なし
    '	引数	: ByVal eventSender As System.Object
    '	       : ByVal eventArgs As System.EventArgs
    '	稼働	: 
    '=========================================================================
    Private Sub buttonClose_Click(sender As Object, e As EventArgs) Handles buttonClose.Click
        ' Closing goes through FormClosing, which sets the result from sReadCeck.
        Me.Close()
    End Sub

#End Region

#Region "listBoxフォーカス制御"
    '=========================================================================
    '	処理名	: listInuse_GotFocus
    '	機能	: ファイル名取得時のファンクション定義
    '	返り値	: なし
    '	引数	: ByVal sender As System.Object
    '	       : ByVal e As System.EventArgs
    '	稼働	: 
    '=========================================================================
    Private Sub listInuse_GotFocus(sender As Object, e As EventArgs) Handles listInuse.GotFocus
        '選択されている場合は画面を戻す
        If listInuse.HideSelection = True Then
            ' Only the list with focus shows its selection, which matches which of the write and
            ' read buttons is enabled.
            listInuse.HideSelection = False
            listTarget.HideSelection = True
        End If
    End Sub


    '=========================================================================
    '	処理名	: listInuse_SelectedIndexChanged
    '	機能	: ファイル名取得時のファンクション定義
    '	返り値	: なし
    '	引数	: ByVal sender As System.Object
    '	       : ByVal e As System.EventArgs
    '	稼働	: 
    '=========================================================================
    Private Sub listInuse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listInuse.SelectedIndexChanged
        ' Comparing Text to Nothing is true for an empty string in VB, so the write button stays
        ' disabled until a file has been chosen.
        If textMdbName.Text = Nothing Then Exit Sub

        '項目が選択された場合、ボタンの使用可

        '書込ボタンの制御
        If listInuse.SelectedItems.Count > 0 Then
            ' Selecting in listInuse enables only writing; clearing the selection leaves the
            ' buttons as they were.
            buttonWrite.Enabled = True
            buttonRead.Enabled = False
        End If

    End Sub


    '=========================================================================
    '	処理名	: listTarget_GotFocus
    '	機能	: ファイル名取得時のファンクション定義
    '	返り値	: なし
    '	引数	: ByVal sender As System.Object
    '	       : ByVal e As System.EventArgs
    '	稼働	: 
    '=========================================================================
    Private Sub listTarget_GotFocus(sender As Object, e As EventArgs) Handles listTarget.GotFocus
        '選択されている場合は画面を戻す
        If listTarget.HideSelection = True Then
            ' Mirror of listInuse_GotFocus: the selection is shown only in listTarget.
            listInuse.HideSelection = True
            listTarget.HideSelection = False
        End If
    End Sub

    '=========================================================================
    '	処理名	: listTarget_SelectedIndexChanged
    '	機能	: ファイル名取得時のファンクション定義
    '	返り値	: なし
    '	引数	: ByVal sender As System.Object
    '	       : ByVal e As System.EventArgs
    '	稼働	: 
    '=========================================================================
    Private Sub listTarget_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listTarget.SelectedIndexChanged

        '項目が選択された場合、ボタンの使用可
        If listTarget.SelectedItems.Count > 0 Then
            '書込ボタンの制御
            buttonWrite.Enabled = False
            ' No file check is needed here, because listTarget has items only after
            ' buttonFile_Click accepted a file.
            buttonRead.Enabled = True
        End If

    End Sub
#End Region

#Region "Button制御"
    '=========================================================================
    '	処理名	: buttonWrite_Click
    '	機能	: ファイル名取得時のファンクション定義
    '	返り値	: なし
    '	引数	: ByVal sender As System.Object
    '	       : ByVal e As System.EventArgs
    '	稼働	: 
    '=========================================================================
    Private Sub buttonWrite_Click(sender As Object, e As EventArgs) Handles buttonWrite.Click

        ' Copies the selected listInuse layouts out to the chosen file.
        S_RET_WRITE()

    End Sub


    Private Sub buttonRead_Click(sender As Object, e As EventArgs) Handles buttonRead.Click

        ' Copies the selected listTarget layouts into the local database.
        S_RET_READ()

    End Sub

#End Region
End Class
