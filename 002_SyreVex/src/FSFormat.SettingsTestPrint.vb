' Dialog-driven editing of the selected items in the form layout held in S_DATATABLE_FORMAT, plus
' the form's function settings and a test print. Each editor picks rows by their CtlDelete,
' ImgLock, CtlSelect and ImgType columns and seeds its dialog from the first match. The graphic
' and item editors seed the shared PD_PRINTIMAGE_SET and read the result back from it. On OK,
' every editor calls SrecUndoRedo before changing any row. The item editors then run STagetResize
' and CSMarkerPictureBox_Move, copy the row's PictureBox bounds into its wCtl columns, call
' SpictureString and set S_EDITCHECK. The test print reads imposition settings for the form's
' default printer, builds a PrintDocument from S_PRINTDOC's settings and hands it to a preview
' dialog.
Imports System.Data.OleDb

Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

#Region "パスワード"

#End Region

#Region "テストプリント"

#End Region

#Region "設計書"

#Region "図形"
    ''' <summary>
    ''' Edits the selected, unlocked, undeleted ImgType 7 shapes through dSGraphic. Row positions
    ''' are stored without the paper margin, so the margin is added when seeding and subtracted when
    ''' writing back; e.g. a stored top of 10 with S_PAPERMARGIN_TOP 5 shows as 15, and a dialog
    ''' value of 15 is saved as 10.
    ''' </summary>
    Private Sub SretGraphicSetting()
        Dim InsRow() As DataRow
        InsRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And " & _
                                           "ImgLock = False And " & _
                                           "CtlSelect = True And ImgType = 7")
        ' With nothing matching, no dialog is shown and nothing changes.
        If InsRow.Length = 0 Then
            Exit Sub
        End If

        Dim RowCheck As Integer = 0

        For Each R As DataRow In InsRow
            RowCheck = RowCheck + 1
            ' Only the first matching row seeds the dialog; for every later row only sCALCULATION
            ' is cleared, so a multi-selection opens on the first shape's values.
            If RowCheck = 1 Then
                With PD_PRINTIMAGE_SET
                    .sRECTTOP = R(PD_IMAGEDATA_TOP) + S_PAPERMARGIN_TOP
                    .sRECTLEFT = R(PD_IMAGEDATA_LEFT) + S_PAPERMARGIN_LEFT
                    .sRECTHEIGHT = R(PD_IMAGEDATA_HEIGHT)
                    .sRECTWIDTH = R(PD_IMAGEDATA_WIDTH)

                    .sGRAPHICFILL = R("ImgGraphicFill")
                    .sGRAPHICCOLOR = Color.FromArgb(R("ImgGraphicColor"))
                    .sGRAPHICLINE = R(PD_IMAGEDATA_GRAPHICLINE)
                    .sGRAPHICSLOPE = R(PD_IMAGEDATA_GRAPHICSLOPE)

                    .sFONTCOLOR = R(PD_IMAGEDATAwFontColor)

                    ' Slope 2 is passed as a zero-height shape and slope 3 as a zero-width one, so
                    ' the dialog sees only the length along the line.
                    Select Case .sGRAPHICSLOPE
                        Case 2
                            .sRECTHEIGHT = 0
                        Case 3
                            .sRECTWIDTH = 0
                    End Select
                End With
            Else
                PD_PRINTIMAGE_SET.sCALCULATION = ""
            End If
        Next

        Dim dSGraphic As New dSGraphic
        dSGraphic.Tag = Me.Text
        With dSGraphic
            ' Every change below happens only on OK; Cancel leaves the rows and picture boxes as
            ' they were.
            If System.Windows.Forms.DialogResult.OK = .ShowDialog() Then
                SrecUndoRedo()

                ' These rates turn row units into screen pixels by dividing by PD_PIXELSMM_Y for
                ' vertical values and PD_PIXELSMM_X for horizontal ones.
                Dim rate1 As Single = 1 / PD_PIXELSMM_Y
                Dim rate2 As Single = 1 / PD_PIXELSMM_X

                ' Unlike the seeding loop, this applies the same dialog values to every selected
                ' row, so the selected shapes end up with the same geometry and style.
                For Each R As DataRow In InsRow
                    ' A negative value from the dialog leaves that field of the row unchanged, and
                    ' the line width is written only when strictly positive.
                    If PD_PRINTIMAGE_SET.sRECTTOP >= 0 Then
                        R(PD_IMAGEDATA_TOP) = PD_PRINTIMAGE_SET.sRECTTOP - S_PAPERMARGIN_TOP
                    End If

                    If PD_PRINTIMAGE_SET.sRECTLEFT >= 0 Then
                        R(PD_IMAGEDATA_LEFT) = PD_PRINTIMAGE_SET.sRECTLEFT - S_PAPERMARGIN_LEFT
                    End If

                    If PD_PRINTIMAGE_SET.sRECTHEIGHT >= 0 Then
                        R(PD_IMAGEDATA_HEIGHT) = PD_PRINTIMAGE_SET.sRECTHEIGHT
                    End If

                    If PD_PRINTIMAGE_SET.sRECTWIDTH >= 0 Then
                        R(PD_IMAGEDATA_WIDTH) = PD_PRINTIMAGE_SET.sRECTWIDTH
                    End If

                    If PD_PRINTIMAGE_SET.sGRAPHICLINE > 0 Then
                        R(PD_IMAGEDATA_GRAPHICLINE) = PD_PRINTIMAGE_SET.sGRAPHICLINE
                    End If

                    R("ImgGraphicColor") = PD_PRINTIMAGE_SET.sGRAPHICCOLOR.ToArgb

                    ' Only fill values 0 and 1 are written; any other value keeps the row's
                    ' current fill.
                    Select Case PD_PRINTIMAGE_SET.sGRAPHICFILL
                        Case 0
                            R("ImgGraphicFill") = 0
                        Case 1
                            R("ImgGraphicFill") = 1
                    End Select

                    R(PD_IMAGEDATA_GRAPHICSLOPE) = PD_PRINTIMAGE_SET.sGRAPHICSLOPE
                    R(PD_IMAGEDATAwFontColor) = PD_PRINTIMAGE_SET.sFONTCOLOR

                    Dim pic As PictureBox = R(PD_IMAGEDATAwCtlObj)
                    ' The screen position includes the margin and is shifted one pixel up and
                    ' left; e.g. stored top 10, margin 5 and rate1 4 give CInt(60) - 1 = 59.
                    pic.Top = CInt((R(PD_IMAGEDATA_TOP) + S_PAPERMARGIN_TOP) * rate1) - 1
                    pic.Left = CInt((R(PD_IMAGEDATA_LEFT) + S_PAPERMARGIN_LEFT) * rate2) - 1

                    ' For slope 2 the box height comes from the line width instead of the zero row
                    ' height: widths under 0.3 get a 2-pixel box, otherwise CInt(width * rate1) +
                    ' 2, so width 1 at rate 4 gives 6. The top then moves up by half that (3), so
                    ' the box straddles the line. CInt rounds halves to even.
                    If PD_PRINTIMAGE_SET.sGRAPHICSLOPE <> 2 Then
                        pic.Height = R(PD_IMAGEDATA_HEIGHT) * rate1
                    Else
                        If PD_PRINTIMAGE_SET.sGRAPHICLINE < 0.3 Then
                            pic.Height = 2
                        Else
                            pic.Height = CInt(PD_PRINTIMAGE_SET.sGRAPHICLINE * rate1) + 2
                        End If
                        pic.Top = pic.Top - CInt(pic.Height * 0.5)
                    End If

                    ' Slope 3 gets the same treatment along the width, using rate2 and shifting
                    ' the box left.
                    If PD_PRINTIMAGE_SET.sGRAPHICSLOPE <> 3 Then
                        pic.Width = R(PD_IMAGEDATA_WIDTH) * rate2
                    Else
                        If PD_PRINTIMAGE_SET.sGRAPHICLINE < 0.3 Then
                            pic.Width = 2
                        Else
                            pic.Width = CInt(PD_PRINTIMAGE_SET.sGRAPHICLINE * rate2) + 2
                        End If
                        pic.Left = pic.Left - CInt(pic.Width * 0.5)
                    End If

                    ' Bounds are copied into the row only after STagetResize and
                    ' CSMarkerPictureBox_Move, so the wCtl columns hold whatever those calls leave
                    ' on the box.
                    Call STagetResize(R)
                    Call CSMarkerPictureBox_Move(R)

                    R(PD_IMAGEDATAwCtlLeft) = pic.Left
                    R(PD_IMAGEDATAwCtlTop) = pic.Top
                    R(PD_IMAGEDATAwCtlWidth) = pic.Width
                    R(PD_IMAGEDATAwCtlHeight) = pic.Height

                    pic = Nothing
                Next

                ' SpictureString runs once after all rows are updated, and S_EDITCHECK marks the
                ' layout as changed.
                Call SpictureString()

                S_EDITCHECK = True

            End If
        End With
    End Sub
