' Fills a form's controls from an XML message file, and also updates the main window's status bar.
' PF_FORMCONTROLSET looks up one XML entry per control, keyed by form name, an optional index and
' the control name. It applies the entry's Text, Tag, ToolTip and ComboBoxList children, does the
' same for controls directly inside each GroupBox, and finally calls PS_COMBOITEMHEIGHT on the
' form. The loop bounds live in the module fields IEnd_i and IEnd_ii, which the outer pass and the
' GroupBox pass both overwrite.
Option Strict Off
Option Explicit On
Imports System.Xml

Partial Module BasForm
    '▣ 정의
    ''' <summary>
    ''' Loop counters are module fields rather than locals, so any call made from inside these loops
    ''' that re-enters this module changes them.
    ''' </summary>
    Private II As Integer

    ''' <summary>
    ''' Upper bound of the current entry's children; an entry with no children gives Count - 1 = -1,
    ''' so its loop body never runs.
    ''' </summary>
    Private IEnd_i As Integer
    ''' <summary>
    ''' Upper bound of the current ComboBoxList's children, set again before each item loop.
    ''' </summary>
    Private IEnd_ii As Integer

    ''' <summary>
    ''' Returns True once every control has been processed. On the first exception it shows a
    ''' message box and returns False, leaving the controls after the failing one unset. Only
    ''' controls directly on the form or directly inside a GroupBox are visited.
    ''' </summary>
    Public Function PF_FORMCONTROLSET(ByVal strXMLFile As String, _
                                      ByVal strFormName As String, _
                                      ByRef frmSet As System.Windows.Forms.Form, _
                                      Optional ByRef tipSet As System.Windows.Forms.ToolTip = Nothing, _
                                      Optional ByVal strIndex As String = Nothing) As Boolean
        Try
            Dim strMessage As String = ""
            Dim xmlNodeList As XmlNodeList
            Dim xmlELM As XmlElement

            For Each ctl As System.Windows.Forms.Control In frmSet.Controls
                ' strIndex defaults to Nothing, which VB string comparison treats as equal to "",
                ' so an omitted index and an empty one both use the plain "Control" path segment.
                If (strIndex = "") Then
                    xmlNodeList = basXML.PF_GETXMLSELECTNODELIST(strXMLFile, "DspMessage", strFormName, "Control", "Item" & PF_XMLSTRING_INDEX(ctl.Name))
                Else
                    xmlNodeList = basXML.PF_GETXMLSELECTNODELIST(strXMLFile, "DspMessage", strFormName, "Control" & PF_XMLSTRING_INDEX(strIndex), "Item" & PF_XMLSTRING_INDEX(ctl.Name))
                End If

                '=== xml파일안에 내용이 있으면 ==
                If xmlNodeList.Count > 0 Then
                    ' When the lookup returns several nodes, only the first is used.
                    With xmlNodeList.Item(0)
                        '=== 1개 속성안에 여러개 속성이 있다. ===
                        IEnd_i = .ChildNodes.Count - 1

                        ' Each child element names one property to set; names other than the four
                        ' handled below are skipped without error.
                        For I = 0 To IEnd_i
                            strMessage = .ChildNodes(I).InnerText

                            '=== 콤보박스일 경우 아이템 =====
                            Select Case .ChildNodes(I).Name
                                Case Is = "Text"
                                    ctl.Text = strMessage

                                Case Is = "Tag"
                                    ctl.Tag = strMessage

                                Case Is = "ToolTip"
                                    If Not tipSet Is Nothing Then tipSet.SetToolTip(ctl, strMessage)

                                ' The cast below throws if the control is not a ComboBox, and the
                                ' Catch then ends the whole call with False.
                                Case Is = "ComboBoxList"
                                    IEnd_ii = .ChildNodes(I).ChildNodes.Count - 1

                                    For II = 0 To IEnd_ii
                                        xmlELM = .ChildNodes(I).ChildNodes(II)
                                        ' Each item pairs the child's Index attribute with its
                                        ' text; a child with no Index attribute gets an empty
                                        ' string from GetAttribute. Items are appended, so a
                                        ' second call on the same form adds duplicates.
                                        CType(ctl, System.Windows.Forms.ComboBox).Items.Add(New BasConst.CL_COMBOCOLUMN(xmlELM.GetAttribute("Index"), .ChildNodes(I).ChildNodes(II).InnerText))
                                    Next II
                            End Select
                        Next I
                    End With
                End If

                ' The lookup and dispatch above are repeated for each child of the GroupBox.
                ' GroupBoxes nested inside it and other container types are not searched.
                If TypeOf ctl Is System.Windows.Forms.GroupBox Then
                    With ctl
                        For Each ctls As System.Windows.Forms.Control In .Controls
                            If (strIndex = "") Then
                                xmlNodeList = basXML.PF_GETXMLSELECTNODELIST(strXMLFile, "DspMessage", strFormName, "Control", "Item" & PF_XMLSTRING_INDEX(ctls.Name))
                            Else
                                xmlNodeList = basXML.PF_GETXMLSELECTNODELIST(strXMLFile, "DspMessage", strFormName, "Control" & PF_XMLSTRING_INDEX(strIndex), "Item" & PF_XMLSTRING_INDEX(ctls.Name))
                            End If

                            '=== xml파일안에 내용이 있으면 ==
                            If xmlNodeList.Count > 0 Then
                                With xmlNodeList.Item(0)
                                    '=== 1개 속성안에 여러개 속성이 있다. ===
                                    IEnd_i = .ChildNodes.Count - 1

                                    For I = 0 To IEnd_i
                                        strMessage = .ChildNodes(I).InnerText

                                        '=== 콤보박스일 경우 아이템 =====
                                        Select Case xmlNodeList.Item(0).ChildNodes(I).Name
                                            Case Is = "Text"
                                                ctls.Text = strMessage

                                            Case Is = "Tag"
                                                ctls.Tag = strMessage

                                            Case Is = "ToolTip"
                                                If Not tipSet Is Nothing Then tipSet.SetToolTip(ctls, strMessage)

                                            Case Is = "ComboBoxList"
                                                IEnd_ii = .ChildNodes(I).ChildNodes.Count - 1

                                                For II = 0 To IEnd_ii
                                                    xmlELM = .ChildNodes(I).ChildNodes(II)
                                                    CType(ctls, System.Windows.Forms.ComboBox).Items.Add(New BasConst.CL_COMBOCOLUMN(xmlELM.GetAttribute("Index"), .ChildNodes(I).ChildNodes(II).InnerText))
                                                Next II
                                        End Select
                                    Next I
                                End With
                            End If
                        Next ctls
                    End With
                End If
            Next ctl
            ' Reached only when no control raised an exception; any earlier failure skips this
            ' step.
            PS_COMBOITEMHEIGHT(frmSet)

            PF_FORMCONTROLSET = True
        Catch ex As Exception
            ' Inside a Catch block VB fills Err from the exception, so Err.Description holds its
            ' message.
            MsgBox(Err.Description, vbOKOnly, "basForm PF_FORMCONTROLSET Err")
            PF_FORMCONTROLSET = False
        End Try
    End Function

    ''' <summary>
    ''' intPos is a zero-based index into the status strip's items. An out-of-range index, or any
    ''' other exception, is cleared and ignored, so the text can stay unchanged without notice.
    ''' </summary>
    Public Sub PS_SETSTATUS(ByVal intPos As Integer, ByVal strSet As String)

        Try
            FMMain.SbStatusBar.Items.Item(intPos).Text = strSet
            ' Refresh repaints at once, so the new text shows even while the UI thread stays busy
            ' afterwards.
            FMMain.SbStatusBar.Refresh()
        Catch ex As Exception
            Err.Clear()

        End Try
    End Sub

End Module
