''' <summary>
''' On load, takes this form's title and control setup from the display-message XML and applies the
''' popup font; if control setup fails, shows an error box read from the error-message XML.
''' </summary>
Public Class dSDummy

    '共通 3/288.5
    Public Property csOwnForm As Windows.Forms.Form = Nothing
    Public Property csFName As String = Nothing
    ''' <summary>
    ''' Message-box text, style and title from the error XML; filled only when control setup fails.
    ''' </summary>
    Dim sMsg As PD_XML_MSGBOX_TYPE = Nothing

#Region "フォームロード時"
    '''=========================================================================
    ''' <summary>フォームロード時</summary>
    '''=========================================================================
    Private Sub dSDummy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lets the form receive key events before its controls do.
        Me.KeyPreview = True

        '画面のタイトル取得　↓必須
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")   '画面タイトル

        '画面のフォント設定  ↓必須
        Me.Font = PD_FONT_POPUP

        'コントロールの初期化と名称の取得 3/25
        If Not PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, ToolTip1) Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
            ' Adds the form name to the title so the failing form can be identified.
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
        End If
    End Sub
#End Region
End Class