#End Region

#Region "項目変更"
    ''' <summary>
    ''' Changes the data type, field number, text, digit count and alignment of selected, unlocked,
    ''' undeleted items through dSFieldChange. The shared structure is seeded from the first
    ''' selected row only.
    ''' </summary>
    Private Sub SretItemCange()
        Dim InsRow() As DataRow
        InsRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And " & _
                                           "ImgLock = False And " & _
                                           "CtlSelect = True")
        If InsRow.Length = 0 Then
            Exit Sub
        End If

        Dim RowCheck As Integer = 0
        Dim TypeOne As String = Nothing

        For Each R As DataRow In InsRow
            With PD_PRINTIMAGE_SET
                .sDATATYPE = R(PD_IMAGEDATA_TYPE)
                .sFILDSNO = R(PD_IMAGEDATA_DATANO)
                .sTEXT = R(PD_IMAGEDATA_TEXT).ToString
                .sLENG = R(PD_IMAGEDATAwDigit)
                .sALIGNMENT = R(PD_IMAGEDATA_ALIGN)
            End With
            Exit For
        Next

        Dim dSFieldChange As New dSFieldChange
        dSFieldChange.Tag = Me.Text
        With dSFieldChange

            ' For data type 5, the dialog's customClass is chosen by field number: 400 or below
            ' gives 1, and 401 or above gives 2. Other types do not set it here.
            Select Case PD_PRINTIMAGE_SET.sDATATYPE
                Case 5
                    Dim FildNo As Integer = PD_PRINTIMAGE_SET.sFILDSNO
                    If FildNo > 400 Then
                        .customClass = 2
                    Else
                        .customClass = 1
                    End If
            End Select

            If System.Windows.Forms.DialogResult.OK = .ShowDialog() Then
                Call SrecUndoRedo()

                For Each R As DataRow In InsRow
                    R(PD_IMAGEDATA_TYPE) = PD_PRINTIMAGE_SET.sDATATYPE
                    R(PD_IMAGEDATA_DATANO) = PD_PRINTIMAGE_SET.sFILDSNO
                    R(PD_IMAGEDATA_TEXT) = PD_PRINTIMAGE_SET.sTEXT
                    R(PD_IMAGEDATAwDigit) = PD_PRINTIMAGE_SET.sLENG
                    R(PD_IMAGEDATA_ALIGN) = PD_PRINTIMAGE_SET.sALIGNMENT

                    STagetResize(R)

                    Call CSMarkerPictureBox_Move(R)

                    Dim pic As PictureBox = R(PD_IMAGEDATAwCtlObj)

                    R(PD_IMAGEDATAwCtlLeft) = pic.Left
                    R(PD_IMAGEDATAwCtlTop) = pic.Top
                    R(PD_IMAGEDATAwCtlWidth) = pic.Width
                    R(PD_IMAGEDATAwCtlHeight) = pic.Height

                    pic = Nothing

                    Exit For
                Next

                Call SpictureString()

                S_EDITCHECK = True

            End If
        End With
    End Sub
#End Region

#Region "文字入力"
    ''' <summary>
    ''' Edits the text of selected, unlocked ImgType 0 items through dSLabel; this selection does
    ''' not filter on CtlDelete. The dialog opens with the first row's text.
    ''' </summary>
    Private Sub SretLabeledit()
        Dim InsRow() As DataRow
        InsRow = S_DATATABLE_FORMAT.Select("CtlSelect = True And ImgLock = False And ImgType = 0")
        If InsRow.Length = 0 Then
            Exit Sub
        End If

        For Each R As DataRow In InsRow
            PD_PRINTIMAGE_SET.sTEXT = R(PD_IMAGEDATA_TEXT).ToString
            Exit For
        Next

        Dim dSLabel As New dSLabel
        dSLabel.Tag = Me.Text
        dSLabel.strLabelText = PD_PRINTIMAGE_SET.sTEXT
        With dSLabel
            If System.Windows.Forms.DialogResult.OK = .ShowDialog() Then
                Call SrecUndoRedo()

                ' The new text goes to every selected row. Both digit columns get the byte count
                ' from P_SJis.GetByteCount rather than the character count, so they can differ
                ' from the string length.
                For Each R As DataRow In InsRow
                    R(PD_IMAGEDATA_TEXT) = .strLabelText
                    R(PD_IMAGEDATAwDigit) = P_SJis.GetByteCount(.strLabelText)
                    R(PD_IMAGEDATAwFieldDigit) = P_SJis.GetByteCount(.strLabelText)

                    STagetResize(R)

                    Call CSMarkerPictureBox_Move(R)

                    Dim pic As PictureBox = R(PD_IMAGEDATAwCtlObj)

                    R(PD_IMAGEDATAwCtlLeft) = pic.Left
                    R(PD_IMAGEDATAwCtlTop) = pic.Top
                    R(PD_IMAGEDATAwCtlWidth) = pic.Width
                    R(PD_IMAGEDATAwCtlHeight) = pic.Height

                    pic = Nothing
                Next

                Call SpictureString()

                S_EDITCHECK = True
            End If
        End With
    End Sub
#End Region

#Region "機能設定"
    ''' <summary>
    ''' Shows dSPrintFunction with the form-level S_FORM_* settings and, on OK, stores them back. It
    ''' then hides, updates or creates the serial-number item (ImgType 5, ImgDataNo 101 or 102) to
    ''' match S_FORM_RENBAN.
    ''' </summary>
    Private Sub SretFunction()

        Dim PCOUNT As Integer

        ' With S_KUSHIZASHI set, the dialog is offered a count of 1 instead of S_FORM_PCOUNT; on
        ' OK, S_FORM_PCOUNT takes the dialog's value either way.
        If Not S_KUSHIZASHI Then
            PCOUNT = S_FORM_PCOUNT
        Else
            PCOUNT = 1
        End If

        Dim dSPrintFunction As New dSPrintFunction
        With dSPrintFunction
            .customFormName = Me.Text
            .customFormNo = CS_FormNo
            .csOwnForm = Me

            .customUPDATE = S_FORM_UPDATE
            .customUPDATENAME = S_FORM_UPDATENAME
            .customRENBAN = S_FORM_RENBAN
            .customNEXTNO = S_FORM_NEXTNO
            .customNEXTCHECK = S_FORM_NEXTCHECK
            .customCLASS = S_FORM_CLASS
            .csrequiredfields = S_FORM_REQUIRED
            .csLinkageSetting = S_FORM_LINKAGESETTING
            .csLinkagePrint = S_FORM_LINKAGEPRINT

            .csKushizashi = S_KUSHIZASHI

            .customPCOUNT = PCOUNT

            If System.Windows.Forms.DialogResult.OK = .ShowDialog(Me) Then
                Call SrecUndoRedo()

                Dim renbanFIldNo As Integer = 1

                Dim InsRow() As DataRow = Nothing

                With dSPrintFunction
                    S_FORM_PCOUNT = .customPCOUNT
                    S_FORM_UPDATE = .customUPDATE
                    S_FORM_UPDATENAME = .customUPDATENAME

                    S_FORM_RENBAN = .customRENBAN

                    S_FORM_NEXTNO = .customNEXTNO
                    S_FORM_NEXTCHECK = .customNEXTCHECK
                    S_FORM_CLASS = .customCLASS
                    S_FORM_REQUIRED = .csrequiredfields
                    S_FORM_LINKAGESETTING = .csLinkageSetting
                    S_FORM_LINKAGEPRINT = .csLinkagePrint

                End With

                ' An empty S_FORM_RENBAN removes the serial item by marking it deleted, deselected
                ' and unlocked and hiding its box. The row stays in the table, and the CtlDelete
                ' filters used here skip it.
                If S_FORM_RENBAN = "" Then
                    InsRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And " & _
                                                    "ImgType = 5 And " & _
                                                    "(ImgDataNo = 101 Or " & _
                                                     "ImgDataNo = 102)")
                    If InsRow.Length > 0 Then
                        For Each R As DataRow In InsRow
                            R("CtlDelete") = True
                            R("CtlSelect") = False
                            R("ImgLock") = False

                            DirectCast(R(PD_IMAGEDATAwCtlObj), PictureBox).Visible = False
                        Next
                    End If
                Else
                    ' S_FORM_RENBAN is read as two width digits followed by a mode character, so
                    ' it must be at least three characters long or Substring throws. E.g. "05"
                    ' then "0" gives ImgDataNo 101 and text "----1"; any other mode gives 102 and
                    ' "00001". A width that does not parse sets renbanFIldNo to 0, and the text
                    ' becomes "1".
                    Dim PicCheckLeft As Integer = 0
                    Dim PicChechTop As Integer = 0

                    Dim paramRenban As Boolean = False

                    Dim pHEIGHT As Integer = -1
                    Dim pFONT As Font = PD_FONT_PRINT

                    InsRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And " & _
                                                    "ImgType = 5 And " & _
                                                    "(ImgDataNo = 101 Or " & _
                                                        "ImgDataNo = 102)")
                    If InsRow.Length > 0 Then

                        ' An existing serial item is updated in place; only the first match is
                        ' changed.
                        For Each R As DataRow In InsRow
                            Integer.TryParse(S_FORM_RENBAN.Substring(0, 2), renbanFIldNo)
                            R(PD_IMAGEDATAwDigit) = renbanFIldNo
                            R(PD_IMAGEDATAwFieldDigit) = renbanFIldNo
                            If S_FORM_RENBAN.Substring(2, 1) = "0" Then
                                R(PD_IMAGEDATA_DATANO) = 101
                                If renbanFIldNo > 1 Then
                                    R(PD_IMAGEDATA_TEXT) = StrDup(renbanFIldNo - 1, "-") & "1"
                                Else
                                    R(PD_IMAGEDATA_TEXT) = "1"
                                End If
                            Else
                                R(PD_IMAGEDATA_DATANO) = 102
                                If renbanFIldNo > 1 Then
                                    R(PD_IMAGEDATA_TEXT) = StrDup(renbanFIldNo - 1, "0") & "1"
                                Else
                                    R(PD_IMAGEDATA_TEXT) = "1"
                                End If
                            End If

                            STagetResize(R)
                            Call CSMarkerPictureBox_Move(R)
                            Exit For
                        Next
                    Else
                        ' With no serial item yet, a new one is created at the largest left edge
                        ' and largest bottom among the selected boxes. These two maxima are taken
                        ' independently, so they may come from different boxes.
                        InsRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And " & _
                                                        "CtlSelect = True")
                        If InsRow.Length > 0 Then
                            For Each R As DataRow In InsRow
                                Dim pic As PictureBox = R("CtlObj")
                                If pic.Left > PicCheckLeft Then
                                    PicCheckLeft = pic.Left
                                End If
                                If pic.Bottom > PicChechTop Then
                                    PicChechTop = pic.Bottom
                                End If
                                pic = Nothing

                            Next
                        End If

                        Dim NewDataRow As DataRow = S_DATATABLE_FORMAT.NewRow()

                        NewDataRow(PD_IMAGEDATA_TYPE) = 5

                        Integer.TryParse(S_FORM_RENBAN.Substring(0, 2), renbanFIldNo)
                        NewDataRow(PD_IMAGEDATAwDigit) = renbanFIldNo
                        NewDataRow(PD_IMAGEDATAwFieldDigit) = renbanFIldNo
                        If S_FORM_RENBAN.Substring(2, 1) = "0" Then
                            NewDataRow(PD_IMAGEDATA_DATANO) = 101
                            If renbanFIldNo > 1 Then
                                NewDataRow(PD_IMAGEDATA_TEXT) = StrDup(renbanFIldNo - 1, "-") & "1"
                            Else
                                NewDataRow(PD_IMAGEDATA_TEXT) = "1"
                            End If
                        Else
                            NewDataRow(PD_IMAGEDATA_DATANO) = 102

                            If renbanFIldNo > 1 Then
                                NewDataRow(PD_IMAGEDATA_TEXT) = StrDup(renbanFIldNo - 1, "0") & "1"
                            Else
                                NewDataRow(PD_IMAGEDATA_TEXT) = "1"
                            End If
                        End If

                        NewDataRow(PD_IMAGEDATAwFont) = pFONT
                        NewDataRow(PD_IMAGEDATAwFontColor) = Color.FromArgb("-16777216")
                        NewDataRow(PD_IMAGEDATA_ALIGN) = 1

                        Dim NewPictureBox As New PictureBox

                        ' Rows.Count is read before Rows.Add and includes rows marked deleted, so
                        ' with N rows the box is named picImgN and tagged N.
                        pHEIGHT = S_DATATABLE_FORMAT.Rows.Count
                        NewPictureBox.Name = "picImg" & pHEIGHT.ToString
                        NewDataRow("CtlName") = NewPictureBox.Name

                        NewPictureBox.Tag = pHEIGHT
                        NewDataRow(PD_IMAGEDATAwCtlTag) = pHEIGHT

                        ' Both values stay 0 when nothing is selected, and also when the selected
                        ' boxes sit at the origin. In either case the box goes to the paper margin
                        ' scaled by S_RATE.
                        If PicCheckLeft = 0 AndAlso PicChechTop = 0 Then
                            NewPictureBox.Location = New Point(S_PAPERMARGIN_LEFT_P * S_RATE, S_PAPERMARGIN_TOP_P * S_RATE)
                        Else
                            NewPictureBox.Location = New Point(PicCheckLeft, PicChechTop)
                        End If
                        NewPictureBox.BackColor = Color.Transparent
                        NewPictureBox.Parent = S_MAINPICTUREBOX
                        NewDataRow(PD_IMAGEDATAwCtlObj) = NewPictureBox

                        ' The row gets its box, size and marker before Rows.Add, and the mouse and
                        ' key handlers are attached only after the row is in the table.
                        Call STagetResize(NewDataRow)
                        Call CSMarkerPictureBox_AddNew(NewDataRow)

                        S_DATATABLE_FORMAT.Rows.Add(NewDataRow)

                        AddHandler NewPictureBox.MouseDown, AddressOf CSFormatPictureBox_MouseDown
                        AddHandler NewPictureBox.MouseUp, AddressOf CSFormatPictureBox_MouseUp
                        AddHandler NewPictureBox.PreviewKeyDown, AddressOf PspreviewKeydown
                        AddHandler NewPictureBox.KeyUp, AddressOf PsKeyup
                    End If

                End If

                Call SpictureString()

                S_EDITCHECK = True
            End If
        End With

    End Sub
