' Lets the user pick a source folder and a save folder, then either start a batch operation on
' them or write a settings report of one folder's databases to a CSV file. Load localizes the
' title, captions, tooltips and combo lists from an XML message file. It stores that file's path
' in strXmlFile, and every handler later uses that path for its message boxes, so Load must run
' before any button is used. The Convert, Migration, VerClear and PaperReset handlers only
' validate the folders and their list files. They then hand the folders and an operation name to a
' modal dRCProgres dialog. The two report handlers query databases directly through OLE DB, each
' walking the databases named in its folder's list file.
Imports System.IO
Imports System.Data.OleDb
Imports MiteNor.basConst
Imports MiteNor.basXML
Imports MiteNor.basFile
Imports MiteNor.basOledb
Imports System.Text
Imports System.Xml

Public Class fRConvert
#Region "定数・変数"
    ''' <summary>
    ''' Path of the XML message file, set once in Form1_Load and read by every handler whenever it
    ''' looks up a caption or a message box, so no lookup has a file to read until Load has run.
    ''' </summary>
    Dim strXmlFile As String = ""                                               'MiteNorのxmlファイル

#End Region
#Region "フォーム処理"
    '***************************************************************************
    '*
    '*  機能        : フォームロード
    '*
    '*  対象        : Form
    '*
    '***************************************************************************
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim Version As FileVersionInfo
        ' Reads the version resource of the running executable file on disk, so the title shows
        ' the FileVersion recorded in that file rather than the assembly version attribute.
        Version = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)

        ' PD_FILEVERSION lives outside this form; it gets the "Ver:" prefix here, and the title
        ' below wraps it in parentheses after the localized caption.
        PD_FILEVERSION = "Ver:" & Version.FileVersion.ToString

        ' The message file is looked for next to the executable first; only when it is not there
        ' does the code fall back to a fixed absolute path, which is taken without a further
        ' existence check, so later lookups read whichever path was chosen.
        If PF_FILEEXISTS(My.Application.Info.DirectoryPath & "\TorbenorRun.xml") = True Then
            strXmlFile = My.Application.Info.DirectoryPath & "\TorbenorRun.xml"
        Else
            strXmlFile = "C:\VS2013\APNet\bin\TorbenorRun.xml"
        End If
        ' The caption comes from this form's Name under the Form/Text node of DspMessage, with the
        ' version appended; a caption "X" becomes "X(Ver:…)". This lookup sits before the Try, so
        ' an exception from it is not handled by the Catch below.
        Me.Text = PF_GETXMLSELECTNODES(strXmlFile, "DspMessage", Me.Name, "Form", "Text").InnerText & "(" & PD_FILEVERSION & ")"
        ' Starts from the system menu font and enlarges it by ten percent; a 9-point menu font
        ' gives a 9.9-point form font, which controls without a font of their own inherit.
        Me.Font = SystemFonts.MenuFont
        Me.Font = New Font(Me.Font.Name, Me.Font.Size * 1.1)

        Try
            Dim Xe As XmlElement
            Dim Items As XmlNodeList
            ' Only the form's direct children are visited; controls placed inside containers such
            ' as panels or group boxes are not reached by this loop and keep their designer text.
            For Each c As Control In Me.Controls
                ' Each control's entry is found by an Item node name built from PF_XMLSTRING_INDEX
                ' of the control's Name, under this form's Control section; a control with no
                ' entry yields an empty list and is left untouched.
                Items = PF_GETXMLSELECTNODELIST(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX(c.Name))
                If Items.Count > 0 Then
                    Dim yi As Short
                    Dim yj As Short
                    ' Only the first matching node is used; its children are dispatched by element
                    ' name, and child elements with names not listed in the Select are ignored.
                    For yi = 0 To Items(0).ChildNodes.Count - 1
                        Select Case Items(0).ChildNodes(yi).Name
                            Case "Text"
                                c.Text = Items(0).ChildNodes(yi).InnerText
                            Case "ToolTip"
                                ToolTip1.SetToolTip(c, Items(0).ChildNodes(yi).InnerText)
                            ' Appends one CL_COMBOCOLUMN per child, pairing the child's Index
                            ' attribute with its text, after any items the designer already placed
                            ' in the list. DirectCast requires the control to be a ComboBox; any
                            ' other control makes the cast throw, and the Catch below takes over.
                            Case "ComboBoxList"
                                For yj = 0 To Items(0).ChildNodes(yi).ChildNodes.Count - 1
                                    Xe = Items(0).ChildNodes(yi).ChildNodes(yj)
                                    DirectCast(c, ComboBox).Items.Add(New CL_COMBOCOLUMN(Xe.GetAttribute("Index"), Items(0).ChildNodes(yi).ChildNodes(yj).InnerText))
                                Next
                            Case "ToolTip"
                                ToolTip1.SetToolTip(c, Items(0).ChildNodes(yi).InnerText)

                        End Select
                    Next
                End If
            Next
        Catch ex As Exception
            ' The Try wraps the whole loop, not each control, so one failure stops localization of
            ' every remaining control; the form still opens with whatever was applied before the
            ' error.
            MsgBox(Err.Description)
        End Try

    End Sub
