' Edits the items of the card layout: it sets multi-line digit and line counts, adds a field or a
' text label, and deletes items. A shape in S_CONT counts as selected when its BorderColor equals
' PD_TARGETCOLOR. Each shape's Tag holds its index into PD_CARD_CONTROL, which stores that item's
' settings. The multi-line and delete paths also resize or dispose the matching "Move"-prefixed
' control in S_PICT. Every path except the field dialog then calls S_RET_PICPRINT, and each path
' sets S_CHANGE.
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class fSCset
    Inherits System.Windows.Forms.Form

    '項目エリア複数行設定処理
    Private Sub S_RET_MULTILINE()
        Dim dcML As New dSCMultiLine
        ' A value of -1 means the selected items disagree or nothing is selected, and the dialog
        ' receives it as such. The blf flags let only the first selected item seed each value.
        Dim intMLDigit As Integer = -1
        Dim intMLLine As Integer = -1
        Dim blfDigit As Boolean = False
        Dim blfLine As Boolean = False
        Dim intFOR As Integer = 0

        For Each tsN As Shape In S_CONT.Shapes
            '枠外（ラインや中央コントロール枠）は除外
            If TypeOf tsN Is RectangleShape Then
                Dim itmShp As RectangleShape = CType(tsN, RectangleShape)
                If itmShp.BorderColor = PD_TARGETCOLOR Then

                    ' The Tag is read as a string and converted to get the item's index into
                    ' PD_CARD_CONTROL.
                    intFOR = CType(itmShp.Tag.ToString, Integer)

                    If intMLDigit = -1 Then
                        If blfDigit = False Then

                            intMLDigit = PD_CARD_CONTROL(intFOR).sMULTILINEDIGIT

                            '開始時一度だけ処理
                            blfDigit = True
                        End If
                    Else
                        If intMLDigit = PD_CARD_CONTROL(intFOR).sMULTILINEDIGIT Then
                            '文字数が一緒なら何もしない
                        Else
                            ' A mismatch sets -1 for good, because blfDigit is already True and
                            ' later items cannot seed again. Digits 10, 10 stay 10, while 10, 12,
                            ' 10 end as -1.
                            intMLDigit = -1
                        End If
                    End If

                    If intMLLine = -1 Then
                        If blfLine = False Then

                            intMLLine = PD_CARD_CONTROL(intFOR).sMULTILINELINE

                            '開始時一度だけ処理
                            blfLine = True
                        End If
                    Else
                        If intMLLine = PD_CARD_CONTROL(intFOR).sMULTILINELINE Then
                            '行数が一緒なら何もしない
                        Else
                            ' Line counts follow the same rule: 2, 2 give 2, and 2, 3, 2 give -1.
                            intMLLine = -1
                        End If
                    End If

                End If
            End If
        Next

        'ダイヤログに選択された値を渡す
        dcML.intMultiDigit = intMLDigit
        ' Both values are set before ShowDialog so the dialog can show what the selection shares.
        dcML.intMultiLines = intMLLine

        '初期設定値判定（初期設定を使用とした場合）
        If DialogResult.OK = dcML.ShowDialog(Me) Then

            ' Every selected item gets the dialog's digit and line counts, whatever it held
            ' before.
            For Each tsN As Shape In S_CONT.Shapes
                '枠外（ラインや中央コントロール枠）は除外
                If TypeOf tsN Is RectangleShape Then
                    Dim itmShp As RectangleShape = CType(tsN, RectangleShape)
                    If itmShp.BorderColor = PD_TARGETCOLOR Then

                        intFOR = CType(itmShp.Tag.ToString, Integer)

                        intMLDigit = dcML.intMultiDigit
                        intMLLine = dcML.intMultiLines

                        PD_CARD_CONTROL(intFOR).sMULTILINEDIGIT = intMLDigit
                        PD_CARD_CONTROL(intFOR).sMULTILINELINE = intMLLine

                        'サイズ設定
                        '印字領域一覧
                        itmShp.Size = PF_FORM_STRINGSIZE(Me, PD_CARD_CONTROL(intFOR).sFONT, intMLDigit, Nothing)
                        ' PF_FORM_STRINGSIZE sizes one line of intMLDigit characters in the item's
                        ' font, so multiplying by the line count gives the whole block. For
                        ' example, a 12-pixel line with 3 lines gives a height of 36.
                        itmShp.Height = itmShp.Height * intMLLine

                        ' Stored sizes are the new pixel sizes scaled by the PD_PIXELSMM factors,
                        ' which keeps PD_CARD_CONTROL in step with the shape.
                        PD_CARD_CONTROL(intFOR).sCTLHEIGHT = itmShp.Height * PD_PIXELSMM_Y
                        PD_CARD_CONTROL(intFOR).sCTLWIDTH = itmShp.Width * PD_PIXELSMM_X

                        '各コントロール移動が必要なら移動
                        S_PICT.Controls("Move" & itmShp.Name).Width = itmShp.Width - 2
                        ' The "Move"-prefixed control in S_PICT is kept 2 pixels narrower and
                        ' shorter than its shape.
                        S_PICT.Controls("Move" & itmShp.Name).Height = itmShp.Height - 2

                    End If
                End If
            Next

            '印字証再設定
            Call S_RET_PICPRINT()

            ' S_CHANGE is set only when the dialog returned OK.
            S_CHANGE = True

        End If
    End Sub

    '項目追加処理
    Private Sub S_RET_FEILDADD()
        ' The field-add dialog receives this form and S_CONT so it can work on the shapes itself.
        Dim dcFA As New dSFieldAdd
        dcFA.Custom_FORM = Me
        dcFA.Custom_CONT = S_CONT
        dcFA.ShowDialog(Me)

        ' The change flag is set whatever the dialog returned.
        S_CHANGE = True

    End Sub

    '文字設定関数
    Private Sub S_RET_LABELADD()
        Dim intPlace As Integer = 0
        Dim intTOP As Integer = 0
        ' intLEFT starts at MaxValue so the first selected shape's Left replaces it.
        Dim intLEFT As Integer = Integer.MaxValue

        Dim dcLBL As New dSLabel
        dcLBL.Owner = Me

        If DialogResult.OK = dcLBL.ShowDialog() Then

            '新規項目を空いている配列番号に設定する
            For Each tsN As Shape In S_CONT.Shapes
                If TypeOf tsN Is RectangleShape Then
                    Dim itmShp As RectangleShape = CType(tsN, RectangleShape)
                    If intPlace < CInt(itmShp.Tag) Then intPlace = CInt(itmShp.Tag)
                End If
            Next
            ' The new index is one past the highest Tag of any rectangle, selected or not. Tags 1,
            ' 3 and 7 give 8.
            intPlace = intPlace + 1

            '最下部左下を探す
            For Each tsN As Shape In S_CONT.Shapes
                If TypeOf tsN Is RectangleShape Then
                    Dim itmShp As RectangleShape = CType(tsN, RectangleShape)
                    If itmShp.BorderColor = PD_TARGETCOLOR Then
                        ' The bottom-most edge and leftmost left of the selection decide where the
                        ' new label goes.
                        If intTOP < itmShp.Bottom Then intTOP = itmShp.Bottom
                        If intLEFT > itmShp.Left Then intLEFT = itmShp.Left
                    End If
                End If
            Next

            Dim tsCTL As New RectangleShape

            With tsCTL
                ' This name is replaced below, so the shape ends up named "PANELLBL" plus the
                ' index.
                .Name = "CTL" & intPlace
                .BackColor = SystemColors.Control
                .BackStyle = BackStyle.Transparent
                .BorderStyle = Drawing.Drawing2D.DashStyle.Solid
                .BorderColor = Color.Transparent
                .SelectionColor = Color.Transparent
                .BorderWidth = 1
                ' The size comes from the dialog's text measured in the form's Font, the same font
                ' stored as sFONT.
                .Size = PF_FORM_STRINGSIZE(Me, Font, 1, dcLBL.strLabelText)

                '追加時に使用に変更
                With PD_CARD_CONTROL(intPlace)
                    ' The new index is marked used and given fixed defaults: type 0, data number
                    ' 0, maximum digits 6, black text on the shape's background colour, and
                    ' alignment 0.
                    .sUSE = True

                    .sTYPE = 0
                    .sDATANO = 0

                    .sMAXDIGIT = 6

                    '内容
                    .sFONT = Font
                    .sFORECOLOR = Color.Black
                    .sBACKCOLOR = tsCTL.BackColor
                    .sTEXT = dcLBL.strLabelText
                    .sALIGN = 0
                End With

                .Name = "PANELLBL" & intPlace
                ' intTOP stays 0 when nothing is selected, so the label goes to the top right with
                ' its right edge 18 pixels in from the client width. Otherwise it sits just under
                ' the selection at its leftmost edge.
                If intTOP = 0 Then
                    .Location = New Point(ClientSize.Width - tsCTL.Width - 18, intTOP)
                Else
                    .Location = New Point(intLEFT, intTOP)
                End If

                ' The Tag carries the index so the multi-line and delete paths can find this
                ' entry.
                .Tag = intPlace
                PD_CARD_CONTROL(intPlace).sCONTROLNAME = .Name

                ' Position and size are stored scaled by the PD_PIXELSMM factors, like the
                ' multi-line sizes.
                PD_CARD_CONTROL(intPlace).sCTLTOP = .Top * PD_PIXELSMM_Y
                PD_CARD_CONTROL(intPlace).sCTLLEFT = .Left * PD_PIXELSMM_X

                PD_CARD_CONTROL(intPlace).sCTLHEIGHT = .Height * PD_PIXELSMM_Y
                PD_CARD_CONTROL(intPlace).sCTLWIDTH = .Width * PD_PIXELSMM_X

                PD_CARD_CONTROL(intPlace).sBORDERCOLOR = .BorderColor
                PD_CARD_CONTROL(intPlace).sBORDERWIDTH = .BorderWidth

            End With

            ' Setting Parent puts the shape into S_CONT. The handler gives it the same mouse-down
            ' handling as the other items.
            tsCTL.Parent = S_CONT
            AddHandler tsCTL.MouseDown, AddressOf itmShp_MouseDown

            '印字証再設定
            Call S_RET_PICPRINT()

            S_CHANGE = True

        End If

    End Sub

    Private Sub S_RET_DELETE()
        ' Nothing is deleted when the user answers No to the confirmation.
        If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                      "DspMessage", Name, "PopMenu",
                      "Item" & PF_XMLSTRING_INDEX("Delete"),
                      "MsgBox" & PF_XMLSTRING_INDEX("Run"),
                      Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

        '選択数を取得
        Dim intFOR As Integer = 0
        ' The selection is counted first so the name array has an exact size. With no selection,
        ' intFOR - 1 is -1, which gives an empty array, so the delete loop does nothing.
        For Each tsN As Shape In S_CONT.Shapes
            If TypeOf tsN Is RectangleShape Then
                Dim itmShp As RectangleShape = CType(tsN, RectangleShape)
                If itmShp.BorderColor = PD_TARGETCOLOR Then intFOR = intFOR + 1
            End If
        Next

        Dim strName(intFOR - 1) As String
        intFOR = 0

        ' Names are collected before any shape is disposed. Each later search leaves its Shapes
        ' loop right after a disposal.
        For Each tsN As Shape In S_CONT.Shapes
            If TypeOf tsN Is RectangleShape Then
                Dim itmShp As RectangleShape = CType(tsN, RectangleShape)
                If itmShp.BorderColor = PD_TARGETCOLOR Then
                    strName(intFOR) = itmShp.Name
                    intFOR = intFOR + 1
                End If
            End If
        Next

        Dim intCTLPLACE As Integer = 0
        '選択分すべてを削除
        For intCNT As Integer = 0 To strName.Length - 1
            '対象コントロールを探す

            For Each tsN As Shape In S_CONT.Shapes
                If TypeOf tsN Is RectangleShape Then
                    Dim itmShp As RectangleShape = CType(tsN, RectangleShape)
                    If itmShp.Name = strName(intCNT) Then

                        intCTLPLACE = CType(itmShp.Tag.ToString, Integer)

                        ' Deleting a type 11 item re-enables the GridSet menu in FMMain. This
                        ' check runs before the required-item check below.
                        If PD_CARD_CONTROL(intCTLPLACE).sTYPE = 11 Then
                            FMMain.FncMenu.Items("GridSet").Enabled = True
                        End If

                        '必須関数？
                        Select Case PD_CARD_CONTROL(intCTLPLACE).sDATANO
                            ' Type 1 items with data number 0 or 501 are refused. The message is
                            ' shown, and Exit For ends only this name's search, so the item stays
                            ' and the next selected name is processed.
                            Case 0, 501
                                If PD_CARD_CONTROL(intCTLPLACE).sTYPE = 1 Then

                                    '削除不可
                                    Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML,
                                                "DspMessage", Name, "PopMenu",
                                                "Item" & PF_XMLSTRING_INDEX("Delete"),
                                                "MsgBox" & PF_XMLSTRING_INDEX("Need"),
                                                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                                    Exit For
                                End If
                        End Select

                        '使用不可に設定
                        PD_CARD_CONTROL(intCTLPLACE).sUSE = False
                        '再作成時一部データは維持される

                        '移動用コントロールを削除する場合があるため
                        Try
                            ' Any exception while finding or disposing the Move picture box is
                            ' swallowed, so the shape is still disposed afterwards.
                            For Each itmCTL As Control In S_PICT.Controls
                                If TypeOf itmCTL Is PictureBox Then
                                    Dim itmBOX As PictureBox = CType(itmCTL, PictureBox)
                                    If itmBOX.Name = "Move" & strName(intCNT) Then
                                        itmBOX.Dispose()
                                        Exit For
                                    End If
                                End If
                            Next
                        Catch ex As Exception
                        End Try

                        ' After the shape is disposed, Exit For leaves the Shapes enumeration.
                        itmShp.Dispose()

                        Exit For
                    End If
                End If
            Next

        Next

        ' The flag is set even when every selected item was refused.
        S_CHANGE = True

        '印字証再設定
        Call S_RET_PICPRINT()

        ' Both the picture area and the form are repainted so the removed items disappear.
        S_PICT.Refresh()
        Refresh()

    End Sub
End Class
