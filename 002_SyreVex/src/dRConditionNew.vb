''' <summary>
''' A dialog for entering a number and a title, in add mode or edit mode as chosen by customEdit.
''' The caller sets customEdit, customItemNo and customItemName before showing it, and Load copies
''' the two values into textNo and textTitle. Both buttons share one click handler, which dispatches
''' on the button's Tag. Run checks the input, checks for a duplicate number in UserCondition (add
''' mode only) and asks for confirmation. Once confirmed, it writes the values back to the public
''' fields and closes with OK. Cancel closes with No.
''' </summary>
Public Class dRConditionNew
    ''' <summary>
    ''' Load and the Run step both read this, so the caller must set it before the form loads; False
    ''' means add and True means edit.
    ''' </summary>
    Public customEdit As Boolean
    ''' <summary>
    ''' Serves as the input that seeds textNo and, after a confirmed Run, as the output holding the
    ''' entered number; if the caller leaves it unset, textNo shows "0".
    ''' </summary>
    Public customItemNo As Integer
    Public customItemName As String
    ''' <summary>
    ''' Used only for the form-setup error in Load; the two Run handlers declare a local sMsg that
    ''' hides this field.
    ''' </summary>
    Private sMsg As basXML.PD_XML_MSGBOX_TYPE

    ''' <summary>
    ''' When a button has focus, keys go to the default handling, so Enter presses that button;
    ''' elsewhere, Enter moves focus instead of firing the form's default button.
    ''' </summary>
    <Security.Permissions.UIPermission(Security.Permissions.SecurityAction.Demand, Window:=Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean


        If TypeOf Me.ActiveControl Is System.Windows.Forms.Button Then
            Return MyBase.ProcessDialogKey(keyData)
        Else
            ' Masking with Keys.KeyCode removes the modifiers, so Shift+Enter still matches: for
            ' Enter|Shift the Alt/Control test gives 0, and ProcessTabKey(False) moves focus
            ' backward.
            If (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Alt Or Keys.Control)) = 0 Then
                'Enterキーはフォーカス移動
                Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)

                Return True
            End If

            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    Private Sub ctlButton_Click(ByVal Sender As Object, ByVal e As EventArgs)
        ' Load sets each button's Tag to "Run" or "Cancel" before it attaches this handler.
        S_FUNCTION_RET(CType(Sender, Button).Tag.ToString)
    End Sub
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        ' Any runtime error raised while handling a button is reported at the label below, and
        ' the dialog stays open.
        On Error GoTo Err_Renamed

        ' Any other string does nothing.
        Select Case strRetSyori
            Case "Run"
                If Me.customEdit = False Then
                    S_RET_ADDNEW()
                Else
                    S_RET_EDIT()
                End If
            Case "Cancel"
                ' Cancel reports No, so a caller that tests for OK sees no change.
                DialogResult = System.Windows.Forms.DialogResult.No
                Me.Close()
                Me.Dispose()
        End Select

        Exit Sub
