' Shows a print preview of a PrintDocument handed in by the caller and prints it on request. On
' load, the window title and every toolbar item, including drop-down sub-items, take their text
' and tooltip from the display message XML. CS_PDC must be set before the form is shown; otherwise
' Load closes it at once. The print button sets flags on CS_OWN and the global test-print flag,
' then prints that same document. The zoom items and the dot-count dialog only act on the preview
' control and printer settings.
Option Explicit On
Option Strict On
Public Class dSPreview

    Public Property CS_PDC As Printing.PrintDocument = Nothing
    Public Property CS_OWN As FSFormat = Nothing
    Public Property CS_PSU As Integer = 0
    Public Property CS_TBL As DataTable = Nothing
    Dim S_PREVIEWCHECK As Boolean = False

    ''' <summary>
    ''' Disposing on close means an instance cannot be shown again, so each preview needs a new
    ''' form.
    ''' </summary>
    Private Sub dRSectionPreview_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    ''' <summary>
    '''   帳票プレビュー印刷　起動処理
    ''' </summary>
    Private Sub dSPreview_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' With no document there is nothing to preview, so the form closes during its own Load.
        If CS_PDC Is Nothing Then
            Me.Close()
        Else
            Dim xNL As System.Xml.XmlNodeList
            Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
                    "Form", "Text")

            Me.Font = PD_FONT_POPUP

            Dim xmlItemName As String = Nothing
            With PrintToolStrip
                For cnt As Integer = 0 To .Items.Count - 1
                    xmlItemName = .Items(cnt).Name
                    ' Each item's node is keyed by this form's name and the item's name index.
                    ' Only Text and ToolTip children are applied, and an item with no node keeps
                    ' its designer text.
                    xNL = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function",
                                        "Item" & PF_XMLSTRING_INDEX(xmlItemName))
                    If xNL.Count > 0 Then
                        For lp As Integer = 0 To xNL(0).ChildNodes.Count - 1
                            Select Case xNL(0).ChildNodes(lp).Name
                                Case "Text"
                                    .Items(cnt).Text = xNL(0).ChildNodes(lp).InnerText
                                Case "ToolTip"
                                    .Items(cnt).ToolTipText = xNL(0).ChildNodes(lp).InnerText
                            End Select
                        Next
                    End If
                    If TypeOf .Items(cnt) Is ToolStripDropDownButton Then
                        With CType(.Items(cnt), ToolStripDropDownButton)
                            For ic = 0 To .DropDownItems.Count - 1
                                ' Sub-item nodes are looked up one level below their parent item's
                                ' key, so the same sub-item name can carry different text under
                                ' different buttons.
                                xNL = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function",
                                           "Item" & PF_XMLSTRING_INDEX(xmlItemName), "DropDownItem" & PF_XMLSTRING_INDEX(.DropDownItems(ic).Name.ToString))
                                If xNL.Count > 0 Then
                                    For lp As Integer = 0 To xNL(0).ChildNodes.Count - 1
                                        Select Case xNL(0).ChildNodes(lp).Name
                                            Case "Text"
                                                .DropDownItems(ic).Text = xNL(0).ChildNodes(lp).InnerText
                                            Case "ToolTip"
                                                .DropDownItems(ic).ToolTipText = xNL(0).ChildNodes(lp).InnerText
                                        End Select
                                    Next
                                End If
                            Next
                        End With
                    End If
                Next

            End With

            '   プレビューフラグをクリア
            S_PREVIEWCHECK = False

            ' prtDocument is pointed at CS_PDC so the print button prints the very object being
            ' previewed.
            Me.prtDocument = CS_PDC
            Me.prtPreview.Document = Me.prtDocument
        End If
    End Sub

    Private Sub btnPrintDialog_Click(sender As Object, e As EventArgs) Handles btnPrintDialog.Click
        ' These flags are set before Print() is called, so they are already in place when the
        ' document raises its print events; CS_PSU is copied into CS_TESTPAGE.
        CS_OWN.CS_DOTCOUNT = False
        CS_OWN.CS_TESTPAGE = CS_PSU
        CS_OWN.CS_PRINTGO = True
        PD_TESTPRINT_RUN = True
        ' The preview control (Mono's) leaves its preview controller on the document; printing goes
        ' through the default controller again.
        Me.prtDocument.PrintController = New PrintControllerWithStatusDialog(New Printing.StandardPrintController)
        Me.prtDocument.Print()
        Call If(Me.ActiveControl, Me).Focus() ' Mono's print status dialog keeps the focus once hidden: the keys come back here
    End Sub

    Private Sub itmJust_Click(sender As Object, e As EventArgs) Handles itmJust.Click, itm010.Click, itm025.Click, itm050.Click, itm075.Click, itm100.Click, itm200.Click, itm500.Click
        ' One handler serves every zoom item and picks the action by the sender's Name. Setting
        ' Zoom switches AutoZoom off, so itm025 shows pages at a quarter of their size until
        ' itmJust turns AutoZoom back on.
        Select Case CType(sender, ToolStripDropDownItem).Name
            Case "itmJust"
                Me.prtPreview.AutoZoom = True
            Case "itm010"
                Me.prtPreview.Zoom = 0.1
            Case "itm025"
                Me.prtPreview.Zoom = 0.25
            Case "itm050"
                Me.prtPreview.Zoom = 0.5
            Case "itm075"
                Me.prtPreview.Zoom = 0.75
            Case "itm100"
                Me.prtPreview.Zoom = 1
            Case "itm200"
                Me.prtPreview.Zoom = 2.0
            Case "itm500"
                Me.prtPreview.Zoom = 5
        End Select
    End Sub
    Private Sub btnDotCount_Click(sender As Object, e As EventArgs) Handles btnDotCount.Click
        ' Without PD_BMPDOT there is no data for the dot-count dialog, so the button does nothing.
        If PD_BMPDOT Is Nothing Then
            Exit Sub
        End If

        Dim dialog As New dRDotCount
        ' The dialog receives the horizontal and vertical printer resolution separately because
        ' the two can differ.
        dialog.CSP_PRN_DPIX = CS_PDC.DefaultPageSettings.PrinterResolution.X
        dialog.CSP_PRN_DPIY = CS_PDC.DefaultPageSettings.PrinterResolution.Y
        dialog.StartPosition = FormStartPosition.CenterParent
        dialog.ShowDialog(Me)

    End Sub


End Class