#End Region
#Region "ボタンクリック"
    '***************************************************************************
    '*
    '*  機能        : 元フォルダ選択
    '*
    '*  対象        : Form
    '*
    '***************************************************************************
    Private Sub buttonSourceFolder_Click(sender As Object, e As EventArgs) Handles buttonSourceFolder.Click
        Dim FolderPath As FolderBrowserDialog
        FolderPath = New FolderBrowserDialog

        ' The browser is rooted at the desktop and preselects the current text when there is one,
        ' so reopening it starts at the last choice.
        FolderPath.RootFolder = Environment.SpecialFolder.Desktop
        If textSourceFolder.Text <> "" Then
            FolderPath.SelectedPath = Me.textSourceFolder.Text
        End If

        ' The text box changes only on OK; Cancel leaves the previous path as it was.
        If FolderPath.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.textSourceFolder.Text = FolderPath.SelectedPath
        End If
    End Sub
    '***************************************************************************
    '*
    '*  機能        : 保存先フォルダ選択
    '*
    '*  対象        : Form
    '*
    '***************************************************************************
    Private Sub buttonSaveFolder_Click(sender As Object, e As EventArgs) Handles buttonSaveFolder.Click
        Dim FolderPath As FolderBrowserDialog
        FolderPath = New FolderBrowserDialog

        ' Same behaviour as the source-folder picker, applied to the save folder box: rooted at
        ' the desktop, preselecting the current text, updated only on OK.
        FolderPath.RootFolder = Environment.SpecialFolder.Desktop
        If textSaveFolder.Text <> "" Then
            FolderPath.SelectedPath = Me.textSaveFolder.Text
        End If

        If FolderPath.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.textSaveFolder.Text = FolderPath.SelectedPath
        End If
    End Sub
    '***************************************************************************
    '*
    '*  機能        : 実行
    '*
    '*  対象        : Form
    '*
    '***************************************************************************
    Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click

        ' Each batch handler follows the same shape: run its checks in order, stop at the first
        ' failure with the message stored under its own Item node, then pass the folders and an
        ' operation name to a new progress dialog.
        Dim FD As dRCProgres
        Dim MsgType As New PD_XML_MSGBOX_TYPE

        'フォルダ選択チェック
        If Nothing = textSourceFolder.Text Or Nothing = textSaveFolder.Text Then
            ' Comparing a String with Nothing in VB treats Nothing as an empty string, so this
            ' fires when either box is blank; text of only spaces passes here and is left to the
            ' folder checks that follow.
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("NotInput"))
            Exit Sub
        End If
        ' Each failed check shows a different MsgBox key (NotInput, NotSource, NotSave, NotList)
        ' from this button's Item node, so the user learns which precondition failed.
        If PF_FOLDEREXISTS(textSourceFolder.Text) = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("NotSource"))
            Exit Sub
        End If
        If PF_FOLDEREXISTS(textSaveFolder.Text) = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("NotSave"))
            Exit Sub
        End If
        ' A conversion needs MaskList.ap in the source folder; only the file's presence is checked
        ' here, not its contents.
        If PF_FILEEXISTS(textSourceFolder.Text & "\MaskList.ap") = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("NotList"))
            Exit Sub
        End If
        ' An existing list marks a previous conversion into this folder. Only an explicit No stops
        ' the run.
        If PF_FILEEXISTS(textSaveFolder.Text & "\_MaskList.Ap") = True Then
            ' The Windows file system ignores case in names, so "_MaskList.Ap" matches the list
            ' file however its name is actually cased.
            If MsgBoxResult.No = PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("Overlap")) Then Exit Sub
        End If


        ' The dialog receives the folders with a backslash appended, so a text of D:\Src becomes
        ' D:\Src\; customSyori selects the operation, here "Convert".
        FD = New dRCProgres
        FD.customMotoFolder = textSourceFolder.Text & "\"
        FD.customSaveFolder = textSaveFolder.Text & "\"
        FD.customSyori = "Convert"
        ' ShowDialog blocks until the progress dialog closes; the completion message that follows
        ' does not look at the dialog's result, so it appears however the dialog was closed.
        FD.ShowDialog()
        MsgBox("コンバート完了")

    End Sub

    '***************************************************************************
    '*
    '*  機能        : データ移行実行
    '*
    '*  対象        : Form
    '*
    '***************************************************************************
    Private Sub ButtonMigration_Click(sender As Object, e As EventArgs) Handles ButtonMigration.Click

        ' Same checks as the conversion, using this button's message keys but without the prompt
        ' about an existing _MaskList.Ap in the save folder; the dialog gets "Migration" as its
        ' operation.
        Dim FD As dRCProgres
        Dim MsgType As New PD_XML_MSGBOX_TYPE

        'フォルダ選択チェック
        If Nothing = textSourceFolder.Text Or Nothing = textSaveFolder.Text Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonMigration"), "MsgBox" & PF_XMLSTRING_INDEX("NotInput"))
            Exit Sub
        End If
        If PF_FOLDEREXISTS(textSourceFolder.Text) = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonMigration"), "MsgBox" & PF_XMLSTRING_INDEX("NotSource"))
            Exit Sub
        End If
        If PF_FOLDEREXISTS(textSaveFolder.Text) = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonMigration"), "MsgBox" & PF_XMLSTRING_INDEX("NotSave"))
            Exit Sub
        End If
        If PF_FILEEXISTS(textSourceFolder.Text & "\MaskList.ap") = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonMigration"), "MsgBox" & PF_XMLSTRING_INDEX("NotList"))
            Exit Sub
        End If


        FD = New dRCProgres
        FD.customMotoFolder = textSourceFolder.Text & "\"
        FD.customSaveFolder = textSaveFolder.Text & "\"
        FD.customSyori = "Migration"
        FD.ShowDialog()
        MsgBox("データ移行完了")
    End Sub

    '***************************************************************************
    '*
    '*  機能        : バージョンクリア実行
    '*
    '*  対象        : Form
    '*
    '***************************************************************************
    Private Sub buttonVerClear_Click(sender As Object, e As EventArgs) Handles ButtonVerClear.Click

        Dim FD As dRCProgres
        Dim MsgType As New PD_XML_MSGBOX_TYPE

        'フォルダ選択チェック
        If Nothing = textSaveFolder.Text Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonVerClear"), "MsgBox" & PF_XMLSTRING_INDEX("NotInput"))
            Exit Sub
        End If

        If PF_FOLDEREXISTS(textSaveFolder.Text) = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonVerClear"), "MsgBox" & PF_XMLSTRING_INDEX("NotSave"))
            Exit Sub
        End If
        If PF_FILEEXISTS(textSaveFolder.Text & "\_MaskList.Ap") = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonVerClear"), "MsgBox" & PF_XMLSTRING_INDEX("NotList"))
            Exit Sub
        End If


        FD = New dRCProgres
        FD.customMotoFolder = textSourceFolder.Text & "\"
        FD.customSaveFolder = textSaveFolder.Text & "\"
        FD.customSyori = "VerClear"
        FD.ShowDialog()
        ' Fixed completion text shown after the dialog closes, whatever the dialog's outcome.
        MsgBox("バージョン情報クリア完了")

    End Sub

    ''' <summary>
    ''' Writes a settings report of the converted data in the save folder. It starts with counts
    ''' from the auxiliary database _hojyo.mdb. Then, for each database named in _MaskList.Ap, it
    ''' writes the field definitions, counters, formulas, print layouts and list layouts as
    ''' comma-separated lines.
    ''' </summary>
    Private Sub buttonTorbenor_Click(sender As Object, e As EventArgs) Handles buttonTorbenor.Click
        Dim Sql As String
        Dim strRecord As String
        Dim Path As String

        Dim Adp As System.Data.OleDb.OleDbDataAdapter

        '文字コード
        Dim enc As Encoding = Encoding.GetEncoding("shift_jis")
        Dim Lines As String()

        ' The blank-box case and the missing-folder case share the FolderNothing message.
        If textSaveFolder.Text = Nothing Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonTorbenor"), "MsgBox" & PF_XMLSTRING_INDEX("FolderNothing"))
            Exit Sub
        End If
        If PF_FOLDEREXISTS(textSaveFolder.Text) = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonTorbenor"), "MsgBox" & PF_XMLSTRING_INDEX("FolderNothing"))
            Exit Sub
        End If

        ' Nothing is written unless the user's answer to the Run confirmation is something other
        ' than No.
        If MsgBoxResult.No = PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonTorbenor"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub

        'マウスカーソルを砂時計にする
        Me.Cursor = Cursors.WaitCursor

        Try

            ' The report goes into the save folder under a leading underscore and a
            ' yyyyMMdd-HHmmss timestamp, so repeated runs create new files. Two runs within the
            ' same second produce the same name, and the second overwrites the first because
            ' append is False.
            Path = textSaveFolder.Text & "\_" & Now.ToString("yyyyMMdd-HHmmss") & "-設定資料.csv"
            Sql = Nothing
            strRecord = Nothing

            ' Using closes the file even when a query throws, so a failure leaves a partial report
            ' containing every section written before the failing one.
            Using SW As New StreamWriter(Path, False, System.Text.Encoding.GetEncoding("shift_jis"))

                SW.WriteLine("補助データ")
                ' The connection is never opened explicitly: OleDbDataAdapter.Fill opens a closed
                ' connection for the fill and closes it again, so each query manages its own open
                ' and close.
                Dim cn As New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & textSaveFolder.Text & "\_hojyo.mdb")

                ' In the ACE provider's SQL, IsNull returns -1 or 0, so IIf(IsNull(...)=0,1) gives
                ' 1 for a filled MEM_TEXT and Null otherwise, and Sum skips Nulls. With 10 memo
                ' rows, 4 of them with text, the line reads レコード数 = 10, 使用数 = 4. With no rows, Sum
                ' is Null and prints as an empty value.
                Sql = "SELECT Count([MEM_NO]) AS レコード数, Sum(IIf(IsNull([MEM_TEXT])=0,1)) AS 使用数 FROM SHFMemo;"
                Adp = New OleDbDataAdapter(Sql, cn)
                Dim dt As New DataTable
                Dim dts As New DataTable
                Adp.Fill(dt)
                ' An aggregate query without GROUP BY returns exactly one row, so this guard
                ' passes whenever the query itself succeeds.
                If 0 < dt.Rows.Count Then
                    strRecord = "印刷メモリ" & "," & _
                        "レコード数 = " & dt.Rows(0)(0).ToString & "," & _
                        "使用数 = " & dt.Rows(0)(1).ToString
                    SW.WriteLine(strRecord)
                End If
                dt = New DataTable
                ' Grouping by both number and name gives one line per list; a ListNo stored under
                ' two different names would appear on two lines with split counts.
                Sql = "SELECT ListNo, ListNam, Count(ID) AS 登録数 FROM SHFDropList GROUP BY ListNo, ListNam;"
                Adp = New OleDbDataAdapter(Sql, cn)
                Adp.Fill(dt)
                ' The header is written even when the table has no rows, so an empty list section
                ' still shows its column names.
                strRecord = "選択データＮｏ,選択分類名,登録数"
                SW.WriteLine(strRecord)
                If 0 < dt.Rows.Count Then
                    For i = 0 To dt.Rows.Count - 1
                        strRecord = _
                        dt.Rows(i)(0).ToString & "," & _
                        dt.Rows(i)(1).ToString & "," & _
                        dt.Rows(i)(2).ToString
                        SW.WriteLine(strRecord)
                    Next
                End If
                dt = New DataTable
                ' Same layout as the selection lists, applied to SHFDataList; the count is of ID
                ' values per ListNo and ListNam pair.
                Sql = "SELECT ListNo, ListNam, Count(ID) AS 登録数 FROM SHFDataList GROUP BY ListNo, ListNam;"
                Adp = New OleDbDataAdapter(Sql, cn)
                Adp.Fill(dt)
                strRecord = "参照データＮｏ,選択分類名,登録数"
                SW.WriteLine(strRecord)
                If 0 < dt.Rows.Count Then
                    For i = 0 To dt.Rows.Count - 1
                        strRecord = _
                        dt.Rows(i)(0).ToString & "," & _
                        dt.Rows(i)(1).ToString & "," & _
                        dt.Rows(i)(2).ToString
                        SW.WriteLine(strRecord)
                    Next
                End If
                dt = New DataTable
                ' Counters are read by column name, so SHFdCnt must have FdNo, FdCnt, FdMin and
                ' FdMax; a missing column throws, and the outer Catch ends the report at this
                ' section.
                Sql = "SELECT * FROM SHFdCnt order by FdNo"
                Adp = New OleDbDataAdapter(Sql, cn)
                Adp.Fill(dt)
                strRecord = "システム別連番Ｎｏ,現在値,最小値,最大値"
                SW.WriteLine(strRecord)
                If 0 < dt.Rows.Count Then
                    For i = 0 To dt.Rows.Count - 1
                        strRecord = _
                        dt.Rows(i)("FdNo").ToString & "," & _
                        dt.Rows(i)("FdCnt").ToString & "," & _
                        dt.Rows(i)("FdMin").ToString & "," & _
                        dt.Rows(i)("FdMax").ToString
                        SW.WriteLine(strRecord)
                    Next
                End If
                dt = New DataTable
                ' YMT_QNO rows are written in YMT_ID order with title, current value, range and
                ' the LoopOK flag; like the counters, every column is read by name without a
                ' presence test.
                Sql = "SELECT * FROM YMT_QNO order by YMT_ID"
                Adp = New OleDbDataAdapter(Sql, cn)
                Adp.Fill(dt)
                strRecord = "問合番号管理Ｎｏ,タイトル,現在値,最小値,最大値,繰返使用"
                SW.WriteLine(strRecord)
                If 0 < dt.Rows.Count Then
                    For i = 0 To dt.Rows.Count - 1
                        strRecord = _
                        dt.Rows(i)("YMT_ID").ToString & "," & _
                        dt.Rows(i)("YMT_Text").ToString & "," & _
                        dt.Rows(i)("YMT_No").ToString & "," & _
                        dt.Rows(i)("YMT_Min").ToString & "," & _
                        dt.Rows(i)("YMT_Max").ToString & "," & _
                        dt.Rows(i)("LoopOK").ToString
                        SW.WriteLine(strRecord)
                    Next
                End If
                ' Marks the start of the per-database part; everything above comes from the single
                ' auxiliary database.
                SW.WriteLine("管理データ")
                '管理ファイルを開く
                Path = textSaveFolder.Text & "\_MaskList.Ap"
                ' The list is read as Shift_JIS, one database name per line without extension.
                ' ReadAllLines throws when the file is missing, and the Catch then reports it
                ' after the auxiliary section has already been written.
                Lines = System.IO.File.ReadAllLines(Path, enc)
                For i = 0 To Lines.Length - 1

                    ' Blank lines and names whose .mdb is absent from the save folder are skipped
                    ' silently; a line "Stock" is reported only when Stock.mdb sits beside the
                    ' list.
                    If Lines(i).ToString.Length = 0 Then Continue For
                    If PF_FILEEXISTS(textSaveFolder.Text & "\" & Lines(i) & ".mdb") = False Then Continue For

                    ' The database name line heads its block, so each section below belongs to the
                    ' name written just before it.
                    SW.WriteLine(Lines(i))
                    ' cn is pointed at each listed database in turn; because Fill closes the
                    ' connection after every query, the replaced connection object is left closed.
                    cn = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & textSaveFolder.Text & "\" & Lines(i) & ".mdb")
                    ' Field definitions are written in F_No order with all twelve columns read by
                    ' name; an empty table leaves just the two header lines.
                    Sql = "Select * From SMMask Order By F_No"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    dt = New DataTable
                    Adp.Fill(dt)
                    SW.WriteLine("項目設定")
                    SW.WriteLine("順番,項目名,型,桁数,入力方式,初期値,書式,機能,複数行,基本,重複,検索")
                    For ii = 0 To dt.Rows.Count - 1
                        strRecord = _
                        dt.Rows(ii)("F_No").ToString & "," & _
                        dt.Rows(ii)("F_Name").ToString & "," & _
                        dt.Rows(ii)("F_Type").ToString & "," & _
                        dt.Rows(ii)("F_Leng").ToString & "," & _
                        dt.Rows(ii)("F_Ime").ToString & "," & _
                        dt.Rows(ii)("F_Def").ToString & "," & _
                        dt.Rows(ii)("F_InputMask").ToString & "," & _
                        dt.Rows(ii)("F_Setting").ToString & "," & _
                        dt.Rows(ii)("F_Dnp").ToString & "," & _
                        dt.Rows(ii)("F_Section").ToString & "," & _
                        dt.Rows(ii)("F_Overlap").ToString & "," & _
                        dt.Rows(ii)("F_Find").ToString
                        SW.WriteLine(strRecord)
                    Next
                    dt = New DataTable
                    Sql = "Select * From SSSetting"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    Adp.Fill(dt)
                    ' SSSetting is treated as a single-row table: only Rows(0) is read, so an
                    ' empty table throws here and the outer Catch ends the whole report.
                    strRecord = "項目設定並べ替え指定 = " & dt.Rows(0)("SORT_SET").ToString
                    SW.WriteLine(strRecord)
                    strRecord = _
                    "登録番号の現在値 = " & dt.Rows(0)("DATANO_COUNT").ToString & "," & _
                    "作業連番の現在値 = " & dt.Rows(0)("WORKNO_COUNT").ToString
                    SW.WriteLine(strRecord)
                    SW.WriteLine("計算式")
                    SW.WriteLine("式内容,代入項目,登録時計算")
                    dt = New DataTable
                    ' Formula rows have no ORDER BY, so they appear in whatever order the provider
                    ' returns them.
                    Sql = "Select * From SMKeisan"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    Adp.Fill(dt)
                    If 0 < dt.Rows.Count Then
                        For ii = 0 To dt.Rows.Count - 1
                            strRecord = _
                            dt.Rows(ii)("Siki").ToString & "," & _
                            dt.Rows(ii)("Keka").ToString & "," & _
                            dt.Rows(ii)("RecCk").ToString
                            SW.WriteLine(strRecord)
                        Next
                    End If

                    ' Print layouts and list layouts below take their printer rows from PPPrinter and
                    ' PLPrinter, keyed by the layout's FormNo and ordered by SettingNo.
                    Sql = "Select * From PPTable Order By FormNo"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    dt = New DataTable
                    Adp.Fill(dt)
                    If 0 < dt.Rows.Count Then
                        strRecord = "印刷書式Ｎｏ,印刷書式名,枚数指定,履歴登録,履歴保存名,ネクスト印刷,ネクスト確認,連番,荷主印刷,他,プリンタ,用紙名,給紙方法,余白上,余白左,印刷の向き,面付縦,面付横,ラベルサイズ縦,ラベルサイズ横,ラベル間隔縦,ラベル間隔横"
                        SW.WriteLine(strRecord)
                        For ii = 0 To dt.Rows.Count - 1
                            ' The OLE DB provider binds parameters by position, so @PFormNo is
                            ' only a label and the single ? receives this layout's FormNo.
                            Sql = "Select * From PPPrinter Where PFormNo = ? Order by SettingNo"
                            Adp = New OleDbDataAdapter(Sql, cn)
                            Adp.SelectCommand.Parameters.AddWithValue("@PFormNo", dt.Rows(ii)("FormNo"))
                            dts = New DataTable
                            Adp.Fill(dts)
                            ' The first printer row carries the layout's own columns; later rows
                            ' leave those columns empty so the printer values stay under the
                            ' printer headings. A layout without PPPrinter rows writes no line at
                            ' all and so is missing from the report.
                            For iii = 0 To dts.Rows.Count - 1
                                If iii = 0 Then
                                    strRecord = dt.Rows(ii)("FormNo").ToString & "," & _
                                    dt.Rows(ii)("FormName").ToString & "," & _
                                    dt.Rows(ii)("FormPcnt").ToString & "," & _
                                    dt.Rows(ii)("FormUpdate").ToString & "," & _
                                    dt.Rows(ii)("UpdateName").ToString & "," & _
                                    dt.Rows(ii)("NextPrintNo").ToString & "," & _
                                    dt.Rows(ii)("NextPrintCheck").ToString & "," & _
                                    dt.Rows(ii)("Renban").ToString & "," & _
                                    dt.Rows(ii)("RepNns").ToString & "," & _
                                    dt.Rows(ii)("Class").ToString & ","
                                Else
                                    ' Ten empty fields, one for each of the ten layout columns
                                    ' that the first row writes, each with its trailing comma.
                                    strRecord = ",,,,,,,,,,"
                                End If
                                strRecord = strRecord & _
                                    dts.Rows(iii)("PrinterName").ToString & "," & _
                                    dts.Rows(iii)("PaperName").ToString & "," & _
                                    dts.Rows(iii)("SourceName").ToString & "," & _
                                    dts.Rows(iii)("MarginTop").ToString & "," & _
                                    dts.Rows(iii)("MarginLeft").ToString & "," & _
                                    dts.Rows(iii)("Landscape").ToString & "," & _
                                    dts.Rows(iii)("ImpositionVartical").ToString & "," & _
                                    dts.Rows(iii)("ImpositionHorizontal").ToString & "," & _
                                    dts.Rows(iii)("LabelSizeHeight").ToString & "," & _
                                    dts.Rows(iii)("LabelSizeWidth").ToString & "," & _
                                    dts.Rows(iii)("SpacingVartical").ToString & "," & _
                                    dts.Rows(iii)("SpacingHorizontal").ToString
                                SW.WriteLine(strRecord)
                            Next
                        Next
                    End If

                    ' List layouts use the same first-row and empty-row scheme as print layouts,
                    ' with PLPrinter supplying the printer rows; the layout part covers headers,
                    ' footers, five group levels and five totals.
                    Sql = "Select * From PLTable Order By FormNo"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    dt = New DataTable
                    Adp.Fill(dt)
                    If 0 < dt.Rows.Count Then
                        strRecord = "リスト書式Ｎｏ,リスト書式名,ヘッダー,頁ヘッダー,グループ１ヘッダー,グループ２ヘッダー,グループ３ヘッダー,グループ４ヘッダー,グループ５ヘッダー,詳細,グループ５フッター,グループ４フッター,グループ３フッター,グループ２フッター,グループ１フッター,頁フッター,フッター,グループ１項目,グループ１改頁,グループ２項目,グループ２改頁,グループ３項目,グループ３改頁,グループ４項目,グループ４改頁,グループ５項目,グループ５改頁,集計項目１,集計項目２,集計項目３,集計項目４,集計項目５,他,プリンタ,用紙名,給紙方法,余白上,余白左,印刷の向き,面付縦,面付横,ラベルサイズ縦,ラベルサイズ横,ラベル間隔縦,ラベル間隔横"
                        SW.WriteLine(strRecord)
                        For ii = 0 To dt.Rows.Count - 1
                            Sql = "Select * From PLPrinter Where PFormNo = ? Order by SettingNo"
                            Adp = New OleDbDataAdapter(Sql, cn)
                            Adp.SelectCommand.Parameters.AddWithValue("@PFormNo", dt.Rows(ii)("FormNo"))
                            dts = New DataTable
                            Adp.Fill(dts)
                            For iii = 0 To dts.Rows.Count - 1
                                If iii = 0 Then
                                    strRecord = dt.Rows(ii)("FormNo").ToString & "," & _
                                        dt.Rows(ii)("FormName").ToString & "," & _
                                        dt.Rows(ii)("AllHead").ToString & "," & _
                                        dt.Rows(ii)("PageHead").ToString & "," & _
                                        dt.Rows(ii)("Group1Head").ToString & "," & _
                                        dt.Rows(ii)("Group2Head").ToString & "," & _
                                        dt.Rows(ii)("Group3Head").ToString & "," & _
                                        dt.Rows(ii)("Group4Head").ToString & "," & _
                                        dt.Rows(ii)("Group5Head").ToString & "," & _
                                        dt.Rows(ii)("Details").ToString & "," & _
                                        dt.Rows(ii)("Group5Foot").ToString & "," & _
                                        dt.Rows(ii)("Group4Foot").ToString & "," & _
                                        dt.Rows(ii)("Group3Foot").ToString & "," & _
                                        dt.Rows(ii)("Group2Foot").ToString & "," & _
                                        dt.Rows(ii)("Group1Foot").ToString & "," & _
                                        dt.Rows(ii)("PageFoot").ToString & "," & _
                                        dt.Rows(ii)("AllFoot").ToString & "," & _
                                        dt.Rows(ii)("Group1Item").ToString & "," & _
                                        dt.Rows(ii)("Group1Page").ToString & "," & _
                                        dt.Rows(ii)("Group2Item").ToString & "," & _
                                        dt.Rows(ii)("Group2Page").ToString & "," & _
                                        dt.Rows(ii)("Group3Item").ToString & "," & _
                                        dt.Rows(ii)("Group3Page").ToString & "," & _
                                        dt.Rows(ii)("Group4Item").ToString & "," & _
                                        dt.Rows(ii)("Group4Page").ToString & "," & _
                                        dt.Rows(ii)("Group5Item").ToString & "," & _
                                        dt.Rows(ii)("Group5Page").ToString & "," & _
                                        dt.Rows(ii)("TotalItem1").ToString & "," & _
                                        dt.Rows(ii)("TotalItem2").ToString & "," & _
                                        dt.Rows(ii)("TotalItem3").ToString & "," & _
                                        dt.Rows(ii)("TotalItem4").ToString & "," & _
                                        dt.Rows(ii)("TotalItem5").ToString & "," & _
                                        dt.Rows(ii)("Class").ToString & ","
                                Else
                                    ' Empty fields taking the place of the layout columns for the
                                    ' second and later printers of the same list layout.
                                    strRecord = ",,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
                                End If
                                strRecord = strRecord & _
                                dts.Rows(iii)("PrinterName").ToString & "," & _
                                dts.Rows(iii)("PaperName").ToString & "," & _
                                dts.Rows(iii)("SourceName").ToString & "," & _
                                dts.Rows(iii)("MarginTop").ToString & "," & _
                                dts.Rows(iii)("MarginLeft").ToString & "," & _
                                dts.Rows(iii)("Landscape").ToString & "," & _
                                dts.Rows(iii)("ImpositionVartical").ToString & "," & _
                                dts.Rows(iii)("ImpositionHorizontal").ToString & "," & _
                                dts.Rows(iii)("LabelSizeHeight").ToString & "," & _
                                dts.Rows(iii)("LabelSizeWidth").ToString & "," & _
                                dts.Rows(iii)("SpacingVartical").ToString & "," & _
                                dts.Rows(iii)("SpacingHorizontal").ToString
                                SW.WriteLine(strRecord)
                            Next
                        Next
                    End If


                Next
                ' The completion message below is reached only when every section of every listed
                ' database was written without an exception.
                SW.Close()
            End Using
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonTorbenor"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
        Catch ex As Exception
            ' Any failure in any section is reported by its description only, with no note of
            ' which database or section it came from.
            MsgBox(Err.Description)
        End Try

        'マウスカーソルを元に戻す
        Me.Cursor = Cursors.Default
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds the same kind of report from the original data in the source folder: the auxiliary
    ''' file SytemexHjy.ap, then each database named in MaskList.ap. Unlike the converted-data
    ''' report, it tests for several tables and columns before reading them, writing a note where
    ''' one is absent.
    ''' </summary>
    Private Sub buttonAp21_Click(sender As Object, e As EventArgs) Handles buttonAP21.Click
        Dim Sql As String
        Dim strRecord As String
        Dim Path As String

        Dim Adp As System.Data.OleDb.OleDbDataAdapter

        '文字コード
        Dim enc As Encoding = Encoding.GetEncoding("shift_jis")
        Dim Lines As String()

        ' Evaluates as (Text = Nothing) = True, which is true exactly when the box is empty.
        If textSourceFolder.Text = Nothing = True Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonAp21"), "MsgBox" & PF_XMLSTRING_INDEX("FolderNothing"))
            Exit Sub
        End If
        If PF_FOLDEREXISTS(textSourceFolder.Text) = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonAp21"), "MsgBox" & PF_XMLSTRING_INDEX("FolderNothing"))
            Exit Sub
        End If
        If MsgBoxResult.No = PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonAp21"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub

        'マウスカーソルを砂時計にする
        Me.Cursor = Cursors.WaitCursor

        Try

            ' This report is written into the source folder, not the save folder, using the same
            ' timestamped name pattern as the converted-data report.
            Path = textSourceFolder.Text & "\_" & Now.ToString("yyyyMMdd-HHmmss") & "-設定資料.csv"
            Sql = Nothing
            strRecord = Nothing

            Using SW As New StreamWriter(Path, False, System.Text.Encoding.GetEncoding("shift_jis"))

                SW.WriteLine("補助データ")
                ' The auxiliary file carries an .ap extension and is opened through the same
                ' provider connection string as the .mdb files.
                Dim cn As New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & textSourceFolder.Text & "\SytemexHjy.ap")
                ' Same counting trick as the converted report: IIf on IsNull(MemText)=0 yields 1
                ' or Null, Sum counts only filled texts, and Count(MemID) gives the total rows.
                Sql = "SELECT Count([MemID]) AS レコード数, Sum(IIf(IsNull([MemText])=0,1)) AS 使用数 FROM HrSysMemo;"
                Adp = New OleDbDataAdapter(Sql, cn)
                Dim dt As New DataTable
                Dim ds As New DataTable
                Adp.Fill(dt)
                If 0 < dt.Rows.Count Then
                    strRecord = "印刷メモリ" & "," & _
                        "レコード数 = " & dt.Rows(0)(0).ToString & "," & _
                        "使用数 = " & dt.Rows(0)(1).ToString
                    SW.WriteLine(strRecord)
                End If
                dt = New DataTable
                ' Lists are grouped by SenKNo and SenKNam, so one line is written per distinct
                ' number and name pair, with the count of SenID values in it.
                Sql = "SELECT SenKNo, SenKNam, Count(SenID) AS 登録数 FROM Sentaku GROUP BY SenKNo, SenKNam;"
                Adp = New OleDbDataAdapter(Sql, cn)
                Adp.Fill(dt)
                strRecord = "選択データＮｏ,選択分類名,登録数"
                SW.WriteLine(strRecord)
                If 0 < dt.Rows.Count Then
                    For i = 0 To dt.Rows.Count - 1
                        strRecord = _
                        dt.Rows(i)(0).ToString & "," & _
                        dt.Rows(i)(1).ToString & "," & _
                        dt.Rows(i)(2).ToString
                        SW.WriteLine(strRecord)
                    Next
                End If
                dt = New DataTable
                Sql = "SELECT SanKNo, SanKNam, Count(SanID) AS 登録数 FROM Sansyo GROUP BY SanKNo, SanKNam;"
                Adp = New OleDbDataAdapter(Sql, cn)
                Adp.Fill(dt)
                strRecord = "参照データＮｏ,選択分類名,登録数"
                SW.WriteLine(strRecord)
                If 0 < dt.Rows.Count Then
                    For i = 0 To dt.Rows.Count - 1
                        strRecord = _
                        dt.Rows(i)(0).ToString & "," & _
                        dt.Rows(i)(1).ToString & "," & _
                        dt.Rows(i)(2).ToString
                        SW.WriteLine(strRecord)
                    Next
                End If
                ' HrSysFdCnt may be absent from the original data, so its presence is asked for
                ' first; without it, a single note line replaces the counter section instead of
                ' the query throwing.
                If PF_TABLEEXISTS("HrSysFdCnt", 3, cn) = True Then
                    dt = New DataTable
                    Sql = "SELECT * FROM HrSysFdCnt order by FdNo"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    Adp.Fill(dt)
                    strRecord = "システム別連番Ｎｏ,現在値,最小値,最大値"
                    SW.WriteLine(strRecord)
                    If 0 < dt.Rows.Count Then
                        For i = 0 To dt.Rows.Count - 1
                            strRecord = _
                            dt.Rows(i)("FdNo").ToString & "," & _
                            dt.Rows(i)("FdCnt").ToString & "," & _
                            dt.Rows(i)("FdMin").ToString & "," & _
                            dt.Rows(i)("FdMax").ToString
                            SW.WriteLine(strRecord)
                        Next
                    End If

                Else
                    strRecord = "システム別連番テーブル　なし"
                    SW.WriteLine(strRecord)
                End If

                ' This report has no inquiry-number section; after the counters it moves straight
                ' to the per-database part.
                SW.WriteLine("管理データ")
                '管理ファイルを開く
                Path = textSourceFolder.Text & "\MaskList.ap"
                ' MaskList.ap in the source folder names the databases, read as Shift_JIS; blank
                ' names and names without a matching .mdb are skipped below.
                Lines = System.IO.File.ReadAllLines(Path, enc)
                For i = 0 To Lines.Length - 1

                    If Lines(i).ToString.Length = 0 Then Continue For
                    If PF_FILEEXISTS(textSourceFolder.Text & "\" & Lines(i) & ".mdb") = False Then Continue For

                    SW.WriteLine(Lines(i))
                    cn = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & textSourceFolder.Text & "\" & Lines(i) & ".mdb")
                    ' The field-definition query has its own Try: any failure here writes a
                    ' one-line note, and Continue For moves to the next listed database, skipping
                    ' that database's remaining sections. Failures in the later queries still
                    ' reach the outer Catch.
                    Try
                        Sql = "Select * From HrSysMask Order By HrFieldNo"
                        Adp = New OleDbDataAdapter(Sql, cn)
                        dt = New DataTable
                        Adp.Fill(dt)
                    Catch ex As Exception
                        SW.WriteLine("項目設定テーブルが見つかりません。")
                        Continue For
                    End Try
                    SW.WriteLine("項目設定")
                    ' This header has eleven columns; the original field table has no
                    ' duplicate-check column, so 重複 is absent compared with the converted report.
                    SW.WriteLine("順番,項目名,型,桁数,入力方式,初期値,書式,機能,複数行,基本,検索")
                    For ii = 0 To dt.Rows.Count - 1
                        strRecord = _
                        dt.Rows(ii)("HrFieldNo").ToString & "," & _
                        dt.Rows(ii)("HrFieldName").ToString & "," & _
                        dt.Rows(ii)("HrFieldType").ToString & "," & _
                        dt.Rows(ii)("HrFieldLeng").ToString & "," & _
                        dt.Rows(ii)("HrFieldIme").ToString & "," & _
                        dt.Rows(ii)("HrFieldDef").ToString & "," & _
                        dt.Rows(ii)("HrFieldFormat").ToString & "," & _
                        dt.Rows(ii)("HrFieldAble").ToString & "," & _
                        dt.Rows(ii)("HrFieldDnp").ToString & "," & _
                        dt.Rows(ii)("HrFieldSection").ToString & "," & _
                        dt.Rows(ii)("HrFieldFind").ToString
                        SW.WriteLine(strRecord)
                    Next
                    ' HrSystem is read as a single row: hSortSet is optional and replaced by a
                    ' note when its column is missing, while DataNo and PublNo are read without a
                    ' test, and an empty table throws at Rows(0).
                    Sql = "Select * From HrSystem"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    dt = New DataTable
                    Adp.Fill(dt)
                    strRecord = "項目設定並べ替え指定 = "
                    If dt.Columns.Contains("hSortSet") Then
                        strRecord = strRecord & dt.Rows(0)("hSortSet").ToString
                    Else
                        strRecord = strRecord & "hSortSetフィールドが見つかりません"
                    End If
                    SW.WriteLine(strRecord)
                    strRecord = "登録番号の現在値 = " & dt.Rows(0)("DataNo").ToString & "," & "作業連番の現在値 = " & dt.Rows(0)("PublNo").ToString
                    SW.WriteLine(strRecord)
                    SW.WriteLine("計算式")
                    SW.WriteLine("式内容,代入項目,登録時計算")
                    dt = New DataTable
                    Sql = "Select * From HrSysKeisan"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    Adp.Fill(dt)
                    If 0 < dt.Rows.Count Then
                        For ii = 0 To dt.Rows.Count - 1
                            strRecord = _
                            dt.Rows(ii)("Siki").ToString & "," & _
                            dt.Rows(ii)("Keka").ToString & "," & _
                            dt.Rows(ii)("RecCk").ToString
                            SW.WriteLine(strRecord)
                        Next
                    End If

                    Sql = "Select * From HrSysReport Order By RepNo"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    dt = New DataTable
                    Adp.Fill(dt)
                    ' Each optional column is tested with Columns.Contains, and a missing one is
                    ' written as フィールド無 so the columns after it stay aligned with the header;
                    ' RepNo and RepName are read without a test.
                    If 0 < dt.Rows.Count Then
                        strRecord = "印刷書式Ｎｏ,印刷書式名,枚数指定,履歴登録,履歴保存名,ネクスト印刷,ネクスト確認,連番,荷主印刷,他,面付縦,面付横,ラベルサイズ縦,ラベルサイズ横,プリンタ,用紙名,給紙方法,余白上,余白左,印刷の向き,用紙幅,用紙長"
                        SW.WriteLine(strRecord)
                        For ii = 0 To dt.Rows.Count - 1
                            strRecord = _
                            dt.Rows(ii)("RepNo").ToString & "," & _
                            dt.Rows(ii)("RepName").ToString & ","
                            If dt.Columns.Contains("RepPcnt") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("RepPcnt").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("RepRec") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("RepRec").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("hRecNam") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("hRecNam").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("hNextNo") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("hNextNo").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("hNextCk") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("hNextCk").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("Renban") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("Renban").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("RepNns") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("RepNns").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("hClass0") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("hClass0").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("LblTate") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("LblTate").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("LblYoko") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("LblYoko").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("PitTate") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("PitTate").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("PitYoko") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("PitYoko").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("PrnName") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("PrnName").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("PapName") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("PapName").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("BinName") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("BinName").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("MrgTop") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("MrgTop").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("MrgLeft") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("MrgLeft").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("PrnOrien") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("PrnOrien").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("PaperX") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("PaperX").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If
                            If dt.Columns.Contains("PaperY") = True Then
                                strRecord = strRecord & _
                                dt.Rows(ii)("PaperY").ToString & ","
                            Else
                                strRecord = strRecord & "フィールド無,"
                            End If

                            ' The first printer ends the row. A second printer is held in the *2
                            ' columns and gets its own line only when PrnName2 exists and is
                            ' non-empty. A DBNull name turns into an empty string through
                            ' ToString, and Nothing <> String treats Nothing as empty, so a null
                            ' name skips the line too.
                            SW.WriteLine(strRecord)
                            If dt.Columns.Contains("PrnName2") = True Then
                                If Nothing <> dt.Rows(ii)("PrnName2").ToString Then
                                    ' Empty fields covering the layout columns that precede the
                                    ' printer columns, so the second printer's values start at the
                                    ' printer headings.
                                    strRecord = ",,,,,,,,,,,,,,"
                                    strRecord = strRecord & _
                                        dt.Rows(ii)("PrnName2").ToString & "," & _
                                        dt.Rows(ii)("PapName2").ToString & "," & _
                                        dt.Rows(ii)("BinName2").ToString & "," & _
                                        dt.Rows(ii)("MrgTop2").ToString & "," & _
                                        dt.Rows(ii)("MrgLeft2").ToString & "," & _
                                        dt.Rows(ii)("PrnOrien2").ToString & "," & _
                                        dt.Rows(ii)("PaperX2").ToString & "," & _
                                        dt.Rows(ii)("PaperY2").ToString
                                    SW.WriteLine(strRecord)
                                End If
                            End If
                        Next
                    End If

                    ' Original list layouts have three grouping levels and three totals, with the
                    ' printer settings on the same row rather than in a separate table; every
                    ' column here is read by name without a presence test.
                    Sql = "Select * From HrSysList Order By RepNo"
                    Adp = New OleDbDataAdapter(Sql, cn)
                    dt = New DataTable
                    Adp.Fill(dt)
                    If 0 < dt.Rows.Count Then
                        strRecord = "リスト書式Ｎｏ,リスト書式名,ヘッダー,頁ヘッダー,大分類ヘッダー,中分類ヘッダー,小分類ヘッダー,明細,小分類フッター,中分類フッター,大分類フッター,頁フッター,フッター,大分類項目,大分類改頁,中分類項目,中分類改頁,小分類項目,小分類改頁,集計項目１,集計項目２,集計項目３,プリンタ,用紙名,給紙方法,余白上,余白左,印刷の向き,用紙幅,用紙長"
                        SW.WriteLine(strRecord)
                        For ii = 0 To dt.Rows.Count - 1
                            strRecord = _
                            dt.Rows(ii)("RepNo").ToString & "," & _
                            dt.Rows(ii)("RepName").ToString & "," & _
                            dt.Rows(ii)("AllHed").ToString & "," & _
                            dt.Rows(ii)("PagHed").ToString & "," & _
                            dt.Rows(ii)("LagHed").ToString & "," & _
                            dt.Rows(ii)("MidHed").ToString & "," & _
                            dt.Rows(ii)("SmlHed").ToString & "," & _
                            dt.Rows(ii)("Meisai").ToString & "," & _
                            dt.Rows(ii)("SmlFut").ToString & "," & _
                            dt.Rows(ii)("MidFut").ToString & "," & _
                            dt.Rows(ii)("LagFut").ToString & "," & _
                            dt.Rows(ii)("PagFut").ToString & "," & _
                            dt.Rows(ii)("AllFut").ToString & "," & _
                            dt.Rows(ii)("LagFld").ToString & "," & _
                            dt.Rows(ii)("LagChk").ToString & "," & _
                            dt.Rows(ii)("MidFld").ToString & "," & _
                            dt.Rows(ii)("MidChk").ToString & "," & _
                            dt.Rows(ii)("SmlFld").ToString & "," & _
                            dt.Rows(ii)("SmlChk").ToString & "," & _
                            dt.Rows(ii)("SumFld1").ToString & "," & _
                            dt.Rows(ii)("SumFld2").ToString & "," & _
                            dt.Rows(ii)("SumFld3").ToString & ","
                            strRecord = strRecord & _
                            dt.Rows(ii)("PrnName").ToString & "," & _
                            dt.Rows(ii)("PapName").ToString & "," & _
                            dt.Rows(ii)("BinName").ToString & "," & _
                            dt.Rows(ii)("MrgTop").ToString & "," & _
                            dt.Rows(ii)("MrgLeft").ToString & "," & _
                            dt.Rows(ii)("PrnOrien").ToString & "," & _
                            dt.Rows(ii)("PaperX").ToString & "," & _
                            dt.Rows(ii)("PaperY").ToString

                            SW.WriteLine(strRecord)
                            ' Unlike the print layouts, PrnName2 and the other *2 columns are read
                            ' without checking that they exist, so a table lacking them throws and
                            ' the outer Catch ends the report.
                            If Nothing <> dt.Rows(ii)("PrnName2").ToString Then
                                ' Empty fields covering the list layout's columns before the
                                ' printer columns, placing the second printer's values under the
                                ' printer headings.
                                strRecord = ",,,,,,,,,,,,,,,,,,,,,,"
                                strRecord = strRecord & _
                                dt.Rows(ii)("PrnName2").ToString & "," & _
                                dt.Rows(ii)("PapName2").ToString & "," & _
                                dt.Rows(ii)("BinName2").ToString & "," & _
                                dt.Rows(ii)("MrgTop2").ToString & "," & _
                                dt.Rows(ii)("MrgLeft2").ToString & "," & _
                                dt.Rows(ii)("PrnOrien2").ToString & "," & _
                                dt.Rows(ii)("PaperX2").ToString & "," & _
                                dt.Rows(ii)("PaperY2").ToString
                                SW.WriteLine(strRecord)
                            End If
                        Next
                    End If


                Next
                SW.Close()
            End Using
            ' The completion message uses the Complet key of this button's Item node and appears
            ' only when the whole report was written.
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonAp21"), "MsgBox" & PF_XMLSTRING_INDEX("Complet"))
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        'マウスカーソルを元に戻す
        Me.Cursor = Cursors.Default
        Exit Sub

    End Sub

    ''' <summary>
    ''' Paper reset works on a converted save folder: it needs _MaskList.Ap there and a
    ''' confirmation. It then runs the progress dialog with operation "PaperReset" and only the save
    ''' folder set; customMotoFolder is never assigned.
    ''' </summary>
    Private Sub ButtonPaperReset_Click(sender As Object, e As EventArgs) Handles ButtonPaperReset.Click

        Dim FD As dRCProgres


        '保存先未入力エラー
        If textSaveFolder.Text = Nothing Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonPaperReset"), "MsgBox" & PF_XMLSTRING_INDEX("NotInput"))
            Exit Sub
        End If

        If PF_FOLDEREXISTS(textSaveFolder.Text) = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonPaperReset"), "MsgBox" & PF_XMLSTRING_INDEX("NotSave"))
            Exit Sub
        End If
        If PF_FILEEXISTS(textSaveFolder.Text & "\_MaskList.Ap") = False Then
            PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonPaperReset"), "MsgBox" & PF_XMLSTRING_INDEX("NotList"))
            Exit Sub
        End If
        If MsgBoxResult.No = PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonPaperReset"), "MsgBox" & PF_XMLSTRING_INDEX("Run")) Then Exit Sub


        FD = New dRCProgres

        FD.customSaveFolder = textSaveFolder.Text & "\"
        FD.customSyori = "PaperReset"
        FD.ShowDialog()
        ' Completion is reported from the XML under this button's Complete key once the dialog
        ' closes, without looking at how the dialog ended.
        PF_XMLMSGBOX(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("ButtonPaperReset"), "MsgBox" & PF_XMLSTRING_INDEX("Complete"))

    End Sub
#End Region
End Class
