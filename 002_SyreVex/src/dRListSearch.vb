' A search dialog that turns one search text into a WHERE clause over DMData, with one condition
' for each field flagged in PD_DATATABLE_MASKALL, and returns the finished query in PpStrSQL.
' Enter acts like Tab, except that Enter in a non-empty text box runs the search. The search first
' counts matches. If there are none, it shows a message and stays open; otherwise it stores the
' select, sets OK and closes.
Imports System.Windows.Forms
Public Class dRListSearch

    ''' <summary>
    ''' Stays "" unless a search found rows, so callers should read it only after an OK result.
    ''' </summary>
    Property PpStrSQL As String = ""
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Buttons keep the default Enter handling, so Enter still clicks them.
        If TypeOf Me.ActiveControl Is Button Then Return MyBase.ProcessDialogKey(keyData)

        Select Case keyData And Keys.KeyCode
            Case Keys.Return
                If (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then
                    ' Plain Enter moves focus forward and Shift+Enter moves it back; Ctrl or Alt
                    ' combinations fall through to the default handling.
                    Call ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
                    Return True
                End If
        End Select

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    Private Sub BtnRun_Click(sender As Object, e As EventArgs) Handles BtnRun.Click
        Call S_RET_SEARCH()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Close()
    End Sub

    Private Sub dRListSearch_FormClosed(Sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub dRListSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtSearchText.KeyDown, Me.KeyDown

        ' With KeyPreview on, the form sees Enter without Shift before the text box does.
        If e.Shift = False AndAlso (e.KeyCode = Keys.Return Or e.KeyCode = Keys.Return) Then
            If TypeOf Me.ActiveControl Is TextBox Then
                ' The lookup uses the form's direct Controls collection, so the text box must sit
                ' directly on the form.
                Dim TextBoxTemp As TextBox = Me.Controls(Me.ActiveControl.Name)

                Select Case TextBoxTemp.Text
                    ' In VB, an empty Text compares equal to Nothing, so blank text is passed to
                    ' the shared key handler instead of searching.
                    Case Nothing
                        Call PS_FORMKEYDOWN(e, Me)
                    Case Else
                        Call S_RET_SEARCH()
                End Select
                '
                TextBoxTemp = Nothing
            End If
        Else
            Call PS_FORMKEYDOWN(e, Me)
        End If
    End Sub

    Private Sub dRListSearch_Load(Sender As Object, e As EventArgs) Handles MyBase.Load
        ' The caption and control texts come from the message XML, keyed by the form's name.
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")
        Call PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me)
        ' Mono scales the dialog, laid out for メイリオ (7x18), to the Latin font it falls back to (8x15), so its buttons
        ' were 19 px high, too low for Mono to draw their text: they take the height of the Japanese one's text.
        BtnRun.AutoSize = True : BtnCancel.AutoSize = True
        BtnRun.Height = BtnCancel.PreferredSize.Height : BtnCancel.Height = BtnRun.Height
        ' The client height is set to end 4 px below the resized buttons.
        Me.ClientSize = New Size(Me.ClientSize.Width, BtnRun.Bottom + 4)
        Me.KeyPreview = True
    End Sub

    Private Sub S_RET_SEARCH()

        Dim WHERE_SQL As String = Nothing
        ' The connection is left open afterwards.
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

        ' Conditions are joined with Or, so a record matches if any flagged field matches.
        ' Example: text "ab", field 3 as text with F_Find "2", and field 12 numeric gives "F003
        ' Like '%ab%' Or F012=0".
        For i As Integer = 0 To PD_DATATABLE_MASKALL.Rows.Count - 1
            If PD_DATATABLE_MASKALL.Rows(i)("F_Find").ToString <> "" Then
                If WHERE_SQL <> Nothing Then
                    WHERE_SQL = WHERE_SQL & " Or "
                End If
                ' F_No 7 becomes column F007.
                WHERE_SQL = WHERE_SQL & "F" & Format(CInt(PD_DATATABLE_MASKALL.Rows(i)("F_No").ToString), "000")
                Select Case PD_DATATABLE_MASKALL.Rows(i)("F_Type").ToString
                    Case "数値"
                        ' Val reads only a leading number ("ab" gives 0), and invariant formatting
                        ' keeps a dot as the decimal separator.
                        WHERE_SQL = WHERE_SQL & "=" & Val(Me.TxtSearchText.Text).ToString(Globalization.CultureInfo.InvariantCulture)
                    Case "日付"
                        ' Text that is not a date gives a condition that matches no row.
                        Dim wDate As Date
                        If Date.TryParse(Me.TxtSearchText.Text, wDate) Then
                            WHERE_SQL = WHERE_SQL & " = #" & wDate.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) & "#"
                        Else
                            WHERE_SQL = WHERE_SQL & " Is Null And 1 = 0"
                        End If
                    Case Else
                        WHERE_SQL = WHERE_SQL & " Like '"
                        ' F_Find 1 matches an ending, 2 matches anywhere, 3 matches the whole
                        ' value, and any other value matches a beginning. Single quotes are
                        ' doubled inside the literal.
                        Select Case PD_DATATABLE_MASKALL.Rows(i)("F_Find").ToString
                            Case "1"
                                WHERE_SQL = WHERE_SQL & "%" & Me.TxtSearchText.Text.Replace("'", "''")
                            Case "2"
                                WHERE_SQL = WHERE_SQL & "%" & Me.TxtSearchText.Text.Replace("'", "''") & "%"
                            Case "3"
                                WHERE_SQL = WHERE_SQL & Me.TxtSearchText.Text.Replace("'", "''")
                            Case Else
                                WHERE_SQL = WHERE_SQL & Me.TxtSearchText.Text.Replace("'", "''") & "%"
                        End Select

                        WHERE_SQL = WHERE_SQL & "'"
                End Select
            End If
        Next
        ' Counting first lets an empty result keep the dialog open.
        PD_SQLWORK = "Select Count(AutoNo) As cc From DMData"
        If WHERE_SQL <> Nothing Then
            PD_SQLWORK = PD_SQLWORK & " WHERE " & WHERE_SQL
        End If
        Dim iCount As Integer = PF_EXECUTESCALAR(PD_SQLWORK)
        If iCount = 0 Then
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function",
                              "Item" & PF_XMLSTRING_INDEX("FindRun"),
                              "MsgBox" & PF_XMLSTRING_INDEX("NotFind"))

            ' The dialog stays open with no result, so the user can edit the text.
            Exit Sub
        End If

        ' The same WHERE clause is reused, sorted by D_No.
        PD_SQLWORK = "Select * From DMData"
        If WHERE_SQL <> Nothing Then
            PD_SQLWORK = PD_SQLWORK & " WHERE " & WHERE_SQL
        End If
        PD_SQLWORK = PD_SQLWORK & " Order By D_No"
        PpStrSQL = PD_SQLWORK
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
