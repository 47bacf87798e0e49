' Collects the settings for a bulk change of cell contents as a modal dialog, using messages and
' captions read from the run-message XML. On load it fills the field list from the F_Name column
' of PD_DATATABLE_MASKBAS and starts in Change mode. The user picks a field, chooses Change or
' Replace, and types the before and after text. Run validates the input, asks for confirmation,
' copies the choices into the four public properties and closes with OK. Cancel closes with No and
' leaves the properties alone.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Friend Class dRMassChange
    Inherits System.Windows.Forms.Form
#Region "プロパティ宣言"
    ''' <summary>
    ''' These four properties hold the dialog's result; they are written only on the confirmed OK
    ''' path of buttonRun_Click, so after a cancel they keep their initial empty strings.
    ''' </summary>
    Public Property customSyori As String = ""
    Public Property customField As String = ""
    Public Property customBefore As String = ""
    Public Property customAfter As String = ""
#End Region

    ''' <summary>
    ''' Receives the text, style and title of the error message shown when the XML-driven control
    ''' setup fails during Load.
    ''' </summary>
    Private sMsg As PD_XML_MSGBOX_TYPE

#Region "フォームプロシージャ(ProcessDialogKey)"
    '********************************************************************************
    '* 機能      : 特定の制御キーの確認と処理
    '* 
    '* 関数名    : ProcessDialogKey
    '* 
    '* 機能説明  : フォーカスはクリックされます時に、Windows制御キーの確認と処理を行います。
    '* 
    '* 戻り値    : Boolean       [終了コード]
    '*             （Trueの場合、制御キーが確認されたら、キーの押す動作が生じます。）
    '* 
    '* 備考      :
    '********************************************************************************
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey( _
            ByVal keyData As Keys) As Boolean

        '処理の区分け
        If TypeOf ActiveControl Is Button Then

            ' キーデータを処理する
            Return (MyBase.ProcessDialogKey(keyData))

        ElseIf (keyData And Keys.KeyCode) = Keys.Enter AndAlso _
                (keyData And (Keys.Control Or Keys.Alt)) = 0 Then

            ' Enterキー と Tabキー の操作を逆転する
            ProcessTabKey(Not ((keyData And Keys.Shift) = Keys.Shift))

            ' Enter without Ctrl or Alt moves focus like Tab, and Shift+Enter passes False to
            ' ProcessTabKey to move backward; returning True stops Enter from reaching the
            ' control. Buttons are excluded earlier so that Enter still clicks them.
            Return True

        Else

            ' キーデータを処理する
            Return (MyBase.ProcessDialogKey(keyData))

        End If

    End Function

#End Region

