' Routes named commands to handler routines on this card-layout form, and holds two of those
' handlers: reset-to-default and border width. The handlers share form state: the shapes in
' S_CONT, the PD_CARD_CONTROL records indexed by each shape's Tag, and PD_TARGETCOLOR, the border
' colour that marks a shape as selected. Handlers record their effects in the flags S_CHANGE and
' S_CHECK. Any error raised inside a handler reaches S_FUNCTION_RET's handler, which shows it in a
' message box.
Partial Public Class fSCset
    Inherits System.Windows.Forms.Form

    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        On Error GoTo ErrorHandler

        Select Case strRetSyori
            Case "FeildAdd"
                S_RET_FEILDADD()
            Case "LabelAdd"
                S_RET_LABELADD()
            Case "GridSet"
                S_RET_GRIDSET()
            Case "Save"
                S_RET_SAVE()
            Case "TabOrder"
                S_RET_TABORDER()
            Case "Close"
                ' Dispose follows Close so the form's resources are released as soon as the
                ' command runs.
                Me.Close()
                Me.Dispose()
            Case "Font"
                S_RET_FONT()
            Case "BackColor"
                S_RET_BACKCOLOR()
            Case "BorderColor"
                S_RET_BORDERCOLOR()
            Case "Delete"
                S_RET_DELETE()
            Case "AlignTop", "AlignBottom", "AlignUpDown", "AlignLeft", "AlignRight", "AlignLeftRight"
                S_RET_CONTROLALIGN(strRetSyori)
            Case "Text"
                S_RET_TEXT()
            Case "Location"
                S_RET_LOCATION()
            Case "Reference"
                S_RET_REFERENCE()
            Case "MultiLine"
                S_RET_MULTILINE()
            Case "Grid_Font"
                S_RET_GRIDFONT()
            Case "Grid_Release"
                S_RET_GRIDRELEASE()
            Case "BorderWidth"
                S_RET_BORDERWIDTH()
            Case "Default"
                S_RET_DEFAULT()
            Case Else
                ' Any other command containing "Reference" is a grid reference, with its index
                ' taken from character 14 onward; for example, a 14-character prefix followed by
                ' "3" passes 3.
                If strRetSyori.Contains("Reference") Then
                    Call S_RET_GRIDREFERENCE(CInt(strRetSyori.Substring(14)))
                End If
        End Select

        Exit Sub
ErrorHandler:
        ' Errors from every dispatched handler end up here, so a failing command only shows its
        ' message and returns.
        MsgBox(Err.Description)
    End Sub

    Private Sub S_RET_DEFAULT()
        Dim intRetDialogBox As Integer

        intRetDialogBox = basXML.PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
                                              "Function", "Item" & basXML.PF_XMLSTRING_INDEX("Default"),
                                              "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run"))
        ' Choosing No in the confirmation dialog leaves both the data and the form unchanged.
        If MsgBoxResult.No = intRetDialogBox Then
            Exit Sub
        End If

        ' S_CHECK is raised before the delete and close, so it is already set when the form is
        ' closed.
        S_CHECK = True

        'DataClear
        PD_SQLWork = "Delete * From SMCARDFORM"
        ' Removes every row of SMCARDFORM, then closes the form.
        Call basOledb.PF_EXECUTENONQUERY(PD_SQLWork)
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub S_RET_BORDERWIDTH()

        Dim sBorderWidth As Single = 0
        Dim ufPP_BorderWidth As dSCBorderWidth
        Dim objShp As PowerPacks.Shape
        Dim objRecShp As PowerPacks.RectangleShape

        ' Pre-fills the dialog. The first highlighted rectangle with a nonzero stored width sets
        ' the value, and a second such rectangle resets it to 0. As a result, a width is shown
        ' only when the highlighted rectangles do not disagree.
        For Each objShp In S_CONT.Shapes
            If TypeOf objShp Is PowerPacks.RectangleShape Then
                objRecShp = objShp
                If objRecShp.BorderColor = PD_TARGETCOLOR Then
                    If sBorderWidth = 0 Then
                        sBorderWidth = PD_CARD_CONTROL(CInt(objRecShp.Tag.ToString)).sBORDERWIDTH
                    Else
                        sBorderWidth = 0
                        Exit For
                    End If

                End If
                objRecShp = Nothing
            Else
            End If
        Next
        ufPP_BorderWidth = New dSCBorderWidth
        ufPP_BorderWidth.customWidth = sBorderWidth

        If ufPP_BorderWidth.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim sBDREX As Integer = 0
            Dim intTag As Integer = 0

            For Each objShp In S_CONT.Shapes
                If TypeOf objShp Is PowerPacks.RectangleShape Then
                    objRecShp = objShp
                    If objRecShp.BorderColor = PD_TARGETCOLOR Then
                        intTag = CInt(objRecShp.Tag.ToString)
                        PD_CARD_CONTROL(intTag).sBORDERWIDTH = ufPP_BorderWidth.customWidth
                        sBDREX = objRecShp.BorderWidth
                        ' Stored widths are in millimetres, so dividing by PD_PIXELSMM_X gives
                        ' pixels.
                        objRecShp.BorderWidth = CInt(ufPP_BorderWidth.customWidth / PD_PIXELSMM_X)
                        sBDREX = sBDREX - objRecShp.BorderWidth
                        ' Keeps the outline centred as the border changes. For example, going from
                        ' a 3 px to a 1 px border gives a delta of 2. The size shrinks by 2 and
                        ' CInt(1.0) moves the shape right and down by 1, while a thicker border
                        ' gives a negative delta and grows the shape.
                        objRecShp.Size = New Drawing.Size(objRecShp.Width - sBDREX, objRecShp.Height - sBDREX)
                        sBDREX = CInt(sBDREX * 0.5)
                        objRecShp.Location = New Drawing.Point(objRecShp.Left + sBDREX, objRecShp.Top + sBDREX)
                        ' Writes the adjusted pixel geometry back to the record in millimetres.
                        PD_CARD_CONTROL(intTag).sCTLWIDTH = objRecShp.Width * PD_PIXELSMM_X
                        PD_CARD_CONTROL(intTag).sCTLHEIGHT = objRecShp.Height * PD_PIXELSMM_Y
                        PD_CARD_CONTROL(intTag).sCTLLEFT = objRecShp.Left * PD_PIXELSMM_X
                        PD_CARD_CONTROL(intTag).sCTLTOP = objRecShp.Top * PD_PIXELSMM_Y
                    End If
                    objRecShp = Nothing
                Else
                End If
            Next
            S_CHANGE = True
        End If
        ' The dialog is disposed whether it returned OK or was cancelled.
        ufPP_BorderWidth.Dispose()
    End Sub

End Class