#End Region

#End Region

#Region "テストプリント"

    ''' <summary>
    ''' Asks for the test page through dSTestPrintSet and loads imposition settings for this form's
    ''' default printer. It then opens the print preview with a PrintDocument whose pages are drawn
    ''' by SdocPrintpage.
    ''' </summary>
    Private Sub SretTestprint()

        Dim dSTestPrintSet As New dSTestPrintSet
        If System.Windows.Forms.DialogResult.OK = dSTestPrintSet.ShowDialog(Me) Then

            CS_TESTPAGE = dSTestPrintSet.customPrintPage

            ' CS_FormNo is concatenated into the query text, and only the first row returned is
            ' used.
            PD_SQLWORK = "Select * From PPPrinter Where PFormNo=" & CS_FormNo & " And DefaultCheck=True"
            Dim da As New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            Dim dt As New DataTable

            da.Fill(dt)

            ' With no matching printer row, the S_Imp*, S_Siz* and S_Sps* fields keep their
            ' previous values.
            If dt.Rows.Count > 0 Then

                With dt
                    ' The imposition values are loaded only when either count exceeds 1; otherwise
                    ' the layout resets to a single label. E.g. 1 by 3 loads all seven values,
                    ' while 1 by 1 sets the counts to 1 and the course, sizes and spacings to 0.
                    If CInt(.Rows(0)("ImpositionVartical").ToString) > 1 OrElse CInt(.Rows(0)("ImpositionHorizontal").ToString) > 1 Then
                        S_ImpV = CInt(.Rows(0)("ImpositionVartical").ToString)
                        S_ImpH = CInt(.Rows(0)("ImpositionHorizontal").ToString)
                        S_ImpC = CInt(.Rows(0)("ImpositionCourse").ToString)
                        S_SizH = CSng(.Rows(0)("LabelSizeHeight").ToString)
                        S_SizW = CSng(.Rows(0)("LabelSizeWidth").ToString)
                        S_SpsV = CSng(.Rows(0)("SpacingVartical").ToString)
                        S_SpsH = CSng(.Rows(0)("SpacingHorizontal").ToString)
                    Else
                        S_ImpV = 1
                        S_ImpH = 1
                        S_ImpC = 0
                        S_SizH = 0
                        S_SizW = 0
                        S_SpsV = 0
                        S_SpsH = 0
                    End If
                End With

            End If

            dt.Dispose()
            da.Dispose()

            Dim PGW As Single = 0 'プリット範囲　幅 [User]
            Dim PGH As Single = 0 'プリット範囲　高さ[User]

            ' Printer and page settings are taken from S_PRINTDOC, so the test print uses the
            ' form's printer and paper.
            Dim pdoc As New System.Drawing.Printing.PrintDocument
            pdoc.DocumentName = "楽送 テスト" & CS_FormName
            pdoc.PrinterSettings = S_PRINTDOC.PrinterSettings
            pdoc.DefaultPageSettings = S_PRINTDOC.DefaultPageSettings
            With pdoc
                With .DefaultPageSettings

                    ' For the user-defined paper size (256), the size is rebuilt from the
                    ' printable area offset plus its far edge. It is given 256 again so it still
                    ' matches this check. A printer that reports no printable area (CUPS under
                    ' Mono) keeps the size as set.
                    If .PaperSize.RawKind = 256 AndAlso 0 < .PrintableArea.Width Then
                        'プリット範囲　幅 [User]
                        PGW = .PrintableArea.X + .PrintableArea.Right
                        PGH = .PrintableArea.Y + .PrintableArea.Bottom
                        .PaperSize = New Printing.PaperSize("楽送ユーザー", PGW, PGH)
                        .PaperSize.RawKind = 256
                    End If
                End With

                ' CS_PRINTGO and PD_TESTPRINT_RUN are cleared before the preview opens, so values
                ' left by an earlier run are not seen while it is shown.
                AddHandler .PrintPage, AddressOf SdocPrintpage

                Dim Prev As New dSPreview
                CS_PRINTGO = False

                Prev.CS_OWN = Me

                ' The preview receives the document through CS_PDC and the page chosen in
                ' dSTestPrintSet through CS_PSU.
                Prev.CS_PDC = pdoc
                Prev.CS_PSU = CS_TESTPAGE

                PD_TESTPRINT_RUN = False

                Prev.ShowDialog(Me)
                ' Mono's Dispose in the preview's FormClosed drops its Owner, so its ShowDialog activates no owner and the
                ' main window, activated in its place, took the keys.
                Activate()

                ' The document is disposed only after the modal preview has returned.
                .Dispose()
            End With

        End If

    End Sub

#End Region

End Class
