''' <summary>
''' Modal dialog that asks the user to pick a processing mode and hands it back to the caller as a
''' number in CsSyori, 1 to 5, with DialogResult OK; Cancel only closes with DialogResult Cancel.
''' The mode can be chosen from radio buttons placed directly on the form or from the GrpOldSelect
''' group, which BtnDspChg shows or hides. BtnDspChg's caption records which set is in use, and the
''' OK handler reads that caption to decide which set to scan. On load the form hides the group,
''' fits its height to the buttons and colours fixed character ranges in the rich text boxes red.
''' </summary>
Public Class DrDropOpen
    ''' <summary>
    ''' Stays 0 until OK finds a checked radio button, so the caller should read it only after
    ''' DialogResult OK.
    ''' </summary>
    Public Property CsSyori As Integer = 0

    Private Sub BtnOK_Click(sender As System.Object, e As System.EventArgs) Handles BtnOK.Click
        ' The initial caption means the group is hidden, so the form's own controls are scanned;
        ' this loop does not reach the radio buttons inside GrpOldSelect.
        If BtnDspChg.Text = "旧画面に切替" Then
            For Each ct As Control In Controls
                If TypeOf ct Is RadioButton Then
                    If CType(ct, RadioButton).Checked = True Then
                        Select Case ct.Name
                            Case "RadioMaster"
                                CsSyori = 1
                            Case "RadioSelect"
                                CsSyori = 2
                            Case "RadioDropSelect"
                                CsSyori = 4
                            Case "RadioDropAddTo"
                                CsSyori = 5
                            ' Any other checked radio button on the form maps to mode 3.
                            Case Else
                                CsSyori = 3
                        End Select
                        ' Only the first checked radio button found sets the mode.
                        Exit For
                    End If
                End If
            Next
        Else
            ' Here the group is visible, so only the radio buttons inside GrpOldSelect are
            ' scanned; they map to the same numbers.
            For Each ct As Control In GrpOldSelect.Controls
                If TypeOf ct Is RadioButton Then
                    If CType(ct, RadioButton).Checked = True Then
                        Select Case ct.Name
                            Case "RdoOldMaster"
                                CsSyori = 1     '④
                            Case "RdoOldSelect"
                                CsSyori = 2     '⑤
                            Case "RdoOldDropSelect"
                                CsSyori = 4     '②
                            Case "RdoOldDropAddTo"
                                CsSyori = 5     '③
                            Case Else
                                CsSyori = 3
                        End Select
                        Exit For
                    End If
                End If
            Next
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As System.Object, e As System.EventArgs) Handles BtnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DrDropOpen_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LblOldDsp.Visible = False
        GrpOldSelect.Visible = False
        ' Mono sizes this fixed dialog without a control box as if it had no caption, but takes its client from the size
        ' it scales to the font with one, so the client lost the caption's height under the buttons (as dRUpdateRun).
        Me.ClientSize = New Size(Me.ClientSize.Width, BtnOK.Bottom + 15)

        ' Select places the caret at index 1, and SelectionLength extends the selection to
        ' characters 1 to 5, which are then coloured red; RichHint3, for example, gets characters
        ' 12 to 37.
        RichAddnew.Select(1, 0)
        RichAddnew.SelectionLength = 5
        RichAddnew.SelectionColor = Color.Red
        RichDropSelect.Select(1, 0)
        RichDropSelect.SelectionLength = 7
        RichDropSelect.SelectionColor = Color.Red
        RichDropAddTo.Select(1, 0)
        RichDropAddTo.SelectionLength = 7
        RichDropAddTo.SelectionColor = Color.Red
        RichHint1.Select(0, 0)
        RichHint1.SelectionLength = 1
        RichHint1.SelectionColor = Color.Red
        RichHint2.Select(0, 0)
        RichHint2.SelectionLength = 1
        RichHint2.SelectionColor = Color.Red
        RichHint3.Select(12, 0)
        RichHint3.SelectionLength = 26
        RichHint3.SelectionColor = Color.Red
        RichHint4.Select(26, 0)
        RichHint4.SelectionLength = 8
        RichHint4.SelectionColor = Color.Red
        RichHint5.Select(26, 0)
        RichHint5.SelectionLength = 9
        RichHint5.SelectionColor = Color.Red
    End Sub

    ''' <summary>
    ''' Toggles the group and caption together, because BtnOK_Click relies on the caption to know
    ''' which set of radio buttons is active.
    ''' </summary>
    Private Sub BtnDspChg_Click(sender As Object, e As EventArgs) Handles BtnDspChg.Click
        If BtnDspChg.Text = "旧画面に切替" Then
            LblOldDsp.Visible = True
            GrpOldSelect.Visible = True
            BtnDspChg.Text = "新画面に切替"
        Else
            LblOldDsp.Visible = False
            GrpOldSelect.Visible = False
            BtnDspChg.Text = "旧画面に切替"
        End If
    End Sub
End Class
