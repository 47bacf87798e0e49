' Lets the user pick one worksheet from a dropped Excel workbook and hands the chosen name back to
' the caller. The caller sets csDROPFILE before the form loads. Load opens the workbook through
' the ACE OLE DB provider, reads its table schema and fills the combo with sheet names. OK is
' enabled only while the combo has text, and clicking it copies that text into csDROPSHEET. Enter
' moves focus like Tab unless a button is active.
Imports System.Data.OleDb

Public Class dRDropExcelSheet

    ''' <summary>
    ''' Must be set before Show, because Load reads it to label the form and open the workbook.
    ''' </summary>
    Public csDROPFILE As String = Nothing   ' 対象ファイル
    Public csDROPSHEET As String = Nothing  '選択シート
    Dim sMsg As PD_XML_MSGBOX_TYPE = Nothing

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' A focused button keeps the default handling, so Enter still clicks it.
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        End If

        ' Bare modifier keys match these empty branches and fall through to the base handling.
        If keyData = (Keys.Control Or Keys.Alt) Then
        ElseIf keyData = (Keys.Shift) Then
        ElseIf keyData = (Keys.Control) Then
        ElseIf keyData = (Keys.Alt) Then
        ElseIf (keyData And Keys.KeyCode) = Keys.Enter Then

            ' Alt, Control が押されていかない場合のみ
            If (keyData And (Keys.Alt Or Keys.Control)) = Keys.None Then

                ' Shift が押されていない場合
                ' Shift が押されている場合
                Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)

                Return True
            End If
        End If

        Return MyBase.ProcessDialogKey(keyData)

    End Function

    Private Sub dRDropExcelSheet_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Any open or read failure is shown in a message box. The list then stays empty and OK stays disabled.
        Try

            ' ----------------------------------
            ' フォーム、項目の設定
            ' ----------------------------------
            Me.Font = PD_FONT_POPUP
            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText
            If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) = False Then
                ' メッセージの設定(エラーメッセージ)
                sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))

                ' エラーメッセージの設定
                MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
            End If

            buttonOK.Enabled = False

            labelFileName.Text = IO.Path.GetFileName(csDROPFILE)

            ' ドロップされたファイルからスキーマを取り出しコンボにシートを入れる
            Dim extent As String = IO.Path.GetExtension(csDROPFILE)
            Dim dataTable As System.Data.DataTable = Nothing
            Dim connect As OleDbConnection = Nothing

            ' The extension is compared in upper case. Only .xlsx uses "Excel 12.0 Xml"; every
            ' other extension, including .xls, opens as "Excel 8.0" with IMEX=1.
            If ".XLSX" = extent.ToUpper Then
                connect = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & csDROPFILE.ToString & ";Extended Properties=""Excel 12.0 Xml;HDR=Yes""")
            Else
                ' Win10対応
                connect = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & csDROPFILE.ToString & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
            End If
            connect.Open()
            ' The fourth restriction filters on TABLE_TYPE, so only "TABLE" entries are returned.
            dataTable = connect.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

            For ii As Integer = 0 To dataTable.Rows.Count - 1
                Dim sheetname As String = dataTable.Rows(ii)("TABLE_NAME").ToString
                ' Worksheet names end in "$", possibly inside quotes. For example, 'Sales 2$' is
                ' listed as Sales 2$, while a named range such as Data is skipped.
                If sheetname.EndsWith("$") Or sheetname.EndsWith("'") Then
                    comboSheet.Items.Add(sheetname.Replace("'", ""))
                End If
            Next ii

            dataTable.Dispose()
            connect.Close()
            connect.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Name)
        End Try

        comboSheet.Focus()
        ' Opening the list at once lets the user pick a sheet without another click.
        comboSheet.DroppedDown = True

    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Dispose()
    End Sub

    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        ' This is normally a listed name, which keeps its trailing "$".
        csDROPSHEET = comboSheet.Text
        Me.DialogResult = DialogResult.OK
        Me.Dispose()
    End Sub

    Private Sub comboSheet_LostFocus(sender As Object, e As EventArgs) Handles comboSheet.LostFocus

        ' In VB, vbNullString compares equal to "", so empty text disables OK.
        If vbNullString = comboSheet.Text Then
            buttonOK.Enabled = False
        Else
            buttonOK.Enabled = True
        End If

    End Sub

    Private Sub comboSheet_SelectedValueChanged(sender As Object, e As EventArgs) Handles comboSheet.SelectedValueChanged

        ' The rule from the LostFocus handler is applied again, so picking an item enables OK at
        ' once.
        If vbNullString = comboSheet.Text Then
            buttonOK.Enabled = False
        Else
            buttonOK.Enabled = True
        End If

    End Sub

End Class
