''' <summary>
''' Lets the user pick two string-type entries from the SMMask table, a postal-code mask limited to
''' lengths 8 to 20 and a source mask, and returns each as "F" plus a three-digit number. Load fills
''' the two combo boxes from separate queries on PD_connection_DATA and preselects the mask whose
''' F_Setting starts with 郵便番号. Run checks that both combos have a value, that they differ and that
''' the user confirms, then closes with OK. Cancel closes with Cancel, and both buttons close and
''' dispose the form.
''' </summary>
Public Class dRPostalNormal
    ''' <summary>
    ''' ダイアログ<-->呼び出しクラス間の項目設定/取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property customYBNo As String = ""
    ''' <summary>
    ''' Both properties hold codes in the form "F" followed by three digits, filled in by the Run
    ''' button.
    ''' </summary>
    Public Property customOrigin As String = ""
    ''' <summary>
    ''' フォームロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dRPostalNormal_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        ''画面初期表示
        ''全項目フォント設定
        Me.Font = PD_FONT_POPUP

        ' On failure only a message is shown, and loading continues.
        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, Me.ToolTip1, Nothing) = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If

        ''コントロールテキスト・ツールチップ設定。
        PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, Me.ToolTip1, Nothing)

        ''コンボボックスセット（入力形式：文字列 かつ 桁数：8 ～ 20　のマスクを取得）
        PD_SQLWORK = "SELECT F_No,F_Name FROM SMMask Where F_Type='文字列' And F_Leng Between 8 and 20 ORDER BY F_NO"
        ' The adapter opens and closes the connection itself during Fill, so the connection does
        ' not need to be open here.
        Dim DA As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        Dim DS As New DataSet()
        DA.Fill(DS, "SMMask")
        Dim iNO As Integer = 0
        ' The count is checked first so that iNO stays 0 when no mask has a 郵便番号 setting, leaving
        ' the combo without a matching preselection.
        PD_SQLWORK = "Select Count(F_No) As 件数 From SMMask Where F_Setting Like '郵便番号%'"
        If CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) > 0 Then
            PD_SQLWORK = "Select F_No From SMMask Where F_Setting Like '郵便番号%'"
            iNO = CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False))
        End If
        With Me.comboPostal
            .DataSource = DS.Tables("SMMask")
            .DisplayMember = "F_Name"
            .ValueMember = "F_No"
            ' Setting SelectedValue only works after DataSource and ValueMember are assigned,
            ' which is why it comes last.
            .SelectedValue = iNO
        End With
        DS.Dispose()

        ' This second list has no length limit, so it offers every string-type mask, including
        ' those in the postal list.
        PD_SQLWORK = "SELECT F_No,F_Name FROM SMMask Where F_Type='文字列' ORDER BY F_NO"
        DA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        DS = New DataSet()
        DA.Fill(DS, "SMMask")
        With Me.comboOrigin
            .DataSource = DS.Tables("SMMask")
            .DisplayMember = "F_Name"
            .ValueMember = "F_No"
            ' 0 is used as the default selection value here.
            .SelectedValue = 0
        End With
        DS.Dispose()
    End Sub
    ''' <summary>
    ''' [キャンセル]ボタン クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' [実行]ボタン クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click
        Dim sTARGET As String = ""
        ' If no item is selected the user is told and the dialog stays open.
        If Nothing = CType(Me.Controls("comboPostal"), ComboBox).SelectedValue Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("ErrPostal"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        Else
            Try
                With CType(Me.Controls("comboPostal"), ComboBox)
                    ' The mask number is padded to three digits, so F_No 7 gives "F007" and 12
                    ' gives "F012".
                    sTARGET = "F" & CInt(.SelectedValue.ToString).ToString("000")
                End With
            Catch ex As Exception
                Exit Sub
            End Try
            ' customYBNo is stored before the origin checks, so it may already hold a value even
            ' when Run exits early below.
            Me.customYBNo = sTARGET
        End If
        If Nothing = CType(Me.Controls("comboOrigin"), ComboBox).SelectedValue Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("ErrOrigin"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        Else
            Try
                With CType(Me.Controls("comboOrigin"), ComboBox)
                    sTARGET = "F" & CInt(.SelectedValue.ToString).ToString("000")
                End With
            Catch ex As Exception
                Exit Sub
            End Try
            Me.customOrigin = sTARGET
        End If

        ' The raw F_No values are compared, so choosing the same mask in both combos is refused
        ' with the origin error message.
        If DirectCast(Me.Controls("comboPostal"), ComboBox).SelectedValue.ToString = DirectCast(Me.Controls("comboOrigin"), ComboBox).SelectedValue.ToString Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("ErrOrigin"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        ' Answering No to the confirmation keeps the dialog open with both properties already set.
        If PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' OK is reached only after both codes are stored, they differ and the user has not
        ' declined.
        Me.DialogResult = DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub
End Class
