' Runs a modal dialog that edits the section layout of a list-style print form: fifteen section
' heights, five page-break flags, five grouping keys and five total items, all exchanged with the
' caller through the public custom* properties. The caller sets those properties, plus csOForm,
' csDATATABLE_ADDITEM, Custom_PictureBox and the margins, before showing the form. Load fills the
' combo boxes from the SMMask table and copies the properties into the controls. OK copies the
' controls back and closes with DialogResult.OK. Heights are held at ten times the displayed
' value. Double-clicking a total label builds a new print-item row and PictureBox for the caller's
' layout rather than changing this dialog's results.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D

Public Class dSListSection

    Public Property customFormNo As Integer = 0
    Public Property customFormName As String = ""
    ''' <summary>
    ''' Owning layout form; LabelTotal_DoubleClick looks up its "picBox" Panel and "picbox" control,
    ''' so this must be set before a total label is double-clicked.
    ''' </summary>
    Public Property csOForm As System.Windows.Forms.Form
    ''' <summary>
    ''' Section heights at ten times the text-box value: 0 report head, 1 page head, 2-6 group 1-5
    ''' heads, 7 details, 8-12 group 5 down to group 1 foots, 13 page foot, 14 report foot; e.g. 25
    ''' shows as 2.500.
    ''' </summary>
    Public Property customHEIGHT0 As Single = 0
    Public Property customHEIGHT1 As Single = 0
    Public Property customHEIGHT2 As Single = 0
    Public Property customHEIGHT3 As Single = 0
    Public Property customHEIGHT4 As Single = 0
    Public Property customHEIGHT5 As Single = 0
    Public Property customHEIGHT6 As Single = 0
    Public Property customHEIGHT7 As Single = 0
    Public Property customHEIGHT8 As Single = 0
    Public Property customHEIGHT9 As Single = 0
    Public Property customHEIGHT10 As Single = 0
    Public Property customHEIGHT11 As Single = 0
    Public Property customHEIGHT12 As Single = 0
    Public Property customHEIGHT13 As Single = 0
    Public Property customHEIGHT14 As Single = 0
    ''' <summary>
    ''' Grouping keys for comboItem1-5: -1 means nothing chosen, 0 the 登録番号 entry, 501 the 作業連番
    ''' entry, and any other value an SMMask F_No.
    ''' </summary>
    Public Property customGROUP0 As Integer = 0
    Public Property customGROUP1 As Integer = 0
    Public Property customGROUP2 As Integer = 0
    Public Property customGROUP3 As Integer = 0
    Public Property customGROUP4 As Integer = 0
    ''' <summary>
    ''' Page-break flags, copied one-to-one to and from checkPage1-5.
    ''' </summary>
    Public Property customPAGE0 As Boolean = False
    Public Property customPAGE1 As Boolean = False
    Public Property customPAGE2 As Boolean = False
    Public Property customPAGE3 As Boolean = False
    Public Property customPAGE4 As Boolean = False
    ''' <summary>
    ''' Total items for comboTotal1-5: 0 means none (unlike the -1 used by the grouping keys), 999
    ''' the 固定カウント entry, otherwise the F_No of a numeric SMMask field.
    ''' </summary>
    Public Property customTOTAL0 As Integer = 0
    Public Property customTOTAL1 As Integer = 0
    Public Property customTOTAL2 As Integer = 0
    Public Property customTOTAL3 As Integer = 0
    Public Property customTOTAL4 As Integer = 0

    Dim sMsg As PD_XML_MSGBOX_TYPE              '送信データ

    Const C_OBJ_NONSELECT As DashStyle = DashStyle.Dot
    Const C_OBJ_RETSELECT As DashStyle = DashStyle.Solid
    ''' <summary>
    ''' Becomes True once LabelTotal_DoubleClick has built an item row; nothing in this class sets
    ''' it back to False.
    ''' </summary>
    Dim S_ADD As Boolean = False
    ''' <summary>
    ''' Pixel offsets of the layout origin: a new item starts at (csMarginLeft, csMarginTop) when no
    ''' item below them is selected, and they are subtracted before positions are converted to
    ''' ImgTop/ImgLeft.
    ''' </summary>
    Public Property csMarginTop As Integer = 0
    Public Property csMarginLeft As Integer = 0
    Public csDATATABLE_ADDITEM As DataTable = Nothing
    ''' <summary>
    ''' Parent control for the PictureBox that a double-clicked total label creates.
    ''' </summary>
    Public Custom_PictureBox As PictureBox = Nothing

    <System.Security.Permissions.UIPermissionAttribute(System.Security.Permissions.SecurityAction.Demand,
                                                        Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        'Enter が押された
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then
            'Enter キーをTABキーに変換する
            ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            Return True
        Else
            ' All other keys, including Ctrl+Enter and Alt+Enter, get the standard handling.
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    '################################################################################
    '　処 理 名　：Ｏｋボタンクリック処理
    '
    '　関 数 名　：OK_Button_Click
    '
    '　機能詳細　：Ｏｋボタンを押して時にポップアップのフォームの値を読み込む
    '
    '　備　　考　：なし
    '################################################################################
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        'データ登録処理
        Me.DialogResult = DialogResult.OK
        ' Each text box is multiplied by ten, e.g. "2.500" becomes 25. The text is expected to be
        ' numeric: KeyPress filters typing, LostFocus rewrites anything else as 0.000, and
        ' disabled group boxes keep the formatted text Load gave them.
        Me.customHEIGHT0 = CSng(textHead.Text) * 10
        Me.customHEIGHT1 = CSng(textPageHead.Text) * 10
        Me.customHEIGHT2 = CSng(textGroup1Head.Text) * 10
        Me.customHEIGHT3 = CSng(textGroup2Head.Text) * 10
        Me.customHEIGHT4 = CSng(textGroup3Head.Text) * 10
        Me.customHEIGHT5 = CSng(textGroup4Head.Text) * 10
        Me.customHEIGHT6 = CSng(textGroup5Head.Text) * 10
        Me.customHEIGHT7 = CSng(textDetails.Text) * 10
        ' Foot fields are read in reverse group order, so HEIGHT8 is group 5's foot and HEIGHT12
        ' group 1's, nesting the sections around the details.
        Me.customHEIGHT8 = CSng(textGroup5Foot.Text) * 10
        Me.customHEIGHT9 = CSng(textGroup4Foot.Text) * 10
        Me.customHEIGHT10 = CSng(textGroup3Foot.Text) * 10
        Me.customHEIGHT11 = CSng(textGroup2Foot.Text) * 10
        Me.customHEIGHT12 = CSng(textGroup1Foot.Text) * 10
        Me.customHEIGHT13 = CSng(textPageFoot.Text) * 10
        Me.customHEIGHT14 = CSng(textFoot.Text) * 10

        Me.customPAGE0 = Me.checkPage1.Checked
        Me.customPAGE1 = Me.checkPage2.Checked
        Me.customPAGE2 = Me.checkPage3.Checked
        Me.customPAGE3 = Me.checkPage4.Checked
        Me.customPAGE4 = Me.checkPage5.Checked

        ' Empty combo text is stored as -1; otherwise the selected CL_COMBOCOLUMN's index (0, an
        ' F_No or 501) is taken.
        If Me.comboItem1.Text = "" Then
            Me.customGROUP0 = -1
        Else
            Me.customGROUP0 = CType(Me.comboItem1.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If

        If Me.comboItem2.Text = "" Then
            Me.customGROUP1 = -1
        Else
            Me.customGROUP1 = CType(Me.comboItem2.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If

        If Me.comboItem3.Text = "" Then
            Me.customGROUP2 = -1
        Else
            Me.customGROUP2 = CType(Me.comboItem3.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If

        If Me.comboItem4.Text = "" Then
            Me.customGROUP3 = -1
        Else
            Me.customGROUP3 = CType(Me.comboItem4.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If

        If Me.comboItem5.Text = "" Then
            Me.customGROUP4 = -1
        Else
            Me.customGROUP4 = CType(Me.comboItem5.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If

        '集計
        If Me.comboTotal1.Text = "" Then
            Me.customTOTAL0 = 0
        Else
            Me.customTOTAL0 = CType(Me.comboTotal1.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If
        If Me.comboTotal2.Text = "" Then
            Me.customTOTAL1 = 0
        Else
            Me.customTOTAL1 = CType(Me.comboTotal2.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If
        If Me.comboTotal3.Text = "" Then
            Me.customTOTAL2 = 0
        Else
            Me.customTOTAL2 = CType(Me.comboTotal3.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If
        If Me.comboTotal4.Text = "" Then
            Me.customTOTAL3 = 0
        Else
            Me.customTOTAL3 = CType(Me.comboTotal4.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If
        If Me.comboTotal5.Text = "" Then
            Me.customTOTAL4 = 0
        Else
            Me.customTOTAL4 = CType(Me.comboTotal5.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX
        End If

        ' DialogResult was set at the start, so the caller sees OK once the form closes.
        Me.Close()
    End Sub

    '################################################################################
    '　処 理 名　：キャンセルボタンクリック処理
    '
    '　関 数 名　：Cancel_Button_Click
    '
    '　機能詳細　：キャンセルボタンを押した時はポップアップのフォームのデータを
    '　　　　　　　破棄してフォームチェンジ
    '　備　　考　：なし
    '################################################################################
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' The custom* properties are left untouched, so the caller's earlier values remain after
        ' Cancel.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    '################################################################################
    '　処 理 名　：フォームロード処理
    '
    '　関 数 名　：dSListSection_Load
    '
    '　機能詳細　：項目一覧の読込と各項目の初期値設定を行う
    '
    '　備　　考　：なし
    '################################################################################
    Private Sub dSListSection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'ポップアップフォントメッセージ座標及び背景色設定     
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")
        Me.KeyPreview = True              'フォームのキー制御
        Me.Font = PD_FONT_POPUP             'フォントサイズの設定

        ' A failed control-attribute setup only shows a message and loading continues; an
        ' exception here is reported, and the rest of Load still runs.
        Try
            'フォーム項目属性設定'
            If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1) = False Then
                Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" +
                PF_XMLSTRING_INDEX("FormControlSetErr"))
            End If

            ' Every text box in groupSection gets the numeric key filter and the reformat-on-leave
            ' handler. Only the head, foot, page head/foot and details boxes start enabled; the
            ' group boxes are enabled later when their key combo gains text.
            For Each baseCon As Control In Me.groupSection.Controls
                If TypeOf baseCon Is TextBox Then
                    With DirectCast(baseCon, TextBox)
                        AddHandler .KeyPress, AddressOf txtBox_KeyPress
                        AddHandler .LostFocus, AddressOf txtBox_LostFocus
                        Select Case (.Name)
                            Case "textHead",
                                "textFoot",
                                "textPageHead",
                                "textPageFoot",
                                "textDetails"
                                .Enabled = True
                            Case Else
                                .Enabled = False
                        End Select
                    End With
                End If
            Next baseCon
            ' Only the five labelTotal labels get the double-click handler that adds a total item
            ' to the layout.
            For Each baseCon As Control In Me.groupTotal.Controls
                If TypeOf baseCon Is Label Then
                    With DirectCast(baseCon, Label)
                        Select Case (.Name)
                            Case "labelTotal1",
                                "labelTotal2",
                                "labelTotal3",
                                "labelTotal4",
                                "labelTotal5"
                                AddHandler .DoubleClick, AddressOf LabelTotal_DoubleClick
                        End Select
                    End With
                End If
            Next baseCon
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        Dim StrBuff As String = ""
        Dim O_DT As System.Data.DataTable = New System.Data.DataTable         'データテーブル定義
        '対象データのみ取り出す'
        PD_SQLWORK = "SELECT F_No,F_Name FROM SMMask Where F_Dnp=False Order By F_No"
        Dim ADAPTER As OleDbDataAdapter
        ADAPTER = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        O_DT = New System.Data.DataTable()
        ADAPTER.Fill(O_DT)
        If O_DT.Rows.Count > 0 Then
            For Each baseCon As Control In Me.groupItem.Controls
                If TypeOf baseCon Is ComboBox Then
                    With DirectCast(baseCon, ComboBox)
                        .Items.Add(New CL_COMBOCOLUMN(0, "登録番号"))
                        For P_i As Integer = 0 To O_DT.Rows.Count - 1
                            .Items.Add(New CL_COMBOCOLUMN(CInt(O_DT.Rows(P_i)("F_No").ToString), O_DT.Rows(P_i)("F_Name").ToString))
                        Next P_i
                        .Items.Add(New CL_COMBOCOLUMN(501, "作業連番"))
                        AddHandler .TextChanged, AddressOf comboItem_TextChanged
                    End With
                End If
            Next baseCon
        End If

        O_DT.Dispose()
        ADAPTER.Dispose()

        ' Total combos list only fields of type 数値 plus 固定カウント (999); they have no "none" entry,
        ' so empty text is how OK gets 0.
        PD_SQLWORK = "SELECT F_No,F_Name FROM SMMask Where F_Dnp=False And F_Type='数値' Order By F_No"
        ADAPTER = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        O_DT = New System.Data.DataTable()
        ADAPTER.Fill(O_DT)
        If O_DT.Rows.Count > 0 Then
            For Each baseCon As Control In Me.groupTotal.Controls
                If TypeOf baseCon Is ComboBox Then
                    With DirectCast(baseCon, ComboBox)
                        For P_i As Integer = 0 To O_DT.Rows.Count - 1
                            .Items.Add(New CL_COMBOCOLUMN(CInt(O_DT.Rows(P_i)("F_No").ToString), O_DT.Rows(P_i)("F_Name").ToString))
                        Next P_i
                        .Items.Add(New CL_COMBOCOLUMN(999, "固定カウント"))
                    End With
                End If
            Next baseCon
        End If

        ' Heights are shown at a tenth of the stored value with three decimals, e.g. 25 gives
        ' 2.500. These run before the combo texts below are set: setting a combo's text fires
        ' comboItem_TextChanged, which only enables the matching group boxes and keeps these
        ' values.
        textHead.Text = Format(CSng(customHEIGHT0 * 0.1F), "0.000")
        textPageHead.Text = Format(CSng(customHEIGHT1 * 0.1F), "0.000")
        textGroup1Head.Text = Format(CSng(customHEIGHT2 * 0.1F), "0.000")
        textGroup2Head.Text = Format(CSng(customHEIGHT3 * 0.1F), "0.000")
        textGroup3Head.Text = Format(CSng(customHEIGHT4 * 0.1F), "0.000")
        textGroup4Head.Text = Format(CSng(customHEIGHT5 * 0.1F), "0.000")
        textGroup5Head.Text = Format(CSng(customHEIGHT6 * 0.1F), "0.000")
        textDetails.Text = Format(CSng(customHEIGHT7 * 0.1F), "0.000")
        textGroup5Foot.Text = Format(CSng(customHEIGHT8 * 0.1F), "0.000")
        textGroup4Foot.Text = Format(CSng(customHEIGHT9 * 0.1F), "0.000")
        textGroup3Foot.Text = Format(CSng(customHEIGHT10 * 0.1F), "0.000")
        textGroup2Foot.Text = Format(CSng(customHEIGHT11 * 0.1F), "0.000")
        textGroup1Foot.Text = Format(CSng(customHEIGHT12 * 0.1F), "0.000")

        textPageFoot.Text = Format(CSng(customHEIGHT13 * 0.1F), "0.000")
        textFoot.Text = Format(CSng(customHEIGHT14 * 0.1F), "0.000")

        checkPage1.Checked = customPAGE0
        checkPage2.Checked = customPAGE1
        checkPage3.Checked = customPAGE2
        checkPage4.Checked = customPAGE3
        checkPage5.Checked = customPAGE4

        '改頁項目1
        Select Case customGROUP0
            ' -1 leaves the combo empty, so group 1's boxes stay disabled. 0 and 501 map to the
            ' fixed entries. Any other number is looked up by F_No, and the combo stays empty if
            ' no name comes back.
            Case -1
            Case 0
                comboItem1.Text = "登録番号"
            Case 501
                comboItem1.Text = "作業連番"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customGROUP0
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then
                    comboItem1.Text = StrBuff
                End If
        End Select

        '改頁項目2
        Select Case customGROUP1
            Case -1
            Case 0
                comboItem2.Text = "登録番号"
            Case 501
                comboItem2.Text = "作業連番"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customGROUP1
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then comboItem2.Text = StrBuff
        End Select

        '改頁項目3
        Select Case customGROUP2
            Case -1 '選択なし　無処理
            Case 0
                comboItem3.Text = "登録番号"
            Case 501
                comboItem3.Text = "作業連番"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customGROUP2
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then comboItem3.Text = StrBuff
        End Select

        '改頁項目4
        Select Case customGROUP3
            Case -1 '選択なし　無処理
            Case 0
                comboItem4.Text = "登録番号"
            Case 501
                comboItem4.Text = "作業連番"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customGROUP3
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then comboItem4.Text = StrBuff
        End Select

        '改頁項目5
        Select Case customGROUP4
            Case -1 '選択なし　無処理
            Case 0
                comboItem5.Text = "登録番号"
            Case 501
                comboItem5.Text = "作業連番"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customGROUP4
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then comboItem5.Text = StrBuff
        End Select

        '集計１
        Select Case customTOTAL0
            ' 0 leaves the total combo empty and 999 shows 固定カウント. Other numbers are looked up in
            ' SMMask, so an F_No with no name leaves the combo blank, and OK would then store 0.
            Case 0
            Case 999
                comboTotal1.Text = "固定カウント"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customTOTAL0
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then comboTotal1.Text = StrBuff
        End Select

        '集計２
        Select Case customTOTAL1
            Case 0
            Case 999
                comboTotal2.Text = "固定カウント"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customTOTAL1
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then comboTotal2.Text = StrBuff
        End Select

        '集計３
        Select Case customTOTAL2
            Case 0
            Case 999
                comboTotal3.Text = "固定カウント"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customTOTAL2
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then comboTotal3.Text = StrBuff
        End Select

        '集計４
        Select Case customTOTAL3
            Case 0
            Case 999
                comboTotal4.Text = "固定カウント"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customTOTAL3
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then comboTotal4.Text = StrBuff
        End Select

        '集計５
        Select Case customTOTAL4
            Case 0
            Case 999
                comboTotal5.Text = "固定カウント"
            Case Else
                PD_SQLWORK = "SELECT F_Name FROM SMMask Where F_No=" & Me.customTOTAL4
                StrBuff = PF_EXECUTESCALAR(PD_SQLWORK, 0)
                If StrBuff <> "" Then comboTotal5.Text = StrBuff
        End Select

    End Sub

    ''' <summary>
    ''' Hands each key to PF_KEYPRESS with NUMERIC_Only; its result becomes Handled, and a handled
    ''' key is not entered into the box.
    ''' </summary>
    Private Sub txtBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        e.Handled = PF_KEYPRESS(Data_Kind.NUMERIC_Only, e.KeyChar)
    End Sub

    ''' <summary>
    ''' Shared by comboItem1-5 and dispatched on the control name. Clearing a key resets that
    ''' group's head and foot to 0.000 and disables them, so OK stores 0 for those sections. Any
    ''' text re-enables them without changing their values.
    ''' </summary>
    Private Sub comboItem_TextChanged(sender As Object, e As EventArgs)
        Dim wkCombo As ComboBox = DirectCast(sender, ComboBox)
        Dim comboIndex As String = wkCombo.Name
        If wkCombo.Text = "" Then
            Select Case comboIndex
                Case "comboItem1"
                    Me.textGroup1Foot.Text = "0.000"
                    Me.textGroup1Foot.Enabled = False
                    Me.textGroup1Head.Text = "0.000"
                    Me.textGroup1Head.Enabled = False
                Case "comboItem2"
                    Me.textGroup2Foot.Text = "0.000"
                    Me.textGroup2Foot.Enabled = False
                    Me.textGroup2Head.Text = "0.000"
                    Me.textGroup2Head.Enabled = False
                Case "comboItem3"
                    Me.textGroup3Foot.Text = "0.000"
                    Me.textGroup3Foot.Enabled = False
                    Me.textGroup3Head.Text = "0.000"
                    Me.textGroup3Head.Enabled = False
                Case "comboItem4"
                    Me.textGroup4Foot.Text = "0.000"
                    Me.textGroup4Foot.Enabled = False
                    Me.textGroup4Head.Text = "0.000"
                    Me.textGroup4Head.Enabled = False
                Case "comboItem5"
                    Me.textGroup5Foot.Text = "0.000"
                    Me.textGroup5Foot.Enabled = False
                    Me.textGroup5Head.Text = "0.000"
                    Me.textGroup5Head.Enabled = False
            End Select
        Else
            Select Case comboIndex
                Case "comboItem1"
                    Me.textGroup1Foot.Enabled = True
                    Me.textGroup1Head.Enabled = True
                Case "comboItem2"
                    Me.textGroup2Foot.Enabled = True
                    Me.textGroup2Head.Enabled = True
                Case "comboItem3"
                    Me.textGroup3Foot.Enabled = True
                    Me.textGroup3Head.Enabled = True
                Case "comboItem4"
                    Me.textGroup4Foot.Enabled = True
                    Me.textGroup4Head.Enabled = True
                Case "comboItem5"
                    Me.textGroup5Foot.Enabled = True
                    Me.textGroup5Head.Enabled = True
            End Select
        End If
    End Sub

    ''################################################################################
    ''　処 理 名　：テキストボックスフォーカスアウト処理
    ''
    ''　関 数 名　：txtBox_LostFocus
    ''
    ''　機能詳細　：入力値を小数点以下３桁の書式に整える
    ''
    ''　備　　考　：なし
    ''################################################################################
    Private Sub txtBox_LostFocus(sender As Object, e As EventArgs)
        ' Numbers get three decimals and anything else becomes 0.000, e.g. "2.5" gives "2.500" and
        ' "abc" gives "0.000"; an empty box also becomes 0.000.
        With DirectCast(sender, TextBox)
            If .Text <> vbNullString Then
                .Text = String.Format("{0:##0.000}", If(IsNumeric(.Text), CSng(.Text), 0.0F))
            Else
                .Text = "0.000"
            End If
        End With
    End Sub

    Private Sub LabelTotal_DoubleClick(sender As Object, e As EventArgs)
        Dim wkLabel As Label = DirectCast(sender, Label)
        ' Pads the name to 11 characters and takes what follows the tenth, so "labelTotal3" gives
        ' "3"; a name of ten characters or fewer gives a space and falls through to comboTotal5.
        Dim comboIndex As String = wkLabel.Name.PadRight(11).Substring(10)
        Dim combo As ComboBox = Nothing
        Select Case comboIndex
            Case "1"
                combo = comboTotal1
            Case "2"
                combo = comboTotal2
            Case "3"
                combo = comboTotal3
            Case "4"
                combo = comboTotal4
            Case Else
                combo = comboTotal5
        End Select

        ' An empty total combo shows a blank-item message and adds nothing.
        If combo.Text = vbNullString Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" + PF_XMLSTRING_INDEX("labelTotal1"), _
                         "MsgBox" + PF_XMLSTRING_INDEX("Blank"))
            Return
        End If

        Dim wk_ADD As New ListView
        Dim WX As Integer = -1                'Ｘ軸
        Dim WKX As Integer = Me.csMarginLeft
        Dim WKY As Integer = Me.csMarginTop

        Dim WKNO As Integer = 0
        Dim WKLine As Integer = 0
        Dim Result As Boolean = False
        Dim buffTEXT As String = Nothing
        Dim ImgDigit As Integer = 0
        Dim ImgDataNo As Integer = -1
        Dim ImgAlign As Integer = 0
        Dim ImgNo As Integer = 0
        Dim ImgKakudo As Integer = 0
        Dim dmyPic As New System.Windows.Forms.PictureBox, ImgPic As System.Windows.Forms.PictureBox
        Dim imgRow As DataRow
        Dim objRow As PC_PRINTIMAGE_CONTEXT

        objRow = New PC_PRINTIMAGE_CONTEXT

        Dim ImgFont As System.Drawing.Font = PD_FONT_PRINT
        Dim ImgStrFrmt As New StringFormat
        ImgStrFrmt.FormatFlags = StringFormatFlags.FitBlackBox

        ' Requires csOForm to hold a Panel named picBox that contains a PictureBox named picCps.
        dmyPic = DirectCast(DirectCast(Me.csOForm.Controls("picBox"), Panel).Controls("picCps"), PictureBox)
        ImgNo = 1
        ' Encodes the slot in the thousands as the column index plus slot × 1000; e.g. F_No 12 in
        ' comboTotal3 gives 3012, and 固定カウント (999) in comboTotal1 gives 1999.
        ImgDataNo = CType(combo.SelectedItem, CL_COMBOCOLUMN).CL_COMBOCOLUMN_INDEX + (CInt(comboIndex) * 1000)
        buffTEXT = combo.Text
        ImgDigit = 8
        ImgAlign = 1

        ' NewRow gives a row with the table's columns. Each Single, String, Byte, Boolean or Int32
        ' column gets a zero, False or empty value first; columns of other types keep the value
        ' NewRow gave them.
        imgRow = Me.csDATATABLE_ADDITEM.NewRow()
        '行の各列に初期値を設定
        For P_i = 0 To imgRow.Table.Columns.Count - 1
            Select Case imgRow.Table.Columns(P_i).DataType.ToString()
                Case "System.Single"
                    imgRow.Item(imgRow.Table.Columns(P_i).ColumnName) = CSng(0)
                Case "System.String"
                    imgRow.Item(imgRow.Table.Columns(P_i).ColumnName) = ""
                Case "System.Byte"
                    imgRow.Item(imgRow.Table.Columns(P_i).ColumnName) = 0
                Case "System.Boolean"
                    imgRow.Item(imgRow.Table.Columns(P_i).ColumnName) = CBool(0)
                Case "System.Int32"
                    imgRow.Item(imgRow.Table.Columns(P_i).ColumnName) = CLng(0)
            End Select
        Next P_i
        'フォームコントロール作成
        ImgPic = New PictureBox

        ' The item is type 8, with the combo's display text as ImgText and ImgLine left at 0.
        imgRow("ImgType") = 8
        imgRow("ImgDataNo") = ImgDataNo
        imgRow("ImgLine") = WKLine
        imgRow("ImgText") = buffTEXT
        Dim brush As System.Drawing.Brush = New System.Drawing.SolidBrush(objRow.sFONTCOLOR)

        ' The current row count becomes the new item's number, used in its control name picImg<n>
        ' and as its Tag and CtlTag.
        WX = csDATATABLE_ADDITEM.Rows.Count
        '選択中の項目の下端を開始位置とする
        For Each imgRow1 As DataRow In csDATATABLE_ADDITEM.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
            Dim pic As PictureBox = DirectCast(imgRow1("CtlObj"), PictureBox)
            If WKY < pic.Bottom Then
                WKX = pic.Left
                WKY = pic.Bottom
            End If
        Next

        imgRow("Digit") = ImgDigit
        imgRow("Font") = ImgFont
        imgRow("FontColor") = System.Drawing.Color.FromArgb(CInt("-16777216"))

        imgRow("ImgAlign") = CByte(ImgAlign)

        ImgPic.Name = "picImg" & WX.ToString
        imgRow("CtlName") = ImgPic.Name
        ImgPic.Tag = WX
        imgRow("CtlTag") = WX
        imgRow(PD_IMAGEDATA_SCALING) = 100L
        brush.Dispose()
        brush = New System.Drawing.SolidBrush(objRow.sFONTCOLOR)

        ImgPic.Location = New System.Drawing.Point(WKX, WKY)
        imgRow("CtlTop") = ImgPic.Top
        imgRow("CtlLeft") = ImgPic.Left
        imgRow(PD_IMAGEDATA_KAKUDO) = 0L

        ' Size comes from PF_PRINTOBJSIZE for eight digits in the print font; CtlHeight and
        ' CtlWidth are read only after it is applied.
        ImgPic.Size = PF_PRINTOBJSIZE(ImgFont, ImgDigit, "")

        ImgPic.BackColor = System.Drawing.Color.Transparent
        imgRow("CtlHeight") = ImgPic.Height
        imgRow("CtlWidth") = ImgPic.Width

        ' Parenting to Custom_PictureBox puts the item on the layout surface, and BringToFront
        ' keeps it above that surface's existing items.
        ImgPic.Parent = Custom_PictureBox


        ImgPic.BringToFront()

        ' Positions are stored relative to the margins and scaled by PD_PIXELSMM_X/Y; e.g. a top
        ' 40 pixels below csMarginTop is stored as 40 × PD_PIXELSMM_Y.
        imgRow("ImgTop") = CInt(ImgPic.Top - csMarginTop) * PD_PIXELSMM_Y
        imgRow("ImgLeft") = CInt(ImgPic.Left - csMarginLeft) * PD_PIXELSMM_X

        imgRow("ImgHeight") = ImgPic.Height * PD_PIXELSMM_Y

        imgRow("ImgWidth") = ImgPic.Width * PD_PIXELSMM_X
        If CByte(imgRow("ImgAlign")) > 3 Then
            imgRow("ImgBmpHeight") = ImgPic.Height * PD_PIXELSMM_Y
            imgRow("ImgBmpWidth") = ImgPic.Width * PD_PIXELSMM_X

        End If

        imgRow("CtlObj") = ImgPic

        WKY = WKY + ImgPic.Height        '開始Y位置を加算

        WX = WX + 1 '開始X位置を+1

        ' The finished row is passed on through the shared PD_ROWFORMAT variable.
        PD_ROWFORMAT = imgRow
        Dim wkPic As New System.Windows.Forms.TextBox

        '最後にダミーの項目を作成して、表示倍率に対応させる
        wkPic.Name = "DmyPic" & CStr(WX + 1)
        wkPic.Name = "DmyPic" & WX
        ' The dummy text box is added to picbox and removed straight away, so no extra control
        ' stays there.
        Me.csOForm.Controls("picbox").Controls.Add(wkPic)
        Me.csOForm.Controls("picbox").Controls.Remove(wkPic)
        brush.Dispose()
        ' Records that an item was built while this dialog was open.
        S_ADD = True

    End Sub
End Class
