' Progress dialog whose caption, backup label, and cancel button text and tooltip are read from an
' XML message file at load, keyed by the form name and the customSyori mode. Clicking cancel only
' sets the shared S_CANCEL flag. Focus entering the cancel button runs one of four routines chosen
' by customSyori.
Partial Public Class dRCProgres
    Inherits System.Windows.Forms.Form

    Private Sub dRCProgres_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The XML lookups below use Me.Name as their key, so it must be set before them.
        Me.Name = "dRProgres"
        Me.KeyPreview = True
        'フォントを設定する
        Me.Font = PD_FONT_POPUP

        progressBar1.Visible = False '2015.11.02

        ' Prefers the file beside the executable and falls back to a fixed path.
        If PF_FILEEXISTS(My.Application.Info.DirectoryPath & "\TorbenorRun.xml") Then
            strXmlFile = My.Application.Info.DirectoryPath & "\TorbenorRun.xml"
        Else
            strXmlFile = "C:\VS2013\APNet\bin\TorbenorRun.xml"
        End If

        Me.Text = PF_GETXMLSELECTNODES(strXmlFile, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX(customSyori)).InnerText
        labelBackup.Text = PF_GETXMLSELECTNODES(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelBackup"), "Text" & PF_XMLSTRING_INDEX(customSyori)).InnerText
        ToolTip1.SetToolTip(buttonCancel, PF_GETXMLSELECTNODES(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonCancel"), "ToolTip" & PF_XMLSTRING_INDEX(customSyori)).InnerText)
        ' No customSyori index here, so the button text is the same in every mode.
        buttonCancel.Text = PF_GETXMLSELECTNODES(strXmlFile, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonCancel"), "Text").InnerText

        Me.ClientSize = New Size(labelFileName.Width + 4, buttonCancel.Bottom + 10)

    End Sub

    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        S_CANCEL = True
    End Sub

    Private Sub buttonCancel_Enter(sender As Object, e As EventArgs) Handles buttonCancel.Enter
        ' Any other mode value runs nothing.
        Select Case customSyori
            Case "Convert"
                Call S_RET_CONVERT()
            Case "Migration"
                Call S_RET_MIGRATION()
            Case "VerClear"
                Call S_RET_VERCLEAR()
            Case "PaperReset"
                Call S_RET_PAPERRESET()
        End Select
    End Sub

End Class