Err_Renamed:
        MsgBox(Err.Description, MsgBoxStyle.Critical, Me.Text)
    End Sub
    Private Sub S_RET_ADDNEW()
        With Me
            ' IsNumeric accepts non-integer text such as "1.5", which CInt then rounds (to 2);
            ' text outside the Integer range raises an error that the handler in S_FUNCTION_RET
            ' displays.
            If CType(.Controls("textNo"), TextBox).Text = "" OrElse CType(.Controls("textTitle"), TextBox).Text = "" OrElse Not IsNumeric(CType(.Controls("textNo"), TextBox).Text) Then
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control", "Item" + basXML.PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" + basXML.PF_XMLSTRING_INDEX("RunInput"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Else
                ' The number passes through CInt before it reaches the SQL, and quotes in sMenuRet
                ' are doubled, so a value a'b becomes 'a''b'.
                BasConst.PD_SQLWORK = "Select Count(ID) As 件数 From UserCondition Where SelectNo = " + CInt(CType(.Controls("textNo"), TextBox).Text).ToString + " And MenuRet='" + Replace(BasConst.PD_SYORI.sMenuRet, "'", "''") + "'"

                ' A count above zero means this number already exists for the current MenuRet, so
                ' the add is refused and the dialog stays open.
                If CInt(basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 0, False)) > 0 Then
                    basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control", "Item" + basXML.PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" + basXML.PF_XMLSTRING_INDEX("RunOverlap"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Else
                    Dim sMsg As basXML.PD_XML_MSGBOX_TYPE = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control", "Item" + basXML.PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" + basXML.PF_XMLSTRING_INDEX("AddNewRun"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    ' "番号 = ", the number, a line break and the title are placed in front of the
                    ' message text loaded from XML.
                    sMsg.sMSGTEXT = "番号 = " + CType(.Controls("textNo"), TextBox).Text + vbCrLf + CType(.Controls("textTitle"), TextBox).Text + sMsg.sMSGTEXT
                    ' Only Yes commits; any other answer keeps the dialog open with the input
                    ' unchanged.
                    If vbYes = MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE) Then
                        DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.customItemNo = CInt(CType(.Controls("textNo"), TextBox).Text)
                        Me.customItemName = CType(.Controls("textTitle"), TextBox).Text
                        Me.Close()
                        Me.Dispose()
                    End If
                End If
            End If
        End With

    End Sub
    Private Sub S_RET_EDIT()
        With Me
            ' Edit mode checks only that both boxes are filled; the number is converted at commit,
            ' and any conversion error there is shown by the handler in S_FUNCTION_RET.
            If CType(.Controls("textNo"), TextBox).Text = "" OrElse CType(.Controls("textTitle"), TextBox).Text = "" Then
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control", "Item" + basXML.PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" + basXML.PF_XMLSTRING_INDEX("RunInput"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Else

                Dim sMsg As basXML.PD_XML_MSGBOX_TYPE = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Name, "Control", "Item" + basXML.PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" + basXML.PF_XMLSTRING_INDEX("EditRun"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                sMsg.sMSGTEXT = "番号 = " + CType(.Controls("textNo"), TextBox).Text + vbCrLf + CType(.Controls("textTitle"), TextBox).Text + sMsg.sMSGTEXT
                If vbYes = MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE) Then
                    Me.customItemNo = CInt(CType(.Controls("textNo"), TextBox).Text)
                    Me.customItemName = CType(.Controls("textTitle"), TextBox).Text
                    DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()
                    Me.Dispose()
                End If
            End If
        End With

    End Sub

    Private Sub dRConditionNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Me.customEdit = False Then
            ' The window title comes from a different XML entry depending on the mode.
            Me.Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" + basXML.PF_XMLSTRING_INDEX("AddNew"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        Else
            Me.Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" + basXML.PF_XMLSTRING_INDEX("Edit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        End If


        Me.Font = BasConst.PD_FONT_POPUP

        '-- Form上の項目にﾃﾞｰﾀをセットする-------------------------------------------
        If BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing) = False Then
            Me.sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + basXML.PF_XMLSTRING_INDEX("FormControlSetErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(Me.sMsg.sMSGTEXT, Me.sMsg.sMSGSTYLE, Me.sMsg.sMSGTITLE + "(" + Me.Name + ")")
        End If
        Me.textNo.Text = CStr(Me.customItemNo)
        Me.textTitle.Text = Me.customItemName
        Me.buttonOK.Tag = "Run"
        Me.buttonCancel.Tag = "Cancel"

        AddHandler buttonOK.Click, AddressOf ctlButton_Click
        AddHandler buttonCancel.Click, AddressOf ctlButton_Click

        ' The client area is sized to leave a 20-pixel margin right of textTitle and below
        ' buttonOK.
        Me.ClientSize = New System.Drawing.Size(Me.textTitle.Right + 20, Me.buttonOK.Bottom + 20)

    End Sub
End Class
