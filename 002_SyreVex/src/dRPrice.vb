''' <summary>
''' A dialog for choosing a type and a weight, whose labels, combo boxes and buttons are all built
''' at runtime from entries in the run-message XML. Handlers find the controls through Me.Controls
''' by the names given in Load, so those names and the handler strings must match. Picking a type
''' clears the weight box and either disables it or refills it with a filtered weight list. Run
''' checks both choices, stores them in customType and customWeight, and closes with OK. Close
''' returns No.
''' </summary>
Public Class dRPrice
    Public customType As String
    Public customWeight As Integer

    ''' <summary>
    ''' Both combo boxes share this handler, which tells them apart by their Name.
    ''' </summary>
    Private Sub Cmb_SelectedIndexChanged(sender As Object, e As EventArgs)
        With CType(sender, ComboBox)
            Select Case .Name
                Case "cboType"
                    Select Case .SelectedIndex
                        ' Index 0 only shows the cboTypeNothing message and leaves the weight box
                        ' unchanged.
                        Case 0
                            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + basXML.PF_XMLSTRING_INDEX("cboTypeNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        ' Index 1 takes no weight, so the weight box is cleared and disabled.
                        Case 1
                            With CType(Me.Controls("cboWeight"), ComboBox)
                                .Text = ""
                                .Enabled = False
                            End With
                        Case Else
                            With CType(Me.Controls("cboWeight"), ComboBox)
                                .Text = ""
                                .Enabled = True
                                .Items.Clear()

                                ' The full Weight list is reloaded each time and then filtered by
                                ' type index, so earlier filtering never carries over.
                                Dim sMsg As Xml.XmlNodeList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "ComboBoxList" + basXML.PF_XMLSTRING_INDEX("Weight"), "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                Select Case CType(sender, ComboBox).SelectedIndex
                                    ' Index 2 keeps entries 0, 1 and 2.
                                    Case 2
                                        For cnt As Integer = 0 To 2
                                            .Items.Add(sMsg.Item(cnt).InnerText)
                                        Next
                                    ' Index 3 drops entry 1 and the last two entries; with 6
                                    ' entries, it keeps 0, 2 and 3.
                                    Case 3
                                        For cnt As Integer = 0 To sMsg.Count - 3
                                            If cnt <> 1 Then
                                                .Items.Add(sMsg.Item(cnt).InnerText)
                                            End If
                                        Next
                                    ' Higher indexes keep every entry except entry 1; with 6
                                    ' entries, they keep 0, 2, 3, 4 and 5.
                                    Case Else
                                        For cnt As Integer = 0 To sMsg.Count - 1
                                            If cnt <> 1 Then
                                                .Items.Add(sMsg.Item(cnt).InnerText)
                                            End If
                                        Next
                                End Select
                            End With
                    End Select
                Case "cboWeight"
                    If CType(Me.Controls("cboType"), ComboBox).Text = "はがき" Then
                        Exit Sub
                    End If
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Each button's Tag is the Index attribute of its XML item; tags other than "Run" and "Close"
    ''' are ignored.
    ''' </summary>
    Private Sub ctlButton_Click(ByVal Sender As Object, ByVal e As EventArgs)
        With CType(Sender, Button)
            Select Case CType(.Tag, String)
                Case "Run"
                    If CType(Me.Controls("cboType"), ComboBox).Text = "" Then
                        basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + basXML.PF_XMLSTRING_INDEX("cboTypeNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Exit Sub
                    End If

                    ' A weight is required unless the type text is "はがき"; And evaluates both
                    ' sides.
                    If CType(Me.Controls("cboType"), ComboBox).Text <> "はがき" And CType(Me.Controls("cboWeight"), ComboBox).Text = "" Then
                        basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" + basXML.PF_XMLSTRING_INDEX("cboWeightNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        Exit Sub
                    End If

                    ' DialogResult is set before the output fields, but both are ready before
                    ' Close, so the caller can read them after ShowDialog returns.
                    DialogResult = System.Windows.Forms.DialogResult.OK

                    Me.customType = CType(Me.Controls("cboType"), ComboBox).Text
                    ' An empty weight becomes 0; otherwise the item text must convert with CInt,
                    ' so "50" gives 50.
                    If CType(Me.Controls("cboWeight"), ComboBox).Text = "" Then
                        Me.customWeight = 0
                    Else
                        Me.customWeight = CInt(CType(Me.Controls("cboWeight"), ComboBox).Text)
                    End If
                    Me.Close()
                    Me.Dispose()
                Case "Close"
                    DialogResult = System.Windows.Forms.DialogResult.No
                    Me.Close()
                    Me.Dispose()
            End Select
        End With
    End Sub

    Private Sub dRPrice_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The window title comes from the XML before any controls are built.
        Me.Text = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Me.Font = BasConst.PD_FONT_POPUP
        Dim lbl1 As New Label
        Dim cmb1 As New ComboBox
        Dim itemDat As Xml.XmlNodeList
        Dim btn1 As Button

        'Type
        With lbl1
            ' Each row puts a label at x=10 and its combo 10 pixels to the right; rows are 30
            ' pixels apart (y 10 and 40).
            .Name = "lblType"
            .AutoSize = True
            .Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Label" + basXML.PF_XMLSTRING_INDEX("Type"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            .Location = New Point(10, 12)
        End With
        Me.Controls.Add(lbl1)

        ' Type items are added in XML order, and the index rules in Cmb_SelectedIndexChanged
        ' depend on that order.
        itemDat = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "ComboBoxList" + basXML.PF_XMLSTRING_INDEX("Type"), "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        With cmb1
            .Name = "cboType"
            .Location = New Point(lbl1.Right + 10, 10)
            ' DropDownList allows only list entries, so Text is either an item's text or empty.
            .DropDownStyle = ComboBoxStyle.DropDownList
            .BackColor = Color.White
            For cnt As Integer = 0 To itemDat.Count - 1
                .Items.Add(itemDat.Item(cnt).InnerText)
            Next
        End With
        Me.Controls.Add(cmb1)
        PS_COMBOITEMHEIGHT(cmb1)
        ' The handler is attached only after the items are added.
        AddHandler cmb1.SelectedIndexChanged, AddressOf Cmb_SelectedIndexChanged

        'Weight
        lbl1 = New Label
        With lbl1
            .Name = "lblWeight"
            .AutoSize = True
            .Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Label" + basXML.PF_XMLSTRING_INDEX("Weight"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            .Location = New Point(10, 42)
        End With
        Me.Controls.Add(lbl1)

        ' The weight box starts with the unfiltered list and stays disabled until a type of index
        ' 2 or higher is chosen.
        itemDat = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "ComboBoxList" + basXML.PF_XMLSTRING_INDEX("Weight"), "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        cmb1 = New ComboBox

        With cmb1
            .Name = "cboWeight"
            .Location = New Point(lbl1.Right + 10, 40)
            .DropDownStyle = ComboBoxStyle.DropDownList
            .BackColor = Color.White
            For cnt As Integer = 0 To itemDat.Count - 1
                .Items.Add(itemDat.Item(cnt).InnerText)
            Next
            .Enabled = False
        End With
        Me.Controls.Add(cmb1)
        AddHandler cmb1.SelectedIndexChanged, AddressOf Cmb_SelectedIndexChanged

        'Button
        btn1 = New Button
        ' One button is made for each Button/Item node; its Index attribute becomes both Name and
        ' Tag, which ctlButton_Click switches on.
        itemDat = basXML.PF_GETXMLNODELIST(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Button", "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim btnItem As Xml.XmlElement
        For cnt As Integer = 0 To itemDat.Count - 1
            btn1 = New Button
            With btn1
                .AutoSize = True
                ' Buttons sit 100 pixels apart starting at x=20, 20 pixels below the weight combo:
                ' the second one (cnt 1) is at x=120.
                .Location = New Point(20 + cnt * 100, cmb1.Bottom + 20)
                btnItem = CType(itemDat(cnt), Xml.XmlElement)
                .Name = btnItem.GetAttribute("Index")
                .Tag = .Name
                ' Only the Text and ToolTip child nodes are applied; Name, KeyCode and Item are
                ' matched but left unused.
                For no As Integer = 0 To itemDat(cnt).ChildNodes.Count - 1
                    Select Case itemDat(cnt).ChildNodes.Item(no).Name
                        Case "Name"
                        Case "Text"
                            .Text = itemDat(cnt).ChildNodes.Item(no).InnerText
                        Case "KeyCode"
                        Case "ToolTip"
                            Me.ToolTip1.SetToolTip(btn1, itemDat(cnt).ChildNodes.Item(no).InnerText)
                        Case "Item"
                    End Select
                Next
            End With
            Me.Controls.Add(btn1)
            AddHandler btn1.Click, AddressOf ctlButton_Click
        Next

        ' Width follows the weight combo's right edge and height follows the last button made,
        ' each with a 20-pixel margin.
        Me.ClientSize = New System.Drawing.Size(cmb1.Right + 20, btn1.Bottom + 20)

    End Sub
End Class
