''' <summary>
''' A modal dialog that asks for a data name, either for a new data file (customSyori = 1) or for a
''' copy (any other value), and returns it to the caller through DialogResult, customFileName and
''' customSyori. The caller must set customSyori before showing the form, because the Load handler
''' reads it to choose the title and whether checkClear is shown. OK validates the name against the
''' data folder and asks for confirmation before closing. Cancel closes without touching either
''' property. Leaving the text box strips a typed ".mdb" so that the existence check does not add it
''' twice.
''' </summary>
Public Class dSFileName
    Public Property customFileName As String = ""
    Public Property customSyori As Byte = 0
    '=========================================================================================
    ' 機能      : OKボタン押下時処理（Button1の場合Overrides sub)
    '
    ' 返り値    : なし
    '
    ' 機能説明  : データをセットし、ダイアログを閉じる
    '
    ' 備考      : なし
    '=========================================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        '①データ名
        If Me.textFileName.Text = Nothing Then
            ' VB compares a string to Nothing as if it were "", so an empty box also shows this
            ' message and keeps the dialog open.
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("NonText"))
            Exit Sub
        End If
        ' The folder setting is joined without a separator, so it must already end with one. For
        ' example, "data" is checked as sDataFolder & "data.mdb".
        If PF_FILEEXISTS(PD_SYSTEM_SETTING.sDataFolder & Me.textFileName.Text & ".mdb") Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("Overlap"))
            Exit Sub
        End If
        If customSyori = 1 Then
            ' Answering No aborts and leaves the dialog open for another name. Any other answer
            ' falls through and accepts the name.
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("AddNew")) Then
                Exit Sub
            End If
        Else
            If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("Copy")) Then
                Exit Sub
            End If
        End If
        '☆処理（起動メニュー（dSSystemInfo）に返す）
        Me.DialogResult = DialogResult.OK
        ' This is the name without the ".mdb" extension.
        customFileName = Me.textFileName.Text
        If Me.checkClear.Checked = True Then
            ' Mode 2 reports the checked checkClear box back to the caller. Load hides checkClear
            ' when customSyori is 1.
            customSyori = 2
        End If
        Me.Close()
    End Sub

    '=========================================================================================
    ' 機能      : Cancel_Buttonクリック時処理（Button2の場合Overrides sub)
    '
    ' 返り値    : なし
    '
    ' 機能説明  : ダイアログを閉じる
    '
    ' 備考      : なし
    '=========================================================================================
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click

        ' The properties keep their incoming values, so the caller should test DialogResult before
        ' reading them.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    '=========================================================================================
    ' 機能      : フォームロード時処理（Form.Load）
    '
    ' 返り値    : なし
    '
    ' 機能説明  : 画面の表示文字列を言語設定ファイルから取得する
    '
    ' 備考      : なし
    '=========================================================================================
    Private Sub dSFileName_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xmlNode As System.Xml.XmlNodeList
        Dim xmlNodeList2 As System.Xml.XmlElement

        '初期値設定
        Me.KeyPreview = True

        ' The form title and the visibility of checkClear depend on the mode that the caller set
        ' beforehand.
        If customSyori = 1 Then
            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("AddNew")).InnerText
            Me.checkClear.Visible = False
        Else
            Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX("Copy")).InnerText
            Me.checkClear.Visible = True
        End If

        Me.Font = PD_FONT_POPUP
        Try
            ' This walks only the form's direct child controls, so controls nested inside
            ' containers are not relabelled.
            For Each obj As Control In Me.Controls
                'XMLテーブル検索
                xmlNode = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX(obj.Name))
                '取得レコードがある場合（言語対応している）
                If xmlNode.Count > 0 Then
                    ' Only the first matching node is applied, and its child elements are
                    ' dispatched by their element name.
                    For nodeIndex As Integer = 0 To xmlNode(0).ChildNodes.Count - 1
                        Select Case xmlNode(0).ChildNodes(nodeIndex).Name
                            Case "Text"
                                obj.Text = xmlNode(0).ChildNodes(nodeIndex).InnerText
                            Case "ToolTip"
                                Me.ToolTip1.SetToolTip(obj, xmlNode(0).ChildNodes(nodeIndex).InnerText)
                            Case "ComboBoxList"
                                '2019/04/10 ADD-S アクセスランタイム版セットアッププラス_出荷手順書
                                For listIndex As Integer = 0 To xmlNode(0).ChildNodes(nodeIndex).ChildNodes.Count - 1
                                    xmlNodeList2 = xmlNode(0).ChildNodes(nodeIndex).ChildNodes(listIndex)
                                    ' The CType fails if the control is not a ComboBox. The Catch
                                    ' then shows the error and skips all remaining controls.
                                    CType(obj, ComboBox).Items.Add(New CL_COMBOCOLUMN(xmlNodeList2.GetAttribute("Index"), xmlNode(0).ChildNodes(nodeIndex).ChildNodes(listIndex).InnerText))
                                Next
                                '2019/04/10 ADD-E アクセスランタイム版セットアッププラス_出荷手順書
                        End Select
                    Next
                End If
            Next obj
        Catch ex As Exception
            '20170725 ADD-S
            MsgBox(Err.Description)
            '20170725 ADD-E
        End Try
        Me.textFileName.Focus()

    End Sub

    '=========================================================================================
    ' 機能      : textFileNameフォーカスアウト時処理（textFileName.LostFocus）
    '
    ' 返り値    : なし
    '
    ' 機能説明  : mdb拡張子を埋めた場合の自動除外
    '
    ' 備考      : なし
    '=========================================================================================
    Private Sub textFileName_LostFocus(sender As Object, e As EventArgs) Handles textFileName.LostFocus
        If Nothing = Me.textFileName.Text Then Exit Sub
        ' The hex literal is the Integer -1, which is what IndexOf returns when ".mdb" is absent.
        ' The match is case-sensitive, so ".MDB" is left as typed.
        If &HFFFFFFFF = Me.textFileName.Text.IndexOf(".mdb") Then Exit Sub

        ' Replace removes every occurrence, so "a.mdb.mdb" becomes "a".
        Me.textFileName.Text = Me.textFileName.Text.Replace(".mdb", "")
    End Sub

End Class
