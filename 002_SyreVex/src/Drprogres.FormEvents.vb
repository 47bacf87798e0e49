' Runs one job inside a small progress dialog, choosing it by the string CustomSyori and, for the
' four file jobs, by CustomMenuRet. Load turns the job into a message key, runs the job at once
' when auto-run is set, loads the caption, label and cancel-button texts from the run-message XML,
' and sizes the window with or without the cancel button. The jobs listed in Drprogres_Activated
' start on the first Activated or Shown event, and S_ACTCHK lets them start only once. File, drop,
' section and linkage jobs start when the cancel button gets focus, and clicking it signals
' S_TOKENSOURCE and sets S_CANCEL.
Imports System.Threading

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    Private Sub Drprogres_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Every XML lookup below passes Me.Name as the form key, so this value must match the
        ' form's node in the run-message XML, or every caption lookup will miss.
        Name = "dRProgres"
        KeyPreview = True

        Font = BasConst.PD_FONT_POPUP

        progressBar1.Visible = False

        ' appfm is the message key for the job and mostly equals CustomSyori. For example,
        ' "DropAdd" and "DropAddTo" both become "DropNew", so all three drop jobs share one
        ' caption and label text. A job not listed here leaves appfm unchanged.
        Dim appfm As String = ""
        Select Case CustomSyori
            Case "Backup"
                appfm = "Backup"
            Case "ExcelOutput"
                appfm = "ExcelOutput"
            Case "ExcelInput"
                appfm = "ExcelInput"
            Case "TextInput"
                appfm = "TextInput"
            Case "TextOutput"
                appfm = "TextOutput"
            Case "FieldSave"
                appfm = "FieldSave"
            Case "Section"
                appfm = "Section"
            Case "Numbering"
                appfm = "Numbering"
            Case "AllInput"
                appfm = "AllInput"
            Case "WorkNoSet"
                appfm = "WorkNoSet"
            Case "ZipBarSet"
                appfm = "ZipBarSet"
            Case "MassChange"
                appfm = "MassChange"
            Case "ReCalcu"
                appfm = "ReCalcu"
            Case "AllSum"
                appfm = "AllSum"
            Case "DataNoSet"
                appfm = "DataNoSet"
            Case "ExcelCheck"
                appfm = "ExcelCheck"
            Case "TextCheck"
                appfm = "TextCheck"
            Case "DropNew", "DropAdd", "DropAddTo"
                appfm = "DropNew"
            Case "MailNumbering"
                appfm = "MailNumbering"
            Case "DigitCheck"
                appfm = "DigitCheck"
            Case "Linkage"
                appfm = "Linkage"
            Case "DataClean"
                appfm = "DataClean"
            Case "DataCleanOutput"
                appfm = "DataCleanOutput"
            Case "SortingCode"
                appfm = "SortingCode"
            Case "PostalNormal"
                appfm = "PostalNormal"
        End Select

        ' In auto-run mode the job runs synchronously inside Load, before the caption and label
        ' texts below are set and before the dialog is shown.
        If PD_AUTORUN_SETTING.sAutoRun = "AUTORUN" Then
            Sautorun()
        End If

        ' The caption comes from the Form node under this form's name, at the child "Text" plus
        ' the index that PF_XMLSTRING_INDEX gives for appfm.
        Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                         Me.Name, "Form",
                                         "Text" & basXML.PF_XMLSTRING_INDEX(appfm),
                                         Nothing, Nothing, Nothing,
                                         Nothing, Nothing, Nothing, Nothing).InnerText

        ' The label uses the same job index, but it sits one level deeper, under the labelBackup
        ' item of the Control node.
        labelBackup.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                         Me.Name, "Control",
                                         "Item" & basXML.PF_XMLSTRING_INDEX("labelBackup"),
                                         "Text" & basXML.PF_XMLSTRING_INDEX(appfm),
                                         Nothing, Nothing, Nothing,
                                         Nothing, Nothing, Nothing).InnerText

        ' These jobs offer no cancel. The button is hidden, and the client area is cut to 4 px
        ' wider than labelFileName and 15 px below its bottom.
        Select Case appfm
            Case "FieldSave", "Numbering", "AllInput", "WorkNoSet", "ZipBarSet", "MassChange",
                "ReCalcu", "AllSum", "DataNoSet", "MailNumbering", "DigitCheck"

                buttonCancel.Visible = False
                ClientSize = New System.Drawing.Size(labelFileName.Width + 4, labelFileName.Bottom + 15)
            Case Else
                ToolTip1.SetToolTip(buttonCancel,
                                basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                 Me.Name, "Control",
                                 "Item" & basXML.PF_XMLSTRING_INDEX("buttonCancel"),
                                 "ToolTip" & basXML.PF_XMLSTRING_INDEX(appfm),
                                 Nothing, Nothing, Nothing,
                                 Nothing, Nothing, Nothing).InnerText)

                buttonCancel.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                 Me.Name, "Control",
                                 "Item" & basXML.PF_XMLSTRING_INDEX("buttonCancel"),
                                 "Text",
                                 Nothing, Nothing, Nothing,
                                 Nothing, Nothing, Nothing).InnerText

                ' With the button visible, the window ends 10 px below the button instead of below
                ' the file-name label.
                ClientSize = New System.Drawing.Size(labelFileName.Width + 4, buttonCancel.Bottom + 10)

        End Select

        ' Removing the handler before adding it keeps one Activated subscription, even if Load
        ' runs again.
        RemoveHandler Activated, AddressOf Drprogres_Activated
        AddHandler Activated, AddressOf Drprogres_Activated
        ' A window that never gets the input focus (no window manager) is never activated, so the first Shown starts it too.
        AddHandler Shown, AddressOf Drprogres_Activated
    End Sub
    ''' <summary>
    ''' Each job ends with Close. Mono drops a modal dialog's close while another modal dialog is still the active form (a
    ''' job started from Shown or the cancel button's Enter runs before this one is activated) and ShowDialog never
    ''' returns; the dialog is ended by its result then, as Windows ends it.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' &H10 is WM_CLOSE. It is swallowed only while the form is modal and no result is set;
        ' setting Cancel then ends ShowDialog. Every other message, and a close after a result is
        ' set, goes to the base form.
        If m.Msg = &H10 AndAlso Modal AndAlso DialogResult = DialogResult.None Then DialogResult = DialogResult.Cancel : Return
        MyBase.WndProc(m)
    End Sub
    Private Sub Drprogres_Activated(sender As Object, e As EventArgs)
        ' The flag is set before the job runs, so a later Activated or Shown (for example after a
        ' message box) does not start it again. Nothing here resets it.
        If S_ACTCHK = True Then
            Exit Sub
        End If
        S_ACTCHK = True
        Select Case CustomSyori
            Case "FieldSave"
                Call Sretfieldsave()
            ' Section does nothing on activation; it runs from Sautorun or from the cancel
            ' button's Enter.
            Case "Section"
            Case "Numbering"
                Call Sretnumbering()
            Case "AllInput"
                Call Sretallinput()
            Case "WorkNoSet"
                Call Sretworknoset()
            Case "ZipBarSet"
                Call Sretzipbarset()
            Case "MassChange"
                Call Sretmasschange()
            Case "ReCalcu"
                Call Sretrecalucu()
            Case "AllSum"
                Call Sretallsum()
            Case "DataNoSet"
                Call Sretdatanoset()
            Case "MailNumbering"
                Call Sretmailnumbering()
            Case "DigitCheck"
                Call Sretdigitcheck()
            Case "DataClean"
                Call Sretdataclean()
            Case "DataCleanOutput"
                Call SretdatacleanOUTPUT()
            Case "SortingCode"
                Call Sretsortingcode()
            Case "PostalNormal"
                Call Sretpostalnormal()
        End Select

    End Sub
    ''' <summary>
    ''' Gives the same dispatch as Buttoncancel_Enter, except that DropAddTo and Linkage are not
    ''' handled, so in auto-run mode those jobs do not start from Load.
    ''' </summary>
    Private Sub Sautorun()

        ' The menu code picks the routine family. Under MS6201 and MS6101 only the four Excel/Text
        ' input and output jobs run, and every other CustomSyori falls through and does nothing.
        Select Case CustomMenuRet
            Case "MS6201"
                Select Case CustomSyori
                    Case "ExcelOutput"
                        Call Sretreferencesaveexcel()
                    Case "TextOutput"
                        Call Sretreferencesavetext()
                    Case "TextInput"
                        Call Sretreferencegettext()
                    Case "ExcelInput"
                        Call Sretreferencegetexcel()
                End Select
            Case "MS6101"
                Select Case CustomSyori
                    Case "ExcelOutput"
                        Call Sretcombosaveexcel()
                    Case "TextOutput"
                        Call Sretcombosavetext()
                    Case "TextInput"
                        Call Sretcombogettext()
                    Case "ExcelInput"
                        Call SretcombogetexcelL()
                End Select
            Case Else
                Select Case CustomSyori
                    Case "Backup"
                        ' Backup is the only job here that takes an argument, the target folder
                        ' held in CustomFolder.
                        Call Sretbackup(CustomFolder)
                    Case "ExcelOutput"
                        Call Sretsaveexcel()
                    Case "TextOutput"
                        Call Sretsavetext()
                    Case "TextInput"
                        Call SRET_GETTEXT()
                    Case "ExcelInput"
                        Call Sretgetexcel()
                    Case "TextCheck"
                        Call SRET_GETTEXT()
                    Case "ExcelCheck"
                        Call Sretgetexcel()
                    Case "DropNew"
                        Call Sretdropfilewrite()
                    Case "DropAdd"
                        Call Sretdropfileadd()
                    Case "Section"
                        Call Sretsectionrun()
                End Select
        End Select
    End Sub
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click

        ' The token reaches work that observes S_TOKENSOURCE, S_CANCEL serves code that checks the
        ' flag, and CustomSet records Stop_ as the dialog's outcome. The dialog is not closed
        ' here.
        S_TOKENSOURCE.Cancel()
        S_CANCEL = True

        CustomSet = clsdRProgres.CustomSet.Stop_

    End Sub

    ''' <summary>
    ''' Enter fires each time the button takes the focus, so this dispatch can run again whenever
    ''' focus returns to the button.
    ''' </summary>
    Private Sub Buttoncancel_Enter(sender As Object, e As EventArgs) Handles buttonCancel.Enter
        Select Case CustomMenuRet
            Case "MS6201"
                Select Case CustomSyori
                    Case "ExcelOutput"
                        Call Sretreferencesaveexcel()
                    Case "TextOutput"
                        Call Sretreferencesavetext()
                    Case "TextInput"
                        Call Sretreferencegettext()
                    Case "ExcelInput"
                        Call Sretreferencegetexcel()
                End Select
            Case "MS6101"
                Select Case CustomSyori
                    Case "ExcelOutput"
                        Call Sretcombosaveexcel()
                    Case "TextOutput"
                        Call Sretcombosavetext()
                    Case "TextInput"
                        Call Sretcombogettext()
                    Case "ExcelInput"
                        Call SretcombogetexcelL()
                End Select
            Case Else
                Select Case CustomSyori
                    Case "Backup"
                        Call Sretbackup(CustomFolder)
                    Case "ExcelOutput"
                        Call Sretsaveexcel()
                    Case "TextOutput"
                        Call Sretsavetext()
                    ' A check job goes through the same reader as its input job, and CustomSyori
                    ' still tells them apart inside the shared routine.
                    Case "TextInput", "TextCheck"
                        Call SRET_GETTEXT()
                    Case "ExcelInput", "ExcelCheck"
                        Call Sretgetexcel()
                    Case "DropNew"
                        Call Sretdropfilewrite()
                    Case "DropAdd"
                        Call Sretdropfileadd()
                    Case "DropAddTo"
                        Call Sretdropfileaddto()
                    Case "Section"
                        Call Sretsectionrun()
                    Case "Linkage"
                        ' Both branches pass the same CsLinkageSetting; CsLinkageAll only chooses
                        ' between processing everything and a single item.
                        If CsLinkageAll = True Then
                            Call Slinkageoutall(CsLinkageSetting)
                        Else
                            Call Slinkageoutsingle(CsLinkageSetting)
                        End If
                End Select
        End Select

    End Sub
    ''' <summary>
    ''' This runs on every close, whatever the job's outcome, so the owner form is always enabled
    ''' again, and its active control takes the focus back: under Mono the cancel button, whose Enter runs the job that
    ''' closes the dialog, takes the focus after, and ShowDialog destroys the dialog's window with it; unless the window
    ''' manager had activated the dialog meanwhile, the owner's keys then reached no control until a click (データ連携's
    ''' F5, F12 after a run).
    ''' </summary>
    Private Sub Drprogres_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        CustomOwnerForm.Enabled = True
        ' BeginInvoke lets the focus change run after the close finishes and the dialog's window
        ' is gone. The ?. skips it when the owner has no active control.
        BeginInvoke(New MethodInvoker(Sub() CustomOwnerForm.ActiveControl?.Focus()))
    End Sub
End Class
