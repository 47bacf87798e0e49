Option Strict Off
Option Explicit On 

Public Class dSFieldChangeLine

    Private Sub OK_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        If cboLin.Text = "" Then
            MsgBox("行番号は必ず指定してください。", MsgBoxStyle.OkOnly, PD_APPTITLE)
        Else
            ' Replaces the shared settings with a new object, so only the chosen line number is
            ' set on it.
            PD_PRINTIMAGE_SET = New BasConst.PC_PRINTIMAGE_CONTEXT With {.sLinesCountE = CInt(cboLin.Text)}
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
            For i As Integer = 1 To PD_SYSTEM_SETTING.sLinesCount
                .Items.Add(CStr(i))
            Next
        End With
        ' Zero means no line chosen yet; the box then stays empty and OK refuses it.
        If "0" <> PD_PRINTIMAGE_SET.sLinesCountE.ToString Then
            cboLin.Text = PD_PRINTIMAGE_SET.sLinesCountE.ToString
        End If
    End Sub
End Class
