' Implements a small dialog that collects a number and a title, either for a new entry or for
' editing an existing one, with all captions and messages read from the run-message XML under this
' form's name. The caller sets customEdit, customItemNo and customItemName before showing it. Load
' copies those values into the text boxes and wires both buttons to one click handler that
' dispatches on their Tag. On a confirmed Run the dialog returns OK with the entered values
' written back into customItemNo and customItemName; Cancel returns No.
Imports SyreVex.basXML
Imports SyreVex.BasForm
Imports SyreVex.BasConst
Imports SyreVex.basOledb

Imports System
Imports System.Data.OleDb


Public Class dRInOutSettingNew
    ''' <summary>
    ''' Input and output for the caller: False selects add-new mode, True selects edit mode; the two
    ''' item fields prefill the boxes and receive the confirmed values.
    ''' </summary>
    Public customEdit As Boolean
    Public customItemNo As Integer
    Public customItemName As String
    ''' <summary>
    ''' Used only by Load's error path; the Run handlers declare their own local sMsg, which hides
    ''' this field.
    ''' </summary>
    Dim sMsg As PD_XML_MSGBOX_TYPE
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        '++++++++++++++++++
        'ボタン上のEsc、Enterキーはボタン押下
        '++++++++++++++++++
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf CType(keyData And Keys.KeyCode, Keys).Equals(Keys.Enter) AndAlso CType(keyData And (Keys.Control Or Keys.Alt), Keys).Equals(Keys.None) Then
            ' Forward is True unless Shift is held, so Shift+Enter moves to the previous control.
            Me.ProcessTabKey(CType(keyData And Keys.Shift, Keys) <> Keys.Shift)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If

    End Function
    Private Sub ctlButton_Click(Sender As System.Object, e As System.EventArgs)
        ' The Tag set in Load ("Run" or "Cancel") selects the branch, so changing a Tag string
        ' breaks the dispatch.
        S_FUNCTION_RET(CType(Sender, Button).Tag.ToString)

    End Sub
    Private Sub S_FUNCTION_RET(Optional strRetSyori As String = Nothing)
        ' An error in either branch jumps to L1, shows its description and leaves the dialog open.
        On Error GoTo L1
        Select Case strRetSyori
            Case "Run"
                If Not customEdit Then
                    S_RET_ADDNEW()
                Else
                    S_RET_EDIT()
                End If
            Case "Cancel"
                ' Callers see DialogResult.No, not Cancel, when the dialog is dismissed with the
                ' Cancel button.
                Me.DialogResult = Windows.Forms.DialogResult.No
                Me.Close()
                Me.Dispose()
        End Select
        Exit Sub
L1:
        MsgBox(Err.Description, MsgBoxStyle.Critical, Me.Name)
    End Sub
    Private Sub S_RET_ADDNEW()
        ' Comparing a string with Nothing through = also matches an empty string, so a blank box
        ' takes this branch.
        If textNo.Text = Nothing OrElse textTitle.Text = Nothing Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                         "DspMessage",
                         Me.Name,
                         "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                         "MsgBox" & PF_XMLSTRING_INDEX("RunInput"),
                         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        Dim inOutNo As Integer
        ' A number that does not fit in an Integer gets the same input message as a blank box.
        If Not Integer.TryParse(textNo.Text, inOutNo) Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                         "DspMessage",
                         Me.Name,
                         "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                         "MsgBox" & PF_XMLSTRING_INDEX("RunInput"),
                         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        'New番号が登録済みならエラー
        PD_SQLWORK = "Select Count(ID) As 件数 From SWInOut" &
                        " Where InOutNo = " & inOutNo &
                        " And MenuRet = '" & PD_SYORI.sMenuRet & "'"

        ' A count above zero means this number is already registered under the current
        ' PD_SYORI.sMenuRet, so the dialog stays open.
        If CInt(PF_EXECUTESCALAR(PD_SQLWORK, 0, False)) > 0 Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                          "DspMessage",
                                          Me.Name,
                                          "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                                          "MsgBox" & PF_XMLSTRING_INDEX("RunOverlap"),
                                          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If

        Dim sMsg As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                          "DspMessage",
                           Me.Name,
                          "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                          "MsgBox" & PF_XMLSTRING_INDEX("AddNewRun"),
                          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        ' The prefix is built before the XML text; for number 3 and title Door the box reads "番号 =
        ' 3", a line break, then "Door" followed by the message text.
        sMsg.sMSGTEXT = "番号 = " & textNo.Text & vbCrLf & textTitle.Text & sMsg.sMSGTEXT
        If MsgBoxResult.Yes = MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            customItemNo = textNo.Text
            customItemName = textTitle.Text
            Me.Close()
            Me.Dispose()
        End If

    End Sub
    Private Sub S_RET_EDIT()
        If textNo.Text = Nothing OrElse textTitle.Text = Nothing Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                        "DspMessage",
                        Me.Name,
                        "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                        "MsgBox" & PF_XMLSTRING_INDEX("RunInput"),
                        Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        Dim sMsg As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                          "DspMessage",
                           Me.Name,
                          "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"),
                          "MsgBox" & PF_XMLSTRING_INDEX("EditRun"),
                          Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        sMsg.sMSGTEXT = "番号 = " & textNo.Text & vbCrLf & textTitle.Text & sMsg.sMSGTEXT
        If MsgBoxResult.Yes = MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            customItemNo = textNo.Text
            customItemName = textTitle.Text
            Me.Close()
            Me.Dispose()
        End If

    End Sub
    Private Sub dRInOutSettingNew_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' The name is the key for every XML lookup below and appears in the error box title, so it
        ' is set before any lookup.
        Me.Name = "dRInOutSettingNew"

        '-------------------------------------
        '画面の初期処理
        '-------------------------------------
        If Not customEdit Then
            'Text設定
            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML,
                                         "DspMessage",
                                         Me.Name,
                                         "Form",
                                         "Text" & PF_XMLSTRING_INDEX("AddNew"),
                                         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        Else
            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML,
                                         "DspMessage",
                                         Me.Name,
                                         "Form",
                                         "Text" & PF_XMLSTRING_INDEX("Edit"),
                                         Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        End If

        Me.Font = PD_FONT_POPUP
        If Not PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing) Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML,
                                  "ErrMessage",
                                  "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"),
                                  Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
        End If

        ' Size is taken from the controls' current positions, leaving 20 pixels right of the title
        ' box and below the OK button.
        Me.ClientSize = New Size(textTitle.Right + 20, buttonOK.Bottom + 20)
        ' With no values set by the caller, the number box shows 0 and the title box is empty.
        textNo.Text = customItemNo
        textTitle.Text = customItemName

        'ボタンイベントをセット
        Me.buttonOK.Tag = "Run"
        Me.buttonCancel.Tag = "Cancel"

        ' Both buttons share one handler and are told apart only by the Tag values set just above.
        AddHandler Me.buttonOK.Click, AddressOf ctlButton_Click
        AddHandler Me.buttonCancel.Click, AddressOf ctlButton_Click

    End Sub

End Class
