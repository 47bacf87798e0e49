' Lets the user pick a shipping company or a format template, plus the fields used as postal-code
' and sort keys, and saves that choice. Load fills the company list from YBNO_SHIP and the
' _MaskList.Ap file, binds the field lists from SMMask, and restores the single saved row of
' Save_SortCodeSet. S_SHIP_SELECT decides whether the primary Post/Sort pair is shown: it is
' hidden for YBNO_SHIP companies, and shown and bound to the chosen template database's SMMask
' otherwise. buttonRun_Click validates each pair, encodes each field number as F plus three digits
' into the custom* properties, and rewrites Save_SortCodeSet, which the next Load reads back.
Option Explicit On        'For Visual Basic .NET

Imports System
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Text
Imports System.Data.OleDb

Public Class dRSortingCode
    ''' <summary>
    ''' The custom* properties hold the dialog's result, and each starts empty. buttonRun_Click
    ''' fills only the ones whose combo was used, so the rest are saved as empty strings, which Load
    ''' treats as "not set".
    ''' </summary>
    Public Property customShip As String = ""
    Public Property customPost As String = ""
    Public Property customPost1 As String = ""
    Public Property customPost2 As String = ""
    Public Property customSort As String = ""
    Public Property customSort1 As String = ""
    Public Property customSort2 As String = ""

    ''' <summary>
    ''' Order matters here: the company list and the four field lists are built first, then saved
    ''' settings override them, and only after that does S_SHIP_SELECT run for the restored company.
    ''' </summary>
    Private Sub dRSortingcode_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Windowタイトル（メッセージマスタより）
        Me.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText

        '-----------------------------------------------
        'フォント設定 ポップアップ用フォント
        '-----------------------------------------------
        Me.Font = PD_FONT_POPUP

        'フォームコントロールをメッセージマスタ情報に基づき設定
        If Not basForm.PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) Then
            ' A failure only shows an error message; loading goes on with whatever the controls
            ' already hold.
            basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & basXML.PF_XMLSTRING_INDEX("FormControlSetErr"))
        End If


        basForm.PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1)

        '運送会社選定リスト
        Dim wkGetFtitle As String = ""
        With comboShip
            'YBNO_SHIPを使用する
            PD_SQLWORK = "SELECT SHIPCOMPANY,SHIPTABLE,SHIPORDER FROM YBNO_SHIP ORDER BY SHIPORDER"

            Dim dsPostPost As DataSet
            ' Rows come in SHIPORDER order, so that column sets the list order and picks the
            ' default company taken from the first row below.
            Dim obAdpAccess As OleDbDataAdapter = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_POST)
            dsPostPost = New DataSet()
            obAdpAccess.Fill(dsPostPost, "YBNO_SHIP")

            Dim dtPostPost As DataTable
            dtPostPost = New DataTable()

            Dim obAccess As OleDbDataAdapter = Nothing
            Dim obCmdAccess As OleDbCommandBuilder = Nothing

            obAccess = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_POST)
            obCmdAccess = New OleDbCommandBuilder(obAccess)
            obAccess.Fill(dtPostPost)


            For ct As Integer = 0 To dtPostPost.Rows.Count - 1
                comboShip.Items.Add(dtPostPost.Rows(ct)("SHIPCOMPANY").ToString())
            Next


            Dim getPostList() As String
            ' The file is read as Shift_JIS with one template name per line, and it is sorted
            ' before being appended after the shipping companies.
            getPostList = System.IO.File.ReadAllLines(PD_SYSTEM_SETTING.sDataFolder & "_MaskList.Ap", System.Text.Encoding.GetEncoding("shift_jis"))
            Array.Sort(getPostList)
            For ii As Integer = 0 To getPostList.Length - 1

                ' The entry equal to the current database name and the template entry are never
                ' offered.
                If getPostList(ii) = PD_SYSTEM_SETTING.sMdbName Then Continue For
                If getPostList(ii) = "_書式テンプレート" Then Continue For
                comboShip.Items.Add(getPostList(ii))
            Next
            ' YBNO_SHIP needs at least one row, because Rows(0) throws on an empty table.
            comboShip.Text = CStr(dtPostPost.Rows(0)("SHIPCOMPANY"))
            dsPostPost.Dispose()

        End With

        ' The primary Post/Sort pair stays hidden until S_SHIP_SELECT decides from the chosen
        ' company.
        LabelPost.Visible = False
        ComboPost.Visible = False
        LabelSort.Visible = False
        ComboSort.Visible = False

        Dim AdpPostPost As OleDb.OleDbDataAdapter
        Dim dstPostPost As DataSet = New DataSet
        Dim wkGetFno As Integer = 0

        PD_SQLWORK = "Select Count(F_No) As 件数 From SMMask Where F_Setting Like '郵便番号%'"
        ' The count runs first so the F_No lookup only happens when a field whose F_Setting starts
        ' with the postal-code prefix exists; otherwise wkGetFno stays 0.
        If 0 < CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) Then
            PD_SQLWORK = "Select F_No From SMMask Where F_Setting Like '郵便番号%'"
            wkGetFno = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False))
        End If


        '初期値抽出

        PD_SQLWORK = "SELECT F_No,F_Name FROM SMMask Where F_Type='文字列' ORDER BY F_NO"

        ' One adapter is refilled into a new DataSet for each combo, so each combo binds its own
        ' DataTable. Binding all four to one table would share a CurrencyManager and make their
        ' selections move together.
        AdpPostPost = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        dstPostPost = New DataSet
        AdpPostPost.Fill(dstPostPost, "SMMask")

        With ComboPost1
            .DataSource = dstPostPost.Tables("SMMask")
            .DisplayMember = "F_Name"
            .ValueMember = "F_No"
            ' Preselects the postal-code field found above as the first postal key.
            .SelectedValue = wkGetFno
        End With

        dstPostPost = New DataSet
        AdpPostPost.Fill(dstPostPost, "SMMask")
        With ComboSort1
            .DataSource = dstPostPost.Tables("SMMask")
            .DisplayMember = "F_Name"
            .ValueMember = "F_No"
            .SelectedValue = 0
        End With

        dstPostPost = New DataSet
        AdpPostPost.Fill(dstPostPost, "SMMask")
        With ComboPost2
            .DataSource = dstPostPost.Tables("SMMask")
            .DisplayMember = "F_Name"
            .ValueMember = "F_No"
            .SelectedValue = 0
        End With

        dstPostPost = New DataSet
        AdpPostPost.Fill(dstPostPost, "SMMask")
        With ComboSort2
            .DataSource = dstPostPost.Tables("SMMask")
            .DisplayMember = "F_Name"
            .ValueMember = "F_No"
            .SelectedValue = 0
        End With

        dstPostPost.Dispose()


        Dim dtPM As DataTable = Nothing

        ' Saved settings are restored only if the table exists; otherwise dtPM stays Nothing and
        ' the defaults above remain.
        If PF_TABLEEXISTS("Save_SortCodeSet", 0, PD_connection_DATA, False) Then
            PD_SQLWORK = "Select * From Save_SortCodeSet"
            PDADAPTER_DATA = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            dtPM = New DataTable()
            PDADAPTER_DATA.Fill(dtPM)
        End If

        If dtPM IsNot Nothing Then
            With dtPM
                ' Only row 0 is read, and buttonRun_Click always writes exactly one row.
                Me.comboShip.Text = CStr(.Rows(0)("SortingShip"))

                ' This is called explicitly because setting Text does not raise
                ' SelectionChangeCommitted. It must run before the restores below, since it binds
                ' ComboPost and ComboSort that they select into.
                S_SHIP_SELECT()

                If Not ("" = .Rows(0)("SortingPost")) Then
                    ' Saved codes have the form F plus three digits, as written by
                    ' buttonRun_Click; Substring(1, 3) drops the F, for example "F012" becomes
                    ' "012".
                    Me.ComboPost.SelectedValue = .Rows(0)("SortingPost").ToString().Substring(1, 3)
                End If
                If Not ("" = .Rows(0)("SortingPost1")) Then
                    Me.ComboPost1.SelectedValue = .Rows(0)("SortingPost1").ToString().Substring(1, 3)
                End If
                If Not ("" = .Rows(0)("SortingPost2")) Then
                    Me.ComboPost2.SelectedValue = .Rows(0)("SortingPost2").ToString().Substring(1, 3)
                End If
                If Not ("" = .Rows(0)("SortingSort")) Then
                    Me.ComboSort.SelectedValue = .Rows(0)("SortingSort").ToString().Substring(1, 3)
                End If
                If Not ("" = .Rows(0)("SortingSort1")) Then
                    Me.ComboSort1.SelectedValue = .Rows(0)("SortingSort1").ToString().Substring(1, 3)
                End If
                If Not ("" = .Rows(0)("SortingSort2")) Then
                    Me.ComboSort2.SelectedValue = .Rows(0)("SortingSort2").ToString().Substring(1, 3)
                End If
            End With
        End If

    End Sub

    '========================================================================================
    '   キャンセルボタンクリックイベント                  Private buttonCancel_Click
    '========================================================================================
    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        ' Cancel leaves the custom* properties and Save_SortCodeSet unchanged.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
        Me.Dispose()
    End Sub
    '========================================================================================
    '   実行ボタンクリックイベント                  Private buttonRun_Click
    '========================================================================================
    Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click

        Dim getSortPro As String = ""

        ' The company or template name is always recorded, whether or not the primary pair is
        ' shown.
        customShip = Me.comboShip.Text

        ' The primary pair is validated only when S_SHIP_SELECT has shown it, that is, for a
        ' template not listed in YBNO_SHIP.
        If comboPost.Visible = True Then
            If "" = comboPost.Text Then
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrPostal"))
                Exit Sub
            End If

            Try
                With DirectCast(Me.Controls("comboPost"), ComboBox)
                    ' The field number is zero-padded to three digits, for example SelectedValue 7
                    ' gives "F007". A conversion failure leaves the method with no message.
                    getSortPro = "F" & (CInt(.SelectedValue.ToString())).ToString("000")
                End With
            Catch ex As Exception
                Exit Sub
            End Try
            customPost = getSortPro


            ' A missing sort field blocks the run with the sorting error message.
            If Nothing = DirectCast(Me.Controls("comboSort"), ComboBox).SelectedValue Then
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrSorting"))
                Exit Sub
            End If
            Try
                With DirectCast(Me.Controls("comboSort"), ComboBox)
                    getSortPro = "F" & (CInt(.SelectedValue.ToString())).ToString("000")
                End With
            Catch ex As Exception
                Exit Sub
            End Try
            customSort = getSortPro
        End If

        ' At least one of the two secondary postal fields must be chosen.
        If "" = comboPost1.Text AndAlso "" = comboPost2.Text Then
            basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrPostal"))
            Exit Sub
        End If

        If "" <> comboPost1.Text Then
            Try
                With DirectCast(Me.Controls("comboPost1"), ComboBox)
                    If Nothing <> .SelectedValue.ToString() Then
                        getSortPro = "F" & (CInt(.SelectedValue.ToString())).ToString("000")
                    End If
                End With
            Catch ex As Exception
                Exit Sub
            End Try
            ' getSortPro is shared by all the pairs, so each branch overwrites it before storing
            ' it into its own property.
            customPost1 = getSortPro
        End If
        If "" <> comboPost2.Text Then
            Try
                With DirectCast(Me.Controls("comboPost2"), ComboBox)
                    getSortPro = "F" & (CInt(.SelectedValue.ToString())).ToString("000")
                End With
            Catch ex As Exception
                Exit Sub
            End Try
            customPost2 = getSortPro
        End If

        ' Each chosen secondary postal field needs its own sort field.
        If "" <> comboPost1.Text Then
            If Nothing = DirectCast(Me.Controls("comboSort1"), ComboBox).SelectedValue Then
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrSorting"))
                Exit Sub
            End If
            Try
                With DirectCast(Me.Controls("comboSort1"), ComboBox)
                    getSortPro = "F" & (CInt(.SelectedValue.ToString())).ToString("000")
                End With
            Catch ex As Exception
                Exit Sub
            End Try
            ' customSort1 is assigned before the equality check, so a rejected run still leaves it
            ' set.
            customSort1 = getSortPro
            ' One field cannot be both the postal key and the sort key of the same pair; the F_No
            ' values are compared as text.
            If DirectCast(Me.Controls("comboPost1"), ComboBox).SelectedValue.ToString() = DirectCast(Me.Controls("comboSort1"), ComboBox).SelectedValue.ToString() Then
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrSorting"))
                Exit Sub
            End If
        End If


        If "" <> comboPost2.Text Then
            If Nothing = DirectCast(Me.Controls("comboSort2"), ComboBox).SelectedValue Then
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrSorting"))
                Exit Sub
            End If
            Try
                With DirectCast(Me.Controls("comboSort2"), ComboBox)
                    getSortPro = "F" & (CInt(.SelectedValue.ToString())).ToString("000")
                End With
            Catch ex As Exception
                Exit Sub
            End Try
            customSort2 = getSortPro
            ' The same rule applies to the second pair: its postal and sort fields must differ.
            If DirectCast(Me.Controls("comboPost2"), ComboBox).SelectedValue.ToString() = DirectCast(Me.Controls("comboSort2"), ComboBox).SelectedValue.ToString() Then
                basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("ErrSorting"))
                Exit Sub
            End If
        End If


        ' By the time the user is asked to confirm, the custom* properties are already set;
        ' answering No only skips saving and closing.
        If MsgBoxResult.No = basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
            Exit Sub
        End If

        '開く。
        If PD_connection_DATA.State = ConnectionState.Closed Then
            ' The connection is opened only if it is closed, and it is closed again once the table
            ' is written.
            PD_connection_DATA.Open()
        End If

        '''Save_SortCodeSetは消す。
        If PF_TABLEEXISTS("Save_SortCodeSet", 0, PD_connection_DATA, True) Then
            ' SELECT ... INTO below creates the table, so any earlier one is dropped first; this
            ' keeps Save_SortCodeSet at a single row.
            PD_SQLWORK = "Drop Table Save_SortCodeSet"
            PD_command_DATA.CommandText = PD_SQLWORK
            PD_command_DATA.ExecuteNonQuery()
        End If

        'Save_SortCodeSetを作る
        PD_SQLWORK = "Select '" & Replace(customShip, "'", "''") & "' As SortingShip," &
                                "'" & customPost & "' As SortingPost," &
                                "'" & customPost1 & "' As SortingPost1," &
                                "'" & customPost2 & "' As SortingPost2," &
                                "'" & customSort & "' As SortingSort," &
                                "'" & customSort1 & "' As SortingSort1," &
                                "'" & customSort2 & "' As SortingSort2 " &
                                " Into Save_SortCodeSet"
        ' Builds the one-row table from literals. Single quotes in the ship name are doubled; the
        ' code fields are either F plus digits or empty.
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()

        If PD_connection_DATA.State = ConnectionState.Open Then
            PD_connection_DATA.Close()
        End If

        ' OK is set only after the settings have been saved.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub


    ''' <summary>
    ''' This event fires only on a user's selection, not when Text is set in code.
    ''' </summary>
    Private Sub comboShip_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles comboShip.SelectionChangeCommitted


        S_SHIP_SELECT()

    End Sub

    ''' <summary>
    ''' Reloads YBNO_SHIP to decide whether the current comboShip text is a shipping company or a
    ''' template, then shows and binds the primary pair only for templates.
    ''' </summary>
    Private Sub S_SHIP_SELECT()

        Dim stVisible As Boolean = True

        PD_SQLWORK = "SELECT SHIPCOMPANY,SHIPTABLE,SHIPORDER FROM YBNO_SHIP ORDER BY SHIPORDER"

        Dim dsPostPost As DataSet
        Dim obAdpAccess As OleDbDataAdapter = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_POST)
        dsPostPost = New DataSet()
        obAdpAccess.Fill(dsPostPost, "YBNO_SHIP")

        Dim dtPostPost As DataTable
        dtPostPost = New DataTable()

        Dim obAccess As OleDbDataAdapter = Nothing
        Dim obCmdAccess As OleDbCommandBuilder = Nothing

        obAccess = New OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_POST)
        obCmdAccess = New OleDbCommandBuilder(obAccess)
        obAccess.Fill(dtPostPost)

        '運送会社チェック
        For ct As Integer = 0 To dtPostPost.Rows.Count - 1
            ' This is an exact text match against SHIPCOMPANY, so any listed company hides the
            ' pair.
            If Me.comboShip.Text = dtPostPost.Rows(ct)("SHIPCOMPANY") Then
                stVisible = False
                Exit For
            End If
        Next

        '''Directテンプレートの場合、項目の選択は不要とする。
        LabelPost.Visible = stVisible
        ' Both labels and both combos of the primary pair share the one visibility flag.
        LabelSort.Visible = stVisible
        comboPost.Visible = stVisible
        comboSort.Visible = stVisible
        dsPostPost.Dispose()


        Dim dstPostPost As DataSet
        dstPostPost = New DataSet
        ' When the pair is hidden, ComboPost and ComboSort are not rebound and keep any earlier
        ' binding.
        If stVisible Then
            ' The bracketed path form reads SMMask from the database named by the selected entry
            ' in the data folder, through the same connection. Only rows of the string F_Type are
            ' listed, ordered by F_No.
            PD_SQLWORK = "SELECT F_No,F_Name FROM [" & PD_SYSTEM_SETTING.sDataFolder & Me.comboShip.Text & "].[SMMask] Where F_Type='文字列' ORDER BY F_NO"
            Dim AdpPostPost2 As OleDb.OleDbDataAdapter
            AdpPostPost2 = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)

            dstPostPost = New DataSet
            ' As in Load, each combo gets its own freshly filled DataSet so the two selections
            ' stay independent.
            AdpPostPost2.Fill(dstPostPost, "SMMask")
            With ComboPost
                .DataSource = dstPostPost.Tables("SMMask")
                .DisplayMember = "F_Name"
                .ValueMember = "F_No"
                ' The combo starts at F_No 0; Load may override this afterwards with a saved
                ' value.
                .SelectedValue = 0
            End With
            dstPostPost = New DataSet
            AdpPostPost2.Fill(dstPostPost, "SMMask")
            With ComboSort
                .DataSource = dstPostPost.Tables("SMMask")
                .DisplayMember = "F_Name"
                .ValueMember = "F_No"
                .SelectedValue = 0
            End With
        End If


    End Sub

End Class