#Region "コントロールプロシージャ"
    '--------------------------------------------------------------------------------
    ' 内容      : セル内容一括変更
    ' 対象      : 内容一括変更
    ' 処理      : Zebraセル内容を一括変更する
    '--------------------------------------------------------------------------------
    Private Sub buttonRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles buttonRun.Click

        '項目選択チェック
        If Nothing = comboField.Text Then
            ' VB string comparison treats Nothing as an empty string, so this fires both for blank
            ' text and when the blank first list entry is selected.
            basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                Me.Name, "Control",
                                "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"),
                                "MsgBox" & basXML.PF_XMLSTRING_INDEX("FieldNothing"))
            Exit Sub
        End If

        '内容チェック
        If (True = radioReplace.Checked) AndAlso (Nothing = textBefore.Text) Then
            ' Only Replace needs a search string; in Change mode an empty before text is accepted.
            basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                Me.Name, "Control",
                                "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"),
                                "MsgBox" & basXML.PF_XMLSTRING_INDEX("StringNothing"))
            Exit Sub
        End If

        'メッセージ表示（Yes/No）
        If MsgBoxResult.No = basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                                 Me.Name, "Control",
                                                 "Item" & basXML.PF_XMLSTRING_INDEX("buttonRun"),
                                                 "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
            ' Declining the confirmation leaves the dialog open, and no property is changed.
            Exit Sub
        End If

        '処理選択判定
        If True = radioChange.Checked Then
            ' Any state other than radioChange being checked maps to "Replace", so the properties
            ' always receive one of these two literal strings.
            customSyori = "Change"
        Else
            customSyori = "Replace"
        End If
        customField = comboField.Text
        customBefore = textBefore.Text
        customAfter = textAfter.Text

        '呼び出し元に戻る
        DialogResult = DialogResult.OK
        ' DialogResult is set before Close so that a modal caller sees OK; Dispose follows, so
        ' this instance cannot be shown again.
        Me.Close()    '実行ボタンを押したあと閉じる
        Me.Dispose()
    End Sub

    ''' <summary>セル内容一括変更フォームロード</summary>
    Private Sub dRMassChange_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'XMLファイル（ダイアログ）よりTextプロパティ変更
        Me.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                              Me.Name, "Form",
                                              "Text").InnerText

        '変更後にコントロール操作等を行ってはいけない
        '上書きされてしまう

        'XMLファイルよりフォントプロパティ変更
        Me.Font = PD_FONT_POPUP

        'フォームコントロール設定（ダイアログのみ）
        If Not BasForm.PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) Then
            sMsg = basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage",
                                          "MsgBox" & basXML.PF_XMLSTRING_INDEX("FormControlSetErr"))
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
        End If

        '対象項目生成（マスク基本）
        Dim MaskBasList() As String
        ' ReDim's upper bound is inclusive, so this makes Rows.Count+1 slots. For example, with 3
        ' rows the indexes are 0 to 3: slot 0 is blank and rows 0 to 2 fill slots 1 to 3.
        ReDim MaskBasList(PD_DATATABLE_MASKBAS.Rows.Count)

        MaskBasList(0) = ""
        For index As Integer = 0 To PD_DATATABLE_MASKBAS.Rows.Count - 1
            MaskBasList(index + 1) = PD_DATATABLE_MASKBAS.Rows(index).Item("F_Name").ToString
        Next

        comboField.Items.AddRange(MaskBasList)

        '処理
        radioChange.Checked = True
        ' Setting Checked from code does not raise the Click event, so these lines repeat the
        ' disabled state that radioChange_Click would set. The label caption stays as the XML
        ' setup left it.
        labelAfter.Enabled = False
        textAfter.Enabled = False

    End Sub
    Private Sub radioReplace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioReplace.Click
        ' The caption comes from the XML for each mode, and textAfter is cleared on every mode
        ' switch so that stale replacement text never carries into a result.
        labelBefore.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                                       Me.Name, "Control",
                                                       "Item" & basXML.PF_XMLSTRING_INDEX("labelBefore"),
                                                       "Text" & basXML.PF_XMLSTRING_INDEX("Replace")).InnerText
        labelAfter.Enabled = True
        textAfter.Text = Nothing
        textAfter.Enabled = True
    End Sub

    Private Sub radioChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioChange.Click
        labelBefore.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                                       Me.Name, "Control",
                                                       "Item" & basXML.PF_XMLSTRING_INDEX("labelBefore"),
                                                       "Text" & basXML.PF_XMLSTRING_INDEX("Change")).InnerText

        ' In Change mode the after box is emptied and disabled, so customAfter then receives an
        ' empty string.
        labelAfter.Enabled = False
        textAfter.Text = Nothing
        textAfter.Enabled = False
    End Sub

    ''' <summary>セル内容一括変更フォームのcloseを押した場合</summary>
    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonCancel.Click
        ' This returns No rather than Cancel, and the public properties stay as they were.
        DialogResult = Windows.Forms.DialogResult.No
        Me.Close()    '閉じるボタンを押したあと閉じる
        Me.Dispose()
    End Sub
#End Region
End Class
