' Dialog for choosing a line number: loading fills the combo with 1 up to the system line count
' and preselects the stored choice, OK validates the entry and saves it to the shared print
' settings, and Cancel closes without saving.
Option Strict Off
Option Explicit On 

Public Class dSFieldChangeLine

    Private Sub OK_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        Dim iLine As Integer
        If cboLin.Text = "" Then
            MsgBox("行番号は必ず指定してください。", MsgBoxStyle.OkOnly, PD_APPTITLE)
        ElseIf Not Integer.TryParse(cboLin.Text, iLine) Then
            MsgBox("行番号は数値で指定してください。", MsgBoxStyle.OkOnly, PD_APPTITLE)
        Else
            ' Updates only the chosen line number on the shared settings; other fields are kept.
            PD_PRINTIMAGE_SET.sLinesCountE = iLine
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub dSFieldChangeLine_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Font = PD_FONT_POPUP
        Me.KeyPreview = True
        '行数コンボの編集
        With cboLin
            ' With a count of zero or less, the list stays empty.
            For i As Integer = 1 To PD_SYSTEM_SETTING.sLinesCount
                .Items.Add(CStr(i))
            Next
        End With
        ' A stored zero counts as no choice, so the combo stays blank and OK then shows the
        ' required message.
        If "0" <> PD_PRINTIMAGE_SET.sLinesCountE.ToString Then
            cboLin.Text = PD_PRINTIMAGE_SET.sLinesCountE.ToString
        End If
    End Sub
End Class
