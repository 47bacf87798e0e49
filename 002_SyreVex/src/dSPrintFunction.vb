' Runs a modal print-options dialog for one form: the caller sets the public custom and cs
' properties, the Load handler fills two combo boxes from database tables and turns those
' properties into control text, and the OK handler validates the entry, converts the controls back
' into the same properties and closes with DialogResult.OK. The caller reads the properties
' afterwards. Cancel leaves them as they were. Two settings are packed into strings: customRENBAN
' holds a two-digit width plus a zero-padding flag, and customCLASS holds ten characters whose
' first three are either "T" or their own digit. S_RENBAN separately builds a serial-number
' element on the owner form's layout panel.
Imports System
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks

Public Class dSPrintFunction
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' フォームキープロパティ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property customFormNo As Integer = 0
    Public Property customFormName As String = ""
    Public Property customPCOUNT As Integer = 0
    Public Property customUPDATE As Boolean = False
    Public Property customUPDATENAME As String = ""
    Public Property customRENBAN As String = "0040"
    ''' <summary>
    ''' Empty means serial printing is off. Otherwise the first two characters are the digit count
    ''' and the third is "1" for zero padding or "0" for none. For example, width 4 with padding is
    ''' saved by OK as "041".
    ''' </summary>
    Public Property customNEXTNO As Integer = 0
    Public Property customNEXTCHECK As Boolean = False
    Public Property customCLASS As String = "1234567890"
    ''' <summary>
    ''' Holds the per-position flag string. Load tests only positions 0 to 2 for "T", so the default
    ''' "1234567890" shows every flag as off.
    ''' </summary>
    Public Property csOwnForm As Form = Nothing

    ''' <summary>
    ''' A solid border marks a layout rectangle as selected. S_RENBAN compares against this value
    ''' and switches matched shapes to a dotted border.
    ''' </summary>
    Const C_OBJ_RETSELECT As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid

    ''' <summary>
    ''' Semicolon-separated tokens. In each token, the characters after the first are a 1-based row
    ''' number into PD_DATATABLE_MASKALL.
    ''' </summary>
    Public Property csrequiredfields As String

    ''' <summary>
    ''' データ連携設定用フォームキープロパティ
    ''' </summary>
    ''' <remarks></remarks>

    ''' <summary>
    ''' データ連携設定の連番指定 [初期値(0)しない]
    ''' </summary>
    ''' <remarks></remarks>
    Public Property csLinkageSetting As Integer

    ''' <summary>
    ''' データ連携印刷 [初期値(False)しない]
    ''' </summary>
    ''' <remarks></remarks>
    Public Property csLinkagePrint As Boolean

    ''' <summary>
    ''' 串刺し帳票
    ''' </summary>
    ''' <remarks></remarks>
    Public Property csKushizashi As Boolean

    '''=====================================================================================================
    ''' <summary>
    ''' Enterキー押下処理
    ''' </summary>
    ''' <param name="keyData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Security.Permissions.UIPermission _
      (System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
      Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Enter with no Ctrl or Alt moves focus like Tab, and Shift+Enter moves it backwards.
        ' Returning True consumes the key so the form's default button is not triggered.
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso
            (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then

            ' ProcessTabKey takes True for forward, so the argument is True only when Shift is not
            ' held.
            ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)

            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If

    End Function

    '''=====================================================================================================
    '''<summary>
    '''     [概　要] OKボタン押下処理
    '''</summary>
    '''<param name="sender"></param>
    '''<param name="e"></param>
    '''=====================================================================================================
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonOK.Click
        ' Declared but never read in this handler.
        Dim WK_psMsgBox As New basXML.PD_XML_MSGBOX_TYPE

        ' 連番印刷が「する」選択の場合、印刷連番数が入力されているかチェック
        If comboSerial.Text = "する" Then
            ' Validation exits before DialogResult is set, so a rejected entry keeps the dialog
            ' open with no property changed.
            If textSerialDigit.Text = Nothing Then
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("textSerialDigit"),
                                                                                                                    "MsgBox" & basXML.PF_XMLSTRING_INDEX("Blank"),
                                                                                                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Exit Sub
            ElseIf CInt(textSerialDigit.Text) < 1 Or 10 < CInt(textSerialDigit.Text) Then
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("textSerialDigit"),
                                                                                                                    "MsgBox" & basXML.PF_XMLSTRING_INDEX("OutRange"),
                                                                                                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Exit Sub
            End If
        End If

        ' DialogResult is set before the properties are written, but the form only closes at the
        ' end of the handler, so the caller still receives every value.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' 印刷部数設定
        If comboPrints.Text = "印刷枚数項目" Then
            ' The text "印刷枚数項目" is stored as 0, and Load maps 0 back to the same text. Any other
            ' entry must parse as an integer.
            Me.customPCOUNT = 0
        Else
            Me.customPCOUNT = CInt(comboPrints.Text)
        End If

        ' 印刷履歴登録
        If comboHistory.Text = "する" Then
            Me.customUPDATE = True
        Else
            Me.customUPDATE = False
        End If

        ' 印刷履歴登録名称
        Me.customUPDATENAME = textHistoryName.Text

        ' 連番印刷
        If comboSerial.Text = "しない" Then
            ' An empty string is the "off" marker that Load checks for.
            Me.customRENBAN = ""
        Else
            ' Two-digit width plus a padding digit. Width 7 with padding "しない" gives "07" & "0" =
            ' "070".
            Me.customRENBAN = Format(CInt(textSerialDigit.Text), "00")
            Dim keta0 As String = "1"
            If comboSerial0.Text = "しない" Then
                keta0 = "0"
            End If
            Me.customRENBAN &= keta0
        End If

        ' 次回印刷書式
        If comboNextName.Text = "" Then
            Me.customNEXTNO = 0
        Else
            ' Stores the numeric key carried by the selected CL_COMBOCOLUMN, which Load matches
            ' against comboNextName's items to restore the display.
            Me.customNEXTNO = (CType(comboNextName.SelectedItem, BasConst.CL_COMBOCOLUMN)).CL_COMBOCOLUMN_INDEX
        End If

        ' 次回印刷確認
        If comboNextCheck.Text = "する" Then
            Me.customNEXTCHECK = True
        Else
            Me.customNEXTCHECK = False
        End If

        ' その他フラグ
        If comboReservCheck.Text = "つける" Then
            ' Builds the flag string one character per position: "T" when on, otherwise that
            ' position's own digit. Reserve on, bulk off and search view on give "T2T" & "4567890"
            ' = "T2T4567890", which keeps the length at ten characters.
            customCLASS = "T"
        Else
            customCLASS = "1"
        End If
        If comboBulkCheck.Text = "つける" Then
            customCLASS &= "T"
        Else
            customCLASS &= "2"
        End If
        If comboFindVeiw.Text = "する" Then
            customCLASS &= "T"
        Else
            customCLASS &= "3"
        End If
        ' Positions 3 to 9 are always reset to their digits, so any other characters passed in
        ' through customCLASS are dropped.
        customCLASS &= "4567890"

        ' データ連携設定
        If comboLinkageSetting.Text = "" Then
            Me.csLinkageSetting = 0
        Else
            ' An empty selection is stored as 0, the value Load treats as "no linkage".
            Me.csLinkageSetting = (CType(comboLinkageSetting.SelectedItem, BasConst.CL_COMBOCOLUMN)).CL_COMBOCOLUMN_INDEX
        End If

        ' データ連携印刷
        If comboLinkagePrint.Text = "する" Then
            Me.csLinkagePrint = True
        Else
            Me.csLinkagePrint = False
        End If

        Me.Close()
    End Sub

    '''=====================================================================================================
    '''<summary>
    '''     [概　要] 閉じるボタン押下処理
    '''</summary>
    '''<param name="sender"></param>
    '''<param name="e"></param>
    '''=====================================================================================================
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonCancel.Click
        ' Properties are not touched, so the caller's values survive a cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '''=====================================================================================================
    '''<summary>
    '''     [概　要] 印刷書式の登録
    '''</summary>
    '''<param name="sender"></param>
    '''<param name="e"></param>
    '''=====================================================================================================
    Private Sub dSPrintFunction_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim WK_adapterKFPP As OleDbDataAdapter
        Dim WK_tableKFPP As DataTable

        ' Takes the window title from the message XML, keyed by this form's Name.
        Me.Text = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text",
                                                                                   Nothing, Nothing, Nothing,
                                                                                   Nothing, Nothing, Nothing, Nothing)
        ' KeyPreview lets the form see keys before its controls do, alongside the Enter-to-Tab
        ' handling in ProcessDialogKey.
        Me.KeyPreview = True

        ' Font設定(ポップアップ用)
        Me.Font = BasConst.PD_FONT_POPUP

        Try
            ' On failure, control setup reports the error and Load continues, so the dialog can
            ' still open with partly configured controls.
            BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1, Nothing)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        WK_tableKFPP = New DataTable

        ' 次回印刷書式(帳票No,帳票名称)
        PD_SQLWORK = "SELECT FormNo,FormName FROM PPTable Where FormNo<>" & Me.customFormNo
        WK_adapterKFPP = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        WK_tableKFPP = New DataTable
        WK_adapterKFPP.Fill(WK_tableKFPP)                                                       '読み込み実行
        '--- データありの場合
        If WK_tableKFPP.Rows.Count > 0 Then
            '--- (ループ)読み込みデータをＲｅｃｏｒｄから項目へ設定
            For loopForm As Integer = 0 To WK_tableKFPP.Rows.Count - 1
                ' DirectCast needs the FormNo column to arrive boxed as Short exactly. A column of
                ' any other numeric type would throw here rather than convert.
                Me.comboNextName.Items.Add(New  _
                    BasConst.CL_COMBOCOLUMN(DirectCast(WK_tableKFPP.Rows(loopForm).Item("FormNo"), Short), WK_tableKFPP.Rows(loopForm).Item("FormName").ToString))
            Next
        End If

        ' データ連携設定
        PD_SQLWORK = "SELECT LinkageNo, LinkageName FROM SWDataLinkage Order By LinkageNo"
        WK_adapterKFPP = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        WK_tableKFPP = New DataTable
        WK_adapterKFPP.Fill(WK_tableKFPP)

        If WK_tableKFPP.Rows.Count > 0 Then
            For loopForm As Integer = 0 To WK_tableKFPP.Rows.Count - 1
                ' LinkageNo must arrive as an Integer for the same DirectCast reason. Rows come
                ' ordered by number, so the combo list appears in that order.
                Me.comboLinkageSetting.Items.Add(New  _
                    BasConst.CL_COMBOCOLUMN(DirectCast(WK_tableKFPP.Rows(loopForm).Item("LinkageNo"), Integer), WK_tableKFPP.Rows(loopForm).Item("LinkageName").ToString))
            Next
        End If

        ' メモリ開放
        WK_tableKFPP.Dispose()
        WK_adapterKFPP.Dispose()

        ' 印刷部数
        If Me.customPCOUNT = 0 Then
            ' Reverse of the OK mapping: a count of 0 shows the "印刷枚数項目" choice.
            Me.comboPrints.Text = "印刷枚数項目"
        Else
            Me.comboPrints.Text = Me.customPCOUNT.ToString
        End If

        ' 印刷履歴登録
        If Me.customUPDATE = True Then
            Me.comboHistory.Text = "する"
        Else
            Me.comboHistory.Text = "しない"
        End If

        ' 印刷履歴登録名称
        Me.textHistoryName.Text = Me.customUPDATENAME

        ' 連番印刷
        If Me.customRENBAN = "" Then
            ' With serial printing off, the width box still shows a default of 4, so switching
            ' serial printing on has a valid starting value.
            Me.comboSerial.Text = "しない"
            Me.textSerialDigit.Text = "4"
            Me.comboSerial0.Text = "しない"
        Else
            Me.comboSerial.Text = "する"
            ' Reads the two-digit width back. "041" gives CInt("04") = 4, shown as "4".
            Me.textSerialDigit.Text = CInt(Me.customRENBAN.Substring(0, 2)).ToString
            ' The third character decides the padding choice. "041" has "1", so comboSerial0 shows
            ' "する".
            If Me.customRENBAN.Substring(2, 1) = "0" Then
                Me.comboSerial0.Text = "しない"
            Else
                Me.comboSerial0.Text = "する"
            End If
        End If

        ' 予約印刷フラグ
        If Me.customCLASS.Substring(0, 1) = "T" Then
            Me.comboReservCheck.Text = "つける"
        Else
            Me.comboReservCheck.Text = "つけない"
        End If

        ' 一括印刷フラグ
        If Me.customCLASS.Substring(1, 1) = "T" Then
            Me.comboBulkCheck.Text = "つける"
        Else
            Me.comboBulkCheck.Text = "つけない"
        End If

        ' 印刷後検索表示
        If Me.customCLASS.Substring(2, 1) = "T" Then
            Me.comboFindVeiw.Text = "する"
        Else
            Me.comboFindVeiw.Text = "しない"
        End If

        ' Sets enablement explicitly because comboSerial_TextChanged does not fire when the text
        ' assigned above equals the current text.
        If Me.comboSerial.Text = "しない" Then
            Me.textSerialDigit.Enabled = False
            Me.comboSerial0.Enabled = False
        Else
            Me.textSerialDigit.Enabled = True
            Me.comboSerial0.Enabled = True
        End If


        ' 次回印刷書式
        If Me.customNEXTNO = 0 Then
            ' The loop below leaves the text unchanged when no item carries customNEXTNO, for
            ' example when it names the current form, which the query excluded.
            Me.comboNextName.Text = ""
        Else
            For iNext As Integer = 0 To Me.comboNextName.Items.Count - 1
                If Me.customNEXTNO = (CType(Me.comboNextName.Items(iNext), BasConst.CL_COMBOCOLUMN)).CL_COMBOCOLUMN_INDEX Then
                    Me.comboNextName.Text = (CType(Me.comboNextName.Items(iNext), BasConst.CL_COMBOCOLUMN)).CL_COMBOCOLUMN_STRING
                    Exit For
                End If
            Next
        End If

        ' 次回印刷確認
        If Me.customNEXTCHECK = True Then
            Me.comboNextCheck.Text = "する"
        Else
            Me.comboNextCheck.Text = "しない"
        End If

        ' データ連携設定
        If Me.csLinkageSetting = 0 Then
            Me.comboLinkageSetting.Text = ""
        Else
            For iLinkage As Integer = 0 To Me.comboLinkageSetting.Items.Count - 1
                If Me.csLinkageSetting = (CType(Me.comboLinkageSetting.Items(iLinkage), BasConst.CL_COMBOCOLUMN)).CL_COMBOCOLUMN_INDEX Then
                    Me.comboLinkageSetting.Text = (CType(Me.comboLinkageSetting.Items(iLinkage), BasConst.CL_COMBOCOLUMN)).CL_COMBOCOLUMN_STRING
                    Exit For
                End If
            Next
        End If

        ' データ連携印刷
        If Me.csLinkagePrint = True Then
            Me.comboLinkagePrint.Text = "する"
        Else
            Me.comboLinkagePrint.Text = "しない"
        End If

        ' 串刺し帳票
        If Me.csKushizashi = True Then
            ' A kushizashi form is forced to one copy and the choice is locked. This must come
            ' after the customPCOUNT restore above, which it overrides.
            Me.comboPrints.Text = "1"
            Me.comboPrints.Enabled = False
        End If

        ' The three flag rows are hidden only when sSyskbn is 2. Their combos still keep the
        ' values set above, so OK still writes them into customCLASS.
        If (BasConst.PD_SYSTEM_SETTING.sSyskbn = 2) Then
            ' 予約印刷フラグ
            Me.labelReservCheck.Visible = False
            Me.comboReservCheck.Visible = False
            ' 一括印刷フラグ
            Me.labelBulkCheck.Visible = False
            Me.comboBulkCheck.Visible = False
            ' 印刷後検索表示
            Me.labelFindVeiw.Visible = False
            Me.comboFindVeiw.Visible = False
        End If

        If "" = csrequiredfields Then
            textRequired.Text = ""
        Else
            Dim arrItms As String()

            ' A token whose characters after the first are "12" reads row index 11. The names are
            ' joined with commas, so two tokens show as "nameA,nameB".
            arrItms = csrequiredfields.Split(";")
            textRequired.Text = ""
            For iCnt As Integer = 0 To arrItms.Length - 1
                If "" <> textRequired.Text Then
                    textRequired.Text &= ","
                End If
                textRequired.Text &= PD_DATATABLE_MASKALL.Rows(Integer.Parse(arrItms(iCnt).Substring(1)) - 1).Item("F_Name").ToString
            Next
        End If

    End Sub

    '''=====================================================================================================
    '''<summary>
    '''     [概　要] 文字数チェック及び使用可能文字のチェック
    '''</summary>
    '''<param name="sender"></param>
    '''<param name="e"></param>
    '''<remarks></remarks>
    '''=====================================================================================================
    Private Sub txtBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles textSerialDigit.KeyPress
        ' Every key press passes through PF_KEYPRESS with the numeric check. Its result becomes
        ' Handled, which decides whether the character reaches the box.
        e.Handled = BasForm.PF_KEYPRESS(BasConst.PD_TYPECHECK.NUM, e.KeyChar)
    End Sub

    '''=====================================================================================================
    '''<summary>
    '''     [概　要] 連番印刷桁数変更時
    '''</summary>
    '''<param name="sender"></param>
    '''<param name="e"></param>
    '''<remarks></remarks>
    '''=====================================================================================================
    Private Sub textSerialDigit_Validated(sender As Object, e As EventArgs) Handles textSerialDigit.Validated
        ' An empty box is left for the OK handler, which reports it as blank.
        If Me.textSerialDigit.Text = "" Then
            Exit Sub
        End If
        ' Clamps the value on leaving the box and removes leading zeros: "0" becomes "1", "15"
        ' becomes "10", and "007" becomes "7".
        If CInt(Me.textSerialDigit.Text) < 1 Then
            Me.textSerialDigit.Text = "1"
        ElseIf CInt(Me.textSerialDigit.Text) > 10 Then
            Me.textSerialDigit.Text = "10"
        Else
            Me.textSerialDigit.Text = CInt(Me.textSerialDigit.Text).ToString
        End If
    End Sub
    '''=====================================================================================================
    '''<summary>
    '''     [概　要] 連番印刷TEXT変更時
    '''</summary>
    '''<param name="sender"></param>
    '''<param name="e"></param>
    '''<remarks></remarks>
    '''=====================================================================================================
    Private Sub comboSerial_TextChanged(sender As Object, e As EventArgs) Handles comboSerial.TextChanged
        ' The width and padding inputs are usable only while serial printing is on. Load applies
        ' the same rule.
        If Me.comboSerial.Text = "しない" Then
            Me.textSerialDigit.Enabled = False
            Me.comboSerial0.Enabled = False
        Else
            Me.textSerialDigit.Enabled = True
            Me.comboSerial0.Enabled = True
        End If
    End Sub

    '''=====================================================================================================
    '''<summary>
    '''     [概　要] 連番印刷を「する」選択の場合のダミーデータElement挿入処理
    '''</summary>
    '''<remarks></remarks>
    '''=====================================================================================================
    Private Sub S_RENBAN()
        ' Builds one serial-number text element: it sizes a RectangleShape, draws the sample
        ' number into its background bitmap, places it below an existing image, and publishes its
        ' geometry through PD_PRINTIMAGE_SET.
        Dim WK_lvwItemsI As New ListView    '    ListView
        Dim csIMGMAX As Integer = 0         '    画像数最大値
        Dim csTOPPOS As Integer = 0         '    リストの横(一番下)
        Dim csLEFTPOS As Integer = 0        '    リストの縦(一番下)
        Dim csIMGCOUNT As Integer = 0       '    繰返し変数
        Dim DataCnt As Integer = 0
        Dim csImgDumFlg As Boolean = False  '   ダミーデータフラグ
        Dim WK_sFormat As String = Nothing
        Dim WK_iLENG As Integer = 0
        Dim WK_itemNo As Integer = -1
        Dim WK_iALIGNMENT As Integer = 0
        Dim WK_iFONTCOLOR As Integer = -1
        Dim WK_itemImageTag As Integer = 0
        Dim WK_picPre As New PictureBox                      ' コントロール作成（選択PictureBoxコントロール取得用）
        Dim WK_Rect As RectangleShape
        Dim WK_bmp As Bitmap
        Dim WK_gra As Graphics
        Dim WK_PrintImage As BasConst.PC_PRINTIMAGE_CONTEXT

        WK_PrintImage = New BasConst.PC_PRINTIMAGE_CONTEXT

        ' Fontを印刷時のフォントへ設定
        Dim WK_Font As Font = BasConst.PD_FONT_PRINT
        Dim format As New StringFormat
        format.FormatFlags = StringFormatFlags.FitBlackBox

        ' Throws if csOwnForm is not set or lacks the "picBox" / "picCps" controls.
        WK_picPre = CType(CType(csOwnForm.Controls.Item("picBox"), Panel).Controls.Item("picCps"), PictureBox)
        If Me.comboSerial0.Text = "しない" Then
            ' Item number 101 marks an unpadded serial and 102 a zero-padded one. Width 4 gives
            ' the sample "---1" or "0001".
            WK_itemNo = 101
            WK_sFormat = StrDup((CInt(Me.textSerialDigit.Text) - 1), "-") & "1"
        Else
            WK_itemNo = 102
            WK_sFormat = StrDup((CInt(Me.textSerialDigit.Text) - 1), "0") & "1"
        End If
        WK_iLENG = CInt(Me.textSerialDigit.Text)
        ' Alignment 1 selects the right-aligned drawing branch below. Because it is not greater
        ' than 3, the image width and height fields are left unset.
        WK_iALIGNMENT = 1

        WK_Rect = New RectangleShape

        WK_PrintImage.sDATATYPE = 5                                     ' データタイプ
        WK_PrintImage.sFILDSNO = WK_itemNo                              ' 項目№     
        WK_PrintImage.sTEXT = WK_sFormat                                ' テキストデータ
        WK_PrintImage.sLinesCountE = 0                                  ' レスポンス値
        WK_PrintImage.sLENG = WK_iLENG                                  ' レングス
        WK_PrintImage.sFONT = WK_Font                                   ' フォント
        WK_PrintImage.sFONTCOLOR = System.Drawing.Color.FromArgb(CInt("-16777216"))
        WK_PrintImage.sALIGNMENT = WK_iALIGNMENT                        ' 位置

        Dim brs As Brush = New SolidBrush(WK_PrintImage.sFONTCOLOR)

        ' Tagに最大値を設定
        For csIMGCOUNT = 0 To WK_picPre.Controls.Count - 1
            ' Only the first ShapeContainer is used. Exit For below stops after it, and the new
            ' rectangle is attached to that same container.
            If TypeOf WK_picPre.Controls(csIMGCOUNT) Is ShapeContainer Then
                Dim mycont As ShapeContainer = CType(WK_picPre.Controls(csIMGCOUNT), ShapeContainer)

                For DataCnt = 0 To mycont.Shapes.Count - 1
                    If TypeOf mycont.Shapes(DataCnt) Is RectangleShape Then
                        Dim myPictre As RectangleShape = CType(mycont.Shapes(DataCnt), RectangleShape)

                        ' 画像データか
                        If myPictre.Name.PadRight(6).Substring(0, 6) = "picImg" Then                                          ' 画像データか
                            ' Tracks the "picImg" rectangle with the highest numeric Tag. csTOPPOS
                            ' receives its Left and csLEFTPOS its bottom edge, as the default
                            ' position for the new element. A Tag that is not numeric would make
                            ' CInt throw.
                            If CInt(myPictre.Tag.ToString) > csIMGMAX Then
                                csIMGMAX = CInt(myPictre.Tag.ToString)
                                csTOPPOS = myPictre.Left
                                csLEFTPOS = myPictre.Top + myPictre.Height
                            End If
                        End If
                        myPictre = Nothing
                    End If
                Next
                ' Attaching the rectangle here puts it into the container's shape collection. This
                ' happens before its name, tag and position are assigned below.
                WK_Rect.Parent = CType(WK_picPre.Controls(csIMGCOUNT), ShapeContainer)     ' ShapeContaniner
                CType(WK_picPre.Controls(csIMGCOUNT), ShapeContainer).Font = New Font("メイリオ", 11)

                Exit For
            End If
        Next csIMGCOUNT

        ' 選択中のRectangleの座標を元に挿入位置を決定
        For csIMGCOUNT = 0 To WK_picPre.Controls.Count - 1
            If TypeOf WK_picPre.Controls(csIMGCOUNT) Is ShapeContainer Then
                Dim mycont As ShapeContainer = CType(WK_picPre.Controls(csIMGCOUNT), ShapeContainer)

                For DataCnt = 0 To mycont.Shapes.Count - 1
                    If TypeOf mycont.Shapes(DataCnt) Is RectangleShape Then
                        Dim myPictre As RectangleShape = CType(mycont.Shapes(DataCnt), RectangleShape)

                        ' 画像データか
                        If myPictre.Name.PadRight(6).Substring(0, 6) = "picImg" Then                                          ' 画像データか

                            ' Every selected image is deselected by switching its border to
                            ' dotted. Placement moves below the selected image whose bottom edge
                            ' is lowest, replacing the highest-Tag default.
                            If myPictre.BorderStyle = C_OBJ_RETSELECT Then
                                myPictre.BorderStyle = Drawing2D.DashStyle.Dot
                                If csImgDumFlg = False Then
                                    csTOPPOS = myPictre.Left
                                    csLEFTPOS = myPictre.Top + myPictre.Height
                                    csImgDumFlg = True
                                Else

                                    If csLEFTPOS < myPictre.Top + myPictre.Height Then
                                        csTOPPOS = myPictre.Left
                                        csLEFTPOS = myPictre.Top + myPictre.Height
                                    End If
                                End If
                            End If
                        End If
                        myPictre = Nothing
                    End If
                Next
                mycont = Nothing
            End If
        Next csIMGCOUNT

        ' The new element takes the next number after the highest Tag, so for existing Tags 1 to 5
        ' it is named "picImg6" and tagged 6.
        WK_Rect.Name = "picImg" & CStr(csIMGMAX + 1)    ' 名称

        ' 座標の設定
        WK_Rect.Tag = csIMGMAX + 1
        ' When no image has a positive Tag, a fixed position of (18, 18) is used even if a
        ' selection set another position.
        If csIMGMAX = 0 Then
            WK_Rect.Location = New Point(18, 18)
        Else
            WK_Rect.Location = New Point(csTOPPOS, csLEFTPOS)
        End If
        ' Sizes the rectangle for WK_iLENG characters in the print font, and the bitmap below is
        ' created at that size.
        WK_Rect.Size = BasForm.PF_STRINGSIZE(WK_Rect, WK_Font, WK_iLENG, "")
        WK_Rect.BackColor = System.Drawing.Color.Transparent
        WK_Rect.BorderStyle = Drawing2D.DashStyle.Solid
        WK_Rect.BorderColor = BasConst.PD_PRINTIMAGE_COLOR_CONST
        WK_Rect.SelectionColor = System.Drawing.Color.Transparent
        WK_bmp = New Bitmap(WK_Rect.Width, WK_Rect.Height)
        WK_gra = Graphics.FromImage(WK_bmp)
        WK_gra.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Select Case WK_PrintImage.sALIGNMENT
            Case 0                                '   左上寄せ
                WK_gra.TranslateTransform(0.0, 0.0)
                format.Alignment = StringAlignment.Near
            Case 1                                '   右上寄せ
                ' Translating the origin to the right edge and using Far alignment makes
                ' DrawString at x = 0 end the text at that edge, so the number is right-aligned.
                WK_gra.TranslateTransform(WK_Rect.Width, 0.0)
                format.Alignment = StringAlignment.Far
            Case 2                                '   左上寄せ（８ポ用）
                WK_gra.TranslateTransform(WK_Rect.Width, 0.0)
                format.Alignment = StringAlignment.Near
        End Select

        ' The graphics, brush and format are disposed after drawing. The bitmap is not, because it
        ' stays in use as the rectangle's background.
        WK_gra.DrawString(WK_PrintImage.sTEXT, WK_Font, brs, 0, 0, format)
        WK_gra.Dispose()
        brs.Dispose()
        format.Dispose()

        WK_Rect.BackgroundImage = WK_bmp

        ' ロケーション・サイズプロパティの設定
        WK_PrintImage.sRECTTOP = WK_Rect.Top * BasConst.PD_PIXELSMM_Y       '   ラベルのロケーション
        WK_PrintImage.sRECTLEFT = WK_Rect.Left * BasConst.PD_PIXELSMM_X
        WK_PrintImage.sRECTHEIGHT = WK_Rect.Height * BasConst.PD_PIXELSMM_Y '   ラベルのサイズ 
        WK_PrintImage.sRECTWIDTH = WK_Rect.Width * BasConst.PD_PIXELSMM_X
        If WK_PrintImage.sALIGNMENT > 3 Then
            WK_PrintImage.sIMAGEHEIGHT = WK_Rect.Height * BasConst.PD_PIXELSMM_Y
            WK_PrintImage.sIMAGEWIDTH = WK_Rect.Width * BasConst.PD_PIXELSMM_X
        End If
        ' プロパティを設定

        PD_PRINTIMAGE_SET = WK_PrintImage

        Dim dmyPic As New TextBox

        dmyPic.Name = "DmyPic" & CStr(csIMGMAX + 1)

        ' The TextBox is added and removed at once, so no control is left on the panel. Any effect
        ' comes from the panel's add and remove handling for a control named "DmyPic" plus the new
        ' number.
        csOwnForm.Controls.Item("picbox").Controls.Add(dmyPic)
        csOwnForm.Controls.Item("picbox").Controls.Remove(dmyPic)
    End Sub

    Private Sub labelRequired_Click(sender As Object, e As EventArgs) Handles labelRequired.Click
        Dim wkForm As New dSRequired
        Dim arrItms As String()

        ' The dialog starts from the current token list, and whatever it leaves in csRequired
        ' replaces it, including after cancel.
        wkForm.csRequired = csrequiredfields
        wkForm.ShowDialog()
        csrequiredfields = wkForm.csRequired
        wkForm.Dispose()

        If "" = csrequiredfields Then
            textRequired.Text = ""
        Else
            ' Rebuilds the display exactly as Load does: each token's row name from
            ' PD_DATATABLE_MASKALL, joined by commas.
            arrItms = csrequiredfields.Split(";")
            textRequired.Text = ""
            For iCnt As Integer = 0 To arrItms.Length - 1
                If "" <> textRequired.Text Then
                    textRequired.Text &= ","
                End If
                textRequired.Text &= PD_DATATABLE_MASKALL.Rows(Integer.Parse(arrItms(iCnt).Substring(1)) - 1).Item("F_Name").ToString
            Next
        End If
    End Sub

End Class
