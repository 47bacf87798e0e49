' Builds a default card layout from the rows of PD_DATATABLE_MASKBAS: a 登録番号 field pair at the
' top, one input box and one label per mask row, and a 作業連番 pair at the bottom. Each field is kept
' three ways at once: as an entry in the global PD_CARD_CONTROL array, as a transparent
' RectangleShape parented to S_CONT, and as fill and text painted onto a new bitmap shown in
' S_PICT. Each shape's name ("CTL" plus the index) and its Tag (the index) tie it to its array
' entry. PD_CONTROLCOUNT is the shared write cursor into that array and ends as the number of
' entries written.
Imports Microsoft.VisualBasic.PowerPacks
Imports VB = Microsoft.VisualBasic

Partial Public Class fSCset
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when the mask table has no rows, after showing a message; otherwise it
    ''' lays out every field and returns True. Because of On Error Resume Next, a statement that
    ''' raises an error is skipped and the layout carries on, so a True result is reached even if
    ''' some assignment failed.
    ''' </summary>
    Private Function F_FORMDEFAULT_EDIT() As Boolean

        'マスクBASテーブルからデータ取得

        On Error Resume Next

        F_FORMDEFAULT_EDIT = True

        '帳票定義名称保持クリア
        PD_SYSTEM_SETTING.sYbCdCk = Nothing

        ' Restarting the cursor at 0 makes the first 登録番号 pair occupy indexes 0 and 1, so every
        ' later index follows from the row order alone.
        PD_CONTROLCOUNT = 0
        Dim WriteIndex As Integer = 0
        Dim DtMax As New DataTable
        Dim WKstr As String = Nothing
        Dim GH_TYPE As Integer = 0
        Dim GH_UNIT As Integer = 0
        Dim ROW_NO As Integer = 0
        Dim GH_MAX_DIGIT As Integer = 0
        ' PITCH_Y is the top of the current row, starting 10 px down; each row adds GH_UNIT + 2,
        ' so with TEXTHEIGHT 18 the rows start at 10, 30, 50 and so on.
        Dim PITCH_Y As Integer = 10
        Dim NEXT_POSITION As Integer = 0
        Dim MX As Integer = 0

        'オブジェクト定義
        Dim tdvSHAPE As RectangleShape
        Dim G As Graphics
        Dim MySTF As StringFormat
        Dim rectf As RectangleF
        Dim jobSolidBrush As SolidBrush
        Dim objSize As Size
        Dim TEXTHEIGHT As Integer
        Dim TEXTWIDTH As Integer

        With S_PICT
            ' A new bitmap the size of S_PICT replaces any earlier preview; G draws into it and is
            ' disposed on both exits, including the empty-table exit below.
            .Image = New Bitmap(.Width, .Height)
            G = Graphics.FromImage(.Image)
        End With

        MySTF = New StringFormat()
        rectf = New RectangleF

        '各文字の描画位置を設定する 
        MySTF.Alignment = StringAlignment.Near
        ' Far line alignment puts each caption against the bottom edge of its rectangle, and Near
        ' starts it at the left edge.
        MySTF.LineAlignment = StringAlignment.Far

        ' NoWrap and NoClip keep every caption on one line and let text longer than its box run
        ' past the edge instead of being cut off.
        MySTF.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip

        DtMax = PD_DATATABLE_MASKBAS

        ' With no mask rows, the function leaves before the ReDim, so PD_CARD_CONTROL keeps its
        ' earlier entries, but PD_CONTROLCOUNT is already 0 and S_PICT already shows a blank
        ' bitmap.
        If DtMax.Rows.Count = 0 Then
            MsgBox("現在選択されているデータにマスクテーブルが存在しません。" & vbCrLf &
                       "他のデータを選択するか、項目設定をしてください")
            F_FORMDEFAULT_EDIT = False
            G.Dispose()
            Exit Function
        End If

        'グローバルコントロール定義
        ReDim PD_CARD_CONTROL(999)


        ' The ReDim just above discards all earlier entries and gives 1000 slots (0 to 999); the
        ' layout fills 2N + 4 of them for N mask rows, so up to 498 rows fit.
        With PD_SYSTEM_SETTING

            '規定フォント(SYSTEM FONT)取得

            Me.Font = PD_FONT_CARD
            ' The check string is measured in the card font; TEXTHEIGHT adds 2 px of padding, and
            ' TEXTWIDTH is the average character width, rounded to Integer on assignment. Example:
            ' a 15-character string measuring 120 by 16 gives TEXTWIDTH 8 and TEXTHEIGHT 18.
            objSize = PF_FORMCONTROLSIZE(Font, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing)
            TEXTHEIGHT = objSize.Height + 2
            TEXTWIDTH = objSize.Width / CN_CONTROLSIZE_CHECKSTRING.Length

            ' Labels sit at x = 9 and are 16 characters wide, so starting inputs at 10 + 17
            ' characters leaves about one character of gap. With TEXTWIDTH 8, labels end at 137
            ' and inputs start at 146.
            NEXT_POSITION = (10 + TEXTWIDTH * 17)

            GH_UNIT = TEXTHEIGHT

            tdvSHAPE = New RectangleShape

            With tdvSHAPE
                .Name = "CTL" & PD_CONTROLCOUNT
                .BackColor = Color.White
                .BackStyle = BackStyle.Transparent
                .BorderColor = Color.Transparent
                .BorderWidth = 1
                .BorderStyle = Drawing2D.DashStyle.Solid
                .SelectionColor = Color.Transparent
                .Location = New Point(NEXT_POSITION, PITCH_Y)
                .Size = New Size(TEXTWIDTH * 10, TEXTHEIGHT)
                ' GH_UNIT takes the box height and sets the vertical step between rows.
                GH_UNIT = .Height
                .Tag = PD_CONTROLCOUNT

                PD_CARD_CONTROL(PD_CONTROLCOUNT).sUSE = True
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 1
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sDATANO = 0
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sMAXDIGIT = 8
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sGRIDFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sREFERENCEFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR = Color.Black
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR = Color.White
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTEXT = "登録番号"
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sALIGN = 1     '文字寄せ（１：右詰８：中寄せ２：左詰め）
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCONTROLNAME = .Name
                ' The stored geometry is the shape's pixel position and size multiplied by the
                ' PD_PIXELSMM factors; it is read only after Location and Size are set, so moving
                ' these lines above those assignments would record zeros.
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLTOP = .Top * PD_PIXELSMM_Y
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLLEFT = .Left * PD_PIXELSMM_X
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLHEIGHT = .Height * PD_PIXELSMM_Y
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLWIDTH = .Width * PD_PIXELSMM_X
                ' The stored border colour is black even though the shape's own border is
                ' transparent; the preview outline below is drawn from this stored colour.
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERCOLOR = Color.Black
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERWIDTH = .BorderWidth * PD_PIXELSMM_X
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTABINDEX = 0


                rectf = New RectangleF(.Left, .Top, .Width, .Height)
                MX = MX + 1
            End With


            ' The first box alone gets a fill, a 1 px outline and its caption on the preview.
            G.FillRectangle(New SolidBrush(PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR), rectf)
            G.DrawRectangle(New Pen(PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERCOLOR, 1), rectf.X, rectf.Y, rectf.Width, rectf.Height)

            jobSolidBrush = New SolidBrush(PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR)
            G.DrawString("登録番号", PD_FONT_CARD, jobSolidBrush, rectf, MySTF)
            tdvSHAPE.Parent = S_CONT
            PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1


            '値No

            tdvSHAPE = New RectangleShape

            With tdvSHAPE
                .Name = "CTL" & PD_CONTROLCOUNT

                .BackColor = System.Drawing.SystemColors.Control ' 0 SystemColors.Control
                .BackStyle = BackStyle.Transparent
                .BorderColor = Color.Transparent
                .BorderWidth = 1
                .BorderStyle = Drawing2D.DashStyle.Solid
                .SelectionColor = Color.Transparent
                ' A label entry has sTYPE 0, sits at x = 9 and carries the same sDATANO as the
                ' input box beside it, which is what pairs the two.
                .Size = New Size(TEXTWIDTH * 16, TEXTHEIGHT)
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sUSE = True
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 0
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sDATANO = 0
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sMAXDIGIT = 6
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sGRIDFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sREFERENCEFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR = Color.Black
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR = System.Drawing.SystemColors.Control
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTEXT = "登録番号"
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sALIGN = 0     '文字寄せ（１：右詰８：中寄せ２：左詰め）
                .Location = New Point(9, PITCH_Y)
                .Tag = PD_CONTROLCOUNT
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCONTROLNAME = .Name
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLTOP = .Top * PD_PIXELSMM_Y
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLLEFT = .Left * PD_PIXELSMM_X
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLHEIGHT = .Height * PD_PIXELSMM_Y
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLWIDTH = .Width * PD_PIXELSMM_X
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERCOLOR = .BorderColor
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERWIDTH = .BorderWidth * PD_PIXELSMM_X

                rectf = New RectangleF(.Left, .Top, .Width, .Height)
            End With
            jobSolidBrush = New SolidBrush(PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR)
            ' Labels are painted as text only, with no fill or outline.
            G.DrawString("登録番号", PD_FONT_CARD, jobSolidBrush, rectf, MySTF)
            tdvSHAPE.Parent = S_CONT
            PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1

            ' Moves down one row: GH_UNIT is TEXTHEIGHT, so 18 plus the 2 px gap gives 20.
            PITCH_Y = PITCH_Y + GH_UNIT + 2

            ' Each mask row writes two entries: its input box at index 2 + 2r and its label at 3 +
            ' 2r, for row r.
            For ROW_NO = 0 To DtMax.Rows.Count - 1

                WKstr = DtMax.Rows(ROW_NO).Item("F_Setting").ToString
                ' In VB, comparing a string with Nothing treats Nothing as an empty string, so an
                ' empty F_Setting, including a DBNull one whose ToString is empty, falls through
                ' to the F_Type branch.
                If WKstr <> Nothing Then
                    ' PadRight(2) keeps Substring from throwing on a one-character setting. The
                    ' first two characters choose sTYPE 2, 6, 7 or 8; otherwise 印刷ＰＦ anywhere in
                    ' the text gives 3, and anything else gives 1.
                    Select Case WKstr.PadRight(2).Substring(0, 2)
                        Case "選択"
                            '選択データ
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 2
                        Case "参照"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 6
                        Case "外参"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 7
                        Case "荷参"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 8
                        Case Else
                            If WKstr.IndexOf("印刷ＰＦ") > -1 Then
                                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 3
                            Else
                                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 1
                            End If
                    End Select
                Else
                    ' F_Type is consulted only when there is no setting: memo-image names give 5,
                    ' チェック gives 4, and the rest give 1.
                    WKstr = DtMax.Rows(ROW_NO).Item("F_Type").ToString
                    Select Case WKstr
                        Case "メモ画像", "ﾒﾓ画像"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 5
                        Case "チェック"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 4
                        Case Else
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 1
                    End Select
                End If

                PD_CARD_CONTROL(PD_CONTROLCOUNT).sUSE = True
                ' The F_No text is converted implicitly to Integer. WriteIndex becomes the input's
                ' sDATANO and sTABINDEX and the label's sDATANO. Under On Error Resume Next, a
                ' non-numeric F_No leaves WriteIndex at the previous row's value.
                WriteIndex = PD_DATATABLE_MASKBAS.Rows(ROW_NO).Item("F_No").ToString
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sDATANO = WriteIndex
                ' F_Leng is converted implicitly to a number and drives the box width below.
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sMAXDIGIT = DtMax.Rows(ROW_NO).Item("F_Leng").ToString '入力可能文字数取得
                tdvSHAPE = New RectangleShape

                With tdvSHAPE
                    .Name = "CTL" & PD_CONTROLCOUNT

                    .BackColor = Color.White
                    .BackStyle = BackStyle.Transparent
                    .BorderColor = Color.Black
                    .BorderWidth = 1
                    .BorderStyle = Drawing2D.DashStyle.Solid
                    .SelectionColor = Color.Transparent

                    ' Width depends on type. Example with sMAXDIGIT 10 and TEXTWIDTH 8: types 1,
                    ' 6, 7 and 8 get 96 px; type 4 gets 16 px whatever the length; types 2, 3 and
                    ' 5 get 112 px.
                    Select Case PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE
                        Case 1, 6, 7, 8
                            .Size = New Size(TEXTWIDTH * (PD_CARD_CONTROL(PD_CONTROLCOUNT).sMAXDIGIT + 2), TEXTHEIGHT)
                        Case 4
                            .Size = New Size(TEXTWIDTH * 2, TEXTHEIGHT)
                        Case Else
                            .Size = New Size(TEXTWIDTH * (PD_CARD_CONTROL(PD_CONTROLCOUNT).sMAXDIGIT + 4), TEXTHEIGHT)
                    End Select
                    ' Alignment comes from F_Type alone, independent of the sTYPE chosen above.
                    Select Case PD_DATATABLE_MASKBAS.Rows(ROW_NO).Item("F_Type").ToString
                        Case "数値"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sALIGN = 1
                        Case "日付"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sALIGN = 2
                        Case Else
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sALIGN = 0
                    End Select

                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT = PD_FONT_CARD
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sGRIDFONT = PD_FONT_CARD
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sREFERENCEFONT = PD_FONT_CARD
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR = Color.Black
                    ' The background colour is copied from the shape, so the stored colour and the
                    ' preview fill are white.
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR = .BackColor
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sTEXT = PD_DATATABLE_MASKBAS.Rows(ROW_NO).Item("F_Name").ToString
                    GH_UNIT = .Height

                    .Location = New Point(NEXT_POSITION, PITCH_Y)

                    .Tag = PD_CONTROLCOUNT
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCONTROLNAME = .Name
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLTOP = .Top * PD_PIXELSMM_Y
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLLEFT = .Left * PD_PIXELSMM_X
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLHEIGHT = .Height * PD_PIXELSMM_Y
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLWIDTH = .Width * PD_PIXELSMM_X
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERCOLOR = .BorderColor
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERWIDTH = .BorderWidth * PD_PIXELSMM_X
                    ' The tab index equals F_No, so tab order follows the mask numbering rather
                    ' than the row order of the table.
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sTABINDEX = WriteIndex

                    MX = MX + 1
                    rectf = New RectangleF(.Left, .Top, .Width, .Height)
                    .Parent = S_CONT
                End With
                ' Input boxes get a white fill and the field name as caption on the preview; each
                ' brush is disposed as soon as it has been used.
                jobSolidBrush = New SolidBrush(PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR)
                G.FillRectangle(jobSolidBrush, rectf)
                jobSolidBrush.Dispose()
                jobSolidBrush = New SolidBrush(PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR)
                G.DrawString(PD_CARD_CONTROL(PD_CONTROLCOUNT).sTEXT, PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT, jobSolidBrush, rectf, MySTF)
                jobSolidBrush.Dispose()

                ' The cursor advances before the label is built, so the label gets the next odd
                ' index.
                PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1

                tdvSHAPE = New RectangleShape

                With tdvSHAPE
                    .Name = "CTL" & PD_CONTROLCOUNT

                    .BackColor = System.Drawing.SystemColors.Control ' 0 SystemColors.Control
                    .BackStyle = BackStyle.Transparent
                    .BorderStyle = Drawing2D.DashStyle.Solid
                    .BorderColor = Color.Transparent
                    .SelectionColor = Color.Transparent
                    .Size = New Size(TEXTWIDTH * 16, TEXTHEIGHT)
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sUSE = True
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 0
                    ' The label reuses this row's WriteIndex, pairing it with the input just
                    ' written.
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sDATANO = WriteIndex
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT = PD_FONT_CARD
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sGRIDFONT = PD_FONT_CARD
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sREFERENCEFONT = PD_FONT_CARD
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR = Color.Black
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR = .BackColor
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sTEXT = PD_DATATABLE_MASKBAS.Rows(ROW_NO).Item("F_Name").ToString
                    .Location = New Point(9, PITCH_Y)
                    .Tag = PD_CONTROLCOUNT
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCONTROLNAME = .Name
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLTOP = .Top * PD_PIXELSMM_Y
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLLEFT = .Left * PD_PIXELSMM_X
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLHEIGHT = .Height * PD_PIXELSMM_Y
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLWIDTH = .Width * PD_PIXELSMM_X
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERCOLOR = .BorderColor
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERWIDTH = .BorderWidth * PD_PIXELSMM_X

                    rectf = New RectangleF(.Left, .Top, .Width, .Height)
                    .Parent = S_CONT
                End With

                jobSolidBrush = New SolidBrush(PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR)
                G.DrawString(PD_CARD_CONTROL(PD_CONTROLCOUNT).sTEXT, PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT, jobSolidBrush, rectf, MySTF)
                jobSolidBrush.Dispose()
                PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1

                ' Row step again: GH_UNIT + 2 below the top of this row.
                PITCH_Y = PITCH_Y + GH_UNIT + 2

            Next ROW_NO

            ROW_NO = ROW_NO + 1

            ' The trailing 作業連番 pair uses the fixed number 501 instead of a mask F_No. Its tab
            ' index of 501 puts it after any mask field numbered below 501.
            tdvSHAPE = New RectangleShape

            With tdvSHAPE
                .Name = "CTL" & PD_CONTROLCOUNT

                .BackColor = Color.White
                .BackStyle = BackStyle.Transparent
                .BorderStyle = Drawing2D.DashStyle.Solid
                .BorderColor = Color.Black
                .SelectionColor = Color.Transparent
                .Size = New Size(TEXTWIDTH * 10, TEXTHEIGHT)
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sUSE = True
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 1
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sDATANO = 501
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sGRIDFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sREFERENCEFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR = Color.Black
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR = .BackColor
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTEXT = "作業連番"
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sALIGN = 1     '文字寄せ（１：右詰８：中寄せ２：左詰め）
                GH_UNIT = .Height
                .Location = New Point(NEXT_POSITION, PITCH_Y)
                .Tag = PD_CONTROLCOUNT
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCONTROLNAME = .Name
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLTOP = .Top * PD_PIXELSMM_Y
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLLEFT = .Left * PD_PIXELSMM_X
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLHEIGHT = .Height * PD_PIXELSMM_Y
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLWIDTH = .Width * PD_PIXELSMM_X
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERCOLOR = .BorderColor
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERWIDTH = .BorderWidth * PD_PIXELSMM_X
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTABINDEX = 501
                MX = MX + 1

                rectf = New RectangleF(.Left, .Top, .Width, .Height)
                .Parent = S_CONT
            End With
            ' This box gets a fill and caption on the preview but, unlike the first box, no
            ' outline.
            G.FillRectangle(New SolidBrush(PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR), rectf)
            jobSolidBrush = New SolidBrush(PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR)
            G.DrawString("作業連番", PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT, jobSolidBrush, rectf, MySTF)
            PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1


            tdvSHAPE = New RectangleShape

            With tdvSHAPE
                .Name = "CTL" & PD_CONTROLCOUNT

                .BorderStyle = Drawing2D.DashStyle.Solid
                .BorderColor = Color.Transparent
                .BorderWidth = 1
                .BackColor = System.Drawing.SystemColors.Control ' 0 SystemColors.Control
                .BackStyle = BackStyle.Transparent
                .SelectionColor = Color.Transparent
                .Size = New Size(TEXTWIDTH * 16, TEXTHEIGHT)
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sUSE = True
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 0
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sDATANO = 501
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sGRIDFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sREFERENCEFONT = PD_FONT_CARD
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR = Color.Black
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR = .BackColor
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTEXT = "作業連番"
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sALIGN = 0     '文字寄せ（１：右詰８：中寄せ２：左詰め）
                .Location = New Point(9, PITCH_Y)
                .Tag = PD_CONTROLCOUNT
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCONTROLNAME = .Name
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLTOP = .Top * PD_PIXELSMM_Y
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLLEFT = .Left * PD_PIXELSMM_X
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLHEIGHT = .Height * PD_PIXELSMM_Y
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLWIDTH = .Width * PD_PIXELSMM_X
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERCOLOR = .BorderColor
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBORDERWIDTH = .BorderWidth * PD_PIXELSMM_X

                rectf = New RectangleF(.Left, .Top, .Width, .Height)
                .Parent = S_CONT

            End With
            jobSolidBrush = New SolidBrush(PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR)
            G.DrawString("作業連番", PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT, jobSolidBrush, rectf, MySTF)
            PD_CONTROLCOUNT = PD_CONTROLCOUNT + 1


            ' The final step adds GH_UNIT without the 2 px gap, leaving PITCH_Y at the bottom edge
            ' of the last row.
            PITCH_Y = PITCH_Y + GH_UNIT
            ROW_NO = ROW_NO + 1

            ' Only the Graphics object is released; the bitmap stays as S_PICT.Image and keeps the
            ' painted preview.
            G.Dispose()

            F_FORMDEFAULT_EDIT = True
        End With

    End Function

End Class
