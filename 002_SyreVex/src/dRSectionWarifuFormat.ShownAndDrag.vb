' Lays out one transparent PictureBox per element of a form layout on S_MAINPICTUREBOX and lets a
' drag of selected elements be previewed as a dashed frame. When the form is shown, the layout
' comes from the WarifuImage table when that table exists and has rows; otherwise it is built from
' XML items defined for this form's name, into a table filled from PPImg. In both paths each
' DataRow of S_DATATABLE_FORMAT holds the stored values plus working columns (control object,
' font, colour, pixel geometry), and each row then goes through S_TARGETRESIZE and gets the same
' mouse and key handlers. S_PICTURE_STRING runs once after all controls exist. The MouseMove
' handler reads the selection flags kept in that same table to size the drag frame.
Imports System.Xml

Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Positions come in as millimetres plus the paper margin and are divided by PD_PIXELSMM_X or
    ''' PD_PIXELSMM_Y to get pixels; the same factors turn bitmap pixels back into millimetres.
    ''' </summary>
    Private Sub dRSectionWarifuFormat_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim R_Row As DataRow
        Dim R_Ctl As PictureBox
        Dim I_Type As Integer = 0
        Dim BMP As Bitmap = Nothing
        Dim S_Font As String = Nothing

        ' The stored layout is used only when this table is found and returns rows; an empty table
        ' falls through to the XML-built layout below, which replaces S_DATATABLE_FORMAT.
        If PF_TABLEEXISTS("WarifuImage", 2, Nothing, False) Then
            PD_SQLWORK = "Select * From WarifuImage"
            Dim ADP As New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
            S_DATATABLE_FORMAT = New DataTable
            ADP.Fill(S_DATATABLE_FORMAT)

            ' Runs on the filled table before the row loop below writes its working columns into
            ' each row.
            S_TABLEPREPARE()

            ADP.Dispose()
            If S_DATATABLE_FORMAT.Rows.Count = 0 Then
                S_DATATABLE_FORMAT.Dispose()
            Else

                Dim B_ImgBmpFile As Boolean = PF_FIELDEXISTS(S_DATATABLE_FORMAT.Rows(0), "ImgBmpFile")

                With S_DATATABLE_FORMAT
                    ' Walks backwards so that RemoveAt does not shift rows that have not been
                    ' checked yet. Rows with a zero or negative height or width are dropped,
                    ' except type 7 with graphic type 0, which is dropped only when both are zero;
                    ' height 0 with width 50 is kept, height 0 with width 0 is not.
                    For L As Integer = .Rows.Count - 1 To 0 Step -1
                        If 0 >= .Rows(L)(PD_IMAGEDATA_HEIGHT) OrElse 0 >= .Rows(L)(PD_IMAGEDATA_WIDTH) Then
                            If 7 = .Rows(L)(PD_IMAGEDATA_TYPE) AndAlso .Rows(L)(PD_IMAGEDATA_GRAPHICTYPE) = 0 Then
                                If 0 >= .Rows(L)(PD_IMAGEDATA_HEIGHT) AndAlso 0 >= .Rows(L)(PD_IMAGEDATA_WIDTH) Then
                                    .Rows.RemoveAt(L)
                                End If
                            Else
                                .Rows.RemoveAt(L)
                            End If
                        End If
                    Next
                    ' Starts at -1 so the first remaining row gets control name picImg0 and tag 0,
                    ' and tags follow row order after the filtering above.
                    Dim L_Sequence As Integer = -1
                    For Each R_Row In S_DATATABLE_FORMAT.Rows
                        L_Sequence += 1
                        Console.WriteLine(L_Sequence)
                        R_Ctl = New PictureBox
                        With R_Ctl
                            .Name = "picImg" & L_Sequence
                            .BorderStyle = BorderStyle.None
                            .BackColor = Color.Transparent
                            .Tag = L_Sequence
                        End With
                        R_Row.Item(PD_IMAGEDATAwCtlName) = R_Ctl.Name.ToString
                        R_Row.Item(PD_IMAGEDATAwCtlTag) = L_Sequence

                        I_Type = R_Row.Item(PD_IMAGEDATA_TYPE)
                        S_Font = R_Row.Item(PD_IMAGEDATA_FONTNAME).ToString
                        ' In VB, comparing a string with Nothing by = treats Nothing as an empty
                        ' string, so an empty or DBNull font name falls back to PD_FONT_PRINT.
                        If Nothing = S_Font Then
                            R_Row.Item(PD_IMAGEDATAwFont) = PD_FONT_PRINT
                        Else
                            ' The size is first converted with CSng; only if building the font
                            ' that way throws is it retried with CInt.
                            Try
                                R_Row.Item(PD_IMAGEDATAwFont) = New Font(S_Font, CSng(R_Row.Item(PD_IMAGEDATA_FONTSIZE)))
                            Catch
                                R_Row.Item(PD_IMAGEDATAwFont) = New Font(S_Font, CInt(R_Row.Item(PD_IMAGEDATA_FONTSIZE)))
                            End Try
                            ' Any font name not in PD_FONTARRAY (with @ removed) is appended to
                            ' PD_FONTNOTHING, one per line; after names A and B it reads A, CrLf,
                            ' B.
                            If Not PD_FONTARRAY.Contains(S_Font.Replace("@", "")) Then
                                If Not PD_FONTNOTHING = "" Then
                                    PD_FONTNOTHING &= vbCrLf
                                End If
                                PD_FONTNOTHING &= S_Font
                            End If
                        End If

                        ' Each flag is compared as the string True and ORed into the current
                        ' style, so bold, italic, underline and strikeout accumulate on the same
                        ' font.
                        If R_Row.Item(PD_IMAGEDATA_FONTBOLD).ToString = "True" Then
                            R_Row.Item(PD_IMAGEDATAwFont) = New Font(CType(R_Row.Item(PD_IMAGEDATAwFont), Font), CType(R_Row.Item(PD_IMAGEDATAwFont), Font).Style Or FontStyle.Bold)
                        End If
                        If R_Row.Item(PD_IMAGEDATA_FONTITALIC).ToString = "True" Then
                            R_Row.Item(PD_IMAGEDATAwFont) = New Font(CType(R_Row.Item(PD_IMAGEDATAwFont), Font), CType(R_Row.Item(PD_IMAGEDATAwFont), Font).Style Or FontStyle.Italic)
                        End If
                        If R_Row.Item(PD_IMAGEDATA_FONTUNDERLINE).ToString = "True" Then
                            R_Row.Item(PD_IMAGEDATAwFont) = New Font(CType(R_Row.Item(PD_IMAGEDATAwFont), Font), CType(R_Row.Item(PD_IMAGEDATAwFont), Font).Style Or FontStyle.Underline)
                        End If
                        If R_Row.Item(PD_IMAGEDATA_FONTSTRIKE).ToString = "True" Then
                            R_Row.Item(PD_IMAGEDATAwFont) = New Font(CType(R_Row.Item(PD_IMAGEDATAwFont), Font), CType(R_Row.Item(PD_IMAGEDATAwFont), Font).Style Or FontStyle.Strikeout)
                        End If
                        ' A font name containing @ gets the @ put back in front of the built
                        ' font's Name, keeping the size and style set above.
                        If S_Font.Contains("@") Then
                            R_Row.Item(PD_IMAGEDATAwFont) = New Font("@" & CType(R_Row.Item(PD_IMAGEDATAwFont), Font).Name, CType(R_Row.Item(PD_IMAGEDATAwFont), Font).Size, CType(R_Row.Item(PD_IMAGEDATAwFont), Font).Style)
                        End If
                        ' S_Font is reused as scratch for the memo text; clearing it means the row
                        ' text is replaced below only for type 4.
                        S_Font = ""
                        If 4 = I_Type Then
                            PD_SQLWORK = "Select Mem_Text From SHFMemo Where Mem_No = " & CType(R_Row.Item(PD_IMAGEDATA_DATANO), Integer).ToString
                            S_Font = PF_EXECUTESCALAR(PD_SQLWORK, 2, False)
                            ' An empty memo text becomes ten spaces, so the row text is not empty
                            ' and its byte count below is not zero.
                            If "" = S_Font Then
                                S_Font = Space(10)
                            End If
                        End If
                        If "" <> S_Font Then
                            R_Row.Item(PD_IMAGEDATA_TEXT) = S_Font
                        End If
                        R_Row.Item(PD_IMAGEDATAwFontColor) = Color.FromArgb(R_Row.Item(PD_IMAGEDATA_COLOR))

                        ' The HUKA value is split at /~/. The part before it is stored only when
                        ' it is not empty (index above 0), and the part after it whenever the
                        ' marker is found. Yen/~/- gives Yen and -, while /~/x gives only x.
                        If R_Row.Item(PD_IMAGEDATA_HUKA).ToString.IndexOf("/~/") > 0 Then
                            R_Row.Item(PD_IMAGEDATAwStringBegin) = R_Row.Item(PD_IMAGEDATA_HUKA).ToString.Substring(0, R_Row.Item(PD_IMAGEDATA_HUKA).ToString.IndexOf("/~/"))
                        End If
                        If R_Row.Item(PD_IMAGEDATA_HUKA).ToString.IndexOf("/~/") > -1 Then
                            R_Row.Item(PD_IMAGEDATAwStringEnd) = R_Row.Item(PD_IMAGEDATA_HUKA).ToString.Substring(R_Row.Item(PD_IMAGEDATA_HUKA).ToString.IndexOf("/~/") + 3)
                        End If

                        If 4 = I_Type Then
                            ' For type 4 the image file comes from the memo row and overwrites the
                            ' stored value.
                            PD_SQLWORK = "Select MEM_FILE From SHFMemo Where Mem_No = " & CType(R_Row.Item(PD_IMAGEDATA_DATANO), Integer).ToString
                            R_Row.Item(PD_IMAGEDATA_BITMAPFILE) = PF_EXECUTESCALAR(PD_SQLWORK, 2, False)
                        End If

                        S_Font = R_Row.Item(PD_IMAGEDATA_BITMAPFILE).ToString
                        If "" <> S_Font Then
                            ' MaruBA and Discount map to embedded resources; any other value is a
                            ' file path, and a path that does not exist uses the placeholder
                            ' resource. The bitmap is opened only to record its size in
                            ' millimetres and is disposed at once.
                            Select Case S_Font
                                Case "MaruBA"
                                    BMP = New Bitmap(My.Resources.MaruBA_M)
                                Case "Discount"
                                    BMP = New Bitmap(My.Resources.Discount1)
                                Case Else
                                    If Not PF_FILEEXISTS(S_Font) Then
                                        BMP = New Bitmap(My.Resources.ImageFileNothing)
                                    Else
                                        BMP = New Bitmap(S_Font)
                                    End If
                            End Select
                            R_Row.Item(PD_IMAGEDATA_BITMAPWIDTH) = BMP.Width * PD_PIXELSMM_X
                            R_Row.Item(PD_IMAGEDATA_BITMAPHEIGHT) = BMP.Height * PD_PIXELSMM_Y
                            BMP.Dispose()
                            BMP = Nothing
                        End If

                        ' Types 0, 1 and 4 take the digit count from the encoded byte length of
                        ' the text, type 8 is fixed at 8, and types 21 to 29 keep whatever digit
                        ' value they already have.
                        Select Case I_Type
                            Case 1
                                R_Row.Item(PD_IMAGEDATAwDigit) = P_SJis.GetByteCount(R_Row.Item(PD_IMAGEDATA_TEXT).ToString)
                            Case 0, 4
                                R_Row.Item(PD_IMAGEDATAwDigit) = P_SJis.GetByteCount(R_Row.Item(PD_IMAGEDATA_TEXT).ToString)
                            Case 7  'Graphic
                                ' A straight line (graphic type 0) with slope 2 gets height 0 and
                                ' with slope 3 gets width 0, which decides its orientation for the
                                ' sizing below.
                                If 0 = R_Row.Item(PD_IMAGEDATA_GRAPHICTYPE) AndAlso 2 = R_Row.Item(PD_IMAGEDATA_GRAPHICSLOPE) Then
                                    R_Row.Item(PD_IMAGEDATA_HEIGHT) = 0
                                ElseIf 0 = R_Row.Item(PD_IMAGEDATA_GRAPHICTYPE) AndAlso 3 = R_Row.Item(PD_IMAGEDATA_GRAPHICSLOPE) Then
                                    R_Row.Item(PD_IMAGEDATA_WIDTH) = 0
                                End If
                                If 0 = R_Row.Item(PD_IMAGEDATA_GRAPHICTYPE) Then
                                    If 2 = R_Row.Item(PD_IMAGEDATA_GRAPHICSLOPE) Then
                                        R_Row.Item(PD_IMAGEDATA_HEIGHT) = 0
                                    ElseIf 3 = R_Row.Item(PD_IMAGEDATA_GRAPHICSLOPE) Then
                                        R_Row.Item(PD_IMAGEDATA_WIDTH) = 0
                                    End If
                                End If
                            Case 8
                                R_Row.Item(PD_IMAGEDATAwDigit) = 8
                            Case 21 To 29   'コード
                        End Select

                        ' A line with slope 3 becomes a control as wide as the line thickness, at
                        ' least 1 pixel when the thickness is under 0.3, shifted 1 pixel left.
                        ' With left 10, margin 5 and a factor of 0.25, the result is 15 / 0.25 =
                        ' 60, minus 1 = 59.
                        If 7 = I_Type AndAlso 0 = R_Row.Item(PD_IMAGEDATA_GRAPHICTYPE) AndAlso 3 = R_Row.Item(PD_IMAGEDATA_GRAPHICSLOPE) Then
                            If R_Row.Item(PD_IMAGEDATA_GRAPHICLINE) < 0.3 Then
                                R_Ctl.Width = 1
                            Else
                                R_Ctl.Width = R_Row.Item(PD_IMAGEDATA_GRAPHICLINE) / PD_PIXELSMM_Y
                            End If
                            R_Ctl.Left = CType(((R_Row.Item(PD_IMAGEDATA_LEFT) + S_PAPERMARGIN_LEFT) / PD_PIXELSMM_X), Integer) - 1
                        ElseIf 11 = I_Type OrElse 12 = I_Type Then
                            R_Ctl.Left = (R_Row.Item(PD_IMAGEDATA_LEFT) / PD_PIXELSMM_X)
                            R_Ctl.Width = (R_Row.Item(PD_IMAGEDATA_WIDTH) / PD_PIXELSMM_X)
                        Else
                            ' CType to Integer rounds to the nearest whole pixel, with halves
                            ' going to the even number.
                            R_Ctl.Left = CType(((R_Row.Item(PD_IMAGEDATA_LEFT) + S_PAPERMARGIN_LEFT) / PD_PIXELSMM_X), Integer)
                            R_Ctl.Width = (R_Row.Item(PD_IMAGEDATA_WIDTH) / PD_PIXELSMM_X)
                        End If
                        ' The same rules on the vertical axis: a line with slope 2 is as tall as
                        ' its thickness, at least 1 pixel, and moved up 1 pixel.
                        If 7 = I_Type AndAlso 0 = R_Row.Item(PD_IMAGEDATA_GRAPHICTYPE) AndAlso 2 = R_Row.Item(PD_IMAGEDATA_GRAPHICSLOPE) Then
                            If R_Row.Item(PD_IMAGEDATA_GRAPHICLINE) < 0.3 Then
                                R_Ctl.Height = 1
                            Else
                                R_Ctl.Height = R_Row.Item(PD_IMAGEDATA_GRAPHICLINE) / PD_PIXELSMM_Y
                            End If
                            R_Ctl.Top = CType(((R_Row.Item(PD_IMAGEDATA_TOP) + S_PAPERMARGIN_TOP) / PD_PIXELSMM_Y), Integer) - 1
                        ElseIf 11 = I_Type OrElse 12 = I_Type Then
                            R_Ctl.Top = (R_Row.Item(PD_IMAGEDATA_TOP) / PD_PIXELSMM_Y)
                            R_Ctl.Height = (R_Row.Item(PD_IMAGEDATA_HEIGHT) / PD_PIXELSMM_Y)
                        Else
                            R_Ctl.Top = CType(((R_Row.Item(PD_IMAGEDATA_TOP) + S_PAPERMARGIN_TOP) / PD_PIXELSMM_Y), Integer)
                            R_Ctl.Height = (R_Row.Item(PD_IMAGEDATA_HEIGHT) / PD_PIXELSMM_Y)
                        End If

                        ' The control is parented, brought to the front and stored in the row, and
                        ' its pixel geometry is copied into the row after the sizes above are
                        ' final.
                        R_Ctl.Parent = S_MAINPICTUREBOX
                        R_Ctl.BringToFront()
                        R_Row.Item(PD_IMAGEDATAwCtlObj) = R_Ctl

                        R_Row.Item(PD_IMAGEDATAwCtlTop) = R_Ctl.Top
                        R_Row.Item(PD_IMAGEDATAwCtlLeft) = R_Ctl.Left
                        R_Row.Item(PD_IMAGEDATAwCtlHeight) = R_Ctl.Height
                        R_Row.Item(PD_IMAGEDATAwCtlWidth) = R_Ctl.Width

                        ' Called only once the row holds the control object and its pixel
                        ' geometry.
                        S_TARGETRESIZE(R_Row)

                        ' Both the stored and the XML path attach this same set of four handlers.
                        AddHandler R_Ctl.MouseDown, AddressOf CSFormatPictureBox_MouseDown
                        AddHandler R_Ctl.MouseUp, AddressOf CSFormatPictureBox_MouseUp
                        AddHandler R_Ctl.PreviewKeyDown, AddressOf PS_PreviewKeyDown
                        AddHandler R_Ctl.KeyUp, AddressOf PS_KeyUp

                    Next

                    ' Runs once after every row has its control, then the jump skips the XML-built
                    ' layout.
                    S_PICTURE_STRING()
                End With
                GoTo LeavepicImg
            End If
        End If

        ' Only the column layout and any rows whose AutoNo is null come from here; the loop below
        ' adds one row per XML item to this table.
        PD_SQLWORK = "Select * From PPImg Where AutoNo Is Null"
        Dim ADP_IMG As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        S_DATATABLE_FORMAT = New DataTable
        ADP_IMG.Fill(S_DATATABLE_FORMAT)

        S_TABLEPREPARE()

        ADP_IMG.Dispose()

        ' The items are the Control/Item entries under DspMessage for this form's Name in the run
        ' message XML.
        Dim NL_Drsp As XmlNodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim XML_DRSP As XmlElement

        ' The bitmap exists only to give a Graphics object in millimetre units for MeasureString,
        ' and is disposed after the loop.
        Dim P_Image As New Bitmap(S_MAINPICTUREBOX.Width * 2, S_MAINPICTUREBOX.Height * 2)

        Dim G_Image As Graphics = Graphics.FromImage(P_Image)
        G_Image.PageUnit = GraphicsUnit.Millimeter
        Dim S_SIZEF As SizeF

        Dim I_CONTROLID As Integer = -1
        For L As Integer = 0 To NL_Drsp.Count - 1
            R_Row = S_DATATABLE_FORMAT.NewRow
            XML_DRSP = CType(NL_Drsp(L), XmlElement)

            I_CONTROLID += 1
            R_Ctl = New PictureBox
            With R_Ctl
                .Name = "picImg" & I_CONTROLID
                .BorderStyle = BorderStyle.None
                .BackColor = Color.Transparent
                .Tag = I_CONTROLID
            End With

            R_Row.Item(PD_IMAGEDATAwCtlName) = R_Ctl.Name.ToString
            R_Row.Item(PD_IMAGEDATAwCtlTag) = I_CONTROLID

            I_Type = R_Row.Item(PD_IMAGEDATA_TYPE)
            ' These defaults are set first, so values from the XML child nodes below override
            ' them.
            R_Row.Item(PD_IMAGEDATAwFontColor) = Color.Black
            R_Row.Item(PD_IMAGEDATA_SCALING) = 100
            For Each NODE As Xml.XmlNode In NL_Drsp(L).ChildNodes
                Select Case NODE.Name
                    Case "ID"
                        R_Row.Item(PD_IMAGEDATA_DATANO) = CInt(NODE.InnerText)
                    Case "Text"
                        R_Row.Item(PD_IMAGEDATA_TEXT) = NODE.InnerText
                    Case "Type"
                        R_Row.Item(PD_IMAGEDATA_TYPE) = CInt(NODE.InnerText)
                    Case "Digit"
                        R_Row.Item(PD_IMAGEDATAwDigit) = CInt(NODE.InnerText)
                    Case "Left"
                        R_Row.Item(PD_IMAGEDATA_LEFT) = CSng(NODE.InnerText)
                    Case "Height"
                        R_Row.Item(PD_IMAGEDATA_HEIGHT) = CSng(NODE.InnerText)
                    Case "Width"
                        R_Row.Item(PD_IMAGEDATA_WIDTH) = CSng(NODE.InnerText)
                    Case "Top"
                        R_Row.Item(PD_IMAGEDATA_TOP) = CSng(NODE.InnerText)
                    Case "Size"
                        ' A Size node creates a font in the fixed face named here at that size;
                        ' the other nodes only copy values into columns.
                        R_Row.Item(PD_IMAGEDATAwFont) = New Font("ＭＳ ゴシック", CSng(NODE.InnerText))
                    Case "Alignment"
                        R_Row.Item(PD_IMAGEDATA_ALIGN) = CByte(NODE.InnerText)
                    Case "Image"
                        R_Row.Item(PD_IMAGEDATA_BITMAPFILE) = NODE.InnerText
                End Select
            Next

            ' For items other than type 11, the XML width and height are replaced by measured
            ' values. The width is the millimetre width of Digit nines (Digit 5 measures 99999)
            ' and the height is the font's pixel height times PD_PIXELSMM_Y.
            If 11 <> R_Row.Item(PD_IMAGEDATA_TYPE) Then
                S_SIZEF = G_Image.MeasureString(StrDup(CInt(R_Row.Item(PD_IMAGEDATAwDigit)), "9"c), CType(R_Row.Item(PD_IMAGEDATAwFont), Font), 5000)
                R_Row.Item(PD_IMAGEDATA_HEIGHT) = (CType(R_Row.Item(PD_IMAGEDATAwFont), Font).Height * PD_PIXELSMM_Y)
                R_Row.Item(PD_IMAGEDATA_WIDTH) = S_SIZEF.Width
            End If

            ' Unlike the stored path, every item is placed with the margin and no type-specific
            ' offsets.
            R_Ctl.Left = CType(((R_Row.Item(PD_IMAGEDATA_LEFT) + S_PAPERMARGIN_LEFT) / PD_PIXELSMM_X), Integer)
            R_Ctl.Top = CType(((R_Row.Item(PD_IMAGEDATA_TOP) + S_PAPERMARGIN_TOP) / PD_PIXELSMM_Y), Integer)
            R_Ctl.Width = R_Row.Item(PD_IMAGEDATA_WIDTH) / PD_PIXELSMM_X
            R_Ctl.Height = R_Row.Item(PD_IMAGEDATA_HEIGHT) / PD_PIXELSMM_Y
            R_Row.Item(PD_IMAGEDATAwCtlLeft) = R_Ctl.Left
            R_Row.Item(PD_IMAGEDATAwCtlTop) = R_Ctl.Top
            R_Row.Item(PD_IMAGEDATAwCtlWidth) = R_Ctl.Width
            R_Row.Item(PD_IMAGEDATAwCtlHeight) = R_Ctl.Height

            R_Ctl.Parent = S_MAINPICTUREBOX

            R_Ctl.BringToFront()
            R_Row.Item(PD_IMAGEDATAwCtlObj) = R_Ctl
            ' The row is added to the table before S_TARGETRESIZE is called for it.
            S_DATATABLE_FORMAT.Rows.Add(R_Row)
            S_TARGETRESIZE(R_Row)
            AddHandler R_Ctl.MouseDown, AddressOf CSFormatPictureBox_MouseDown
            AddHandler R_Ctl.MouseUp, AddressOf CSFormatPictureBox_MouseUp
            AddHandler R_Ctl.PreviewKeyDown, AddressOf PS_PreviewKeyDown
            AddHandler R_Ctl.KeyUp, AddressOf PS_KeyUp
        Next
        ' S_PICTURE_STRING runs only after the measuring objects are released and all items are
        ' placed.
        G_Image.Dispose()
        P_Image.Dispose()
        Call S_PICTURE_STRING()
LeavepicImg:
        ' Both the stored and the XML path reach this point, so the Move handler is attached once
        ' per Shown.
        AddHandler S_MAINPICTUREBOX.Move, AddressOf S_MAINPICTUREBOX_Move
    End Sub

    Private Sub CSFormatPictureBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A frame is drawn only during a left-button drag from a PictureBox, and only once the
        ' cursor has left S_ORIGINALPOINT.
        If Not (e.Button = Windows.Forms.MouseButtons.Left) Then
            Return
        End If
        If Not (TypeOf sender Is PictureBox) Then
            Return
        End If
        Dim P_ORG As Point = Cursor.Position    '現在のマウスポインタ位置
        If Cursor.Position = S_ORIGINALPOINT Then
            Return
        End If

        Dim CTL_PICTUREBOX As PictureBox = S_MAINPICTUREBOX

        ' The sentinels start at MaxValue-1 for the minimum edges and 0 for the maximum edges, so
        ' the first selected control sets all four edges.
        Dim I_TOP As Integer = Integer.MaxValue - 1
        Dim I_LEFT As Integer = Integer.MaxValue - 1
        Dim I_BOTTOM As Integer = 0
        Dim I_RIGHT As Integer = 0

        ' Repainting the main box removes the reversible frame drawn on the previous move before
        ' the new one is drawn.
        CTL_PICTUREBOX.Refresh()

        ' Only rows that are selected, not locked and not deleted are part of the moving group.
        Dim R_ROW() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False and ImgLock = False And CtlSelect = True")

        If 0 < R_ROW.Length Then
            For Each R_ROWITEM As DataRow In R_ROW
                Dim CTL_PICTUREBOX_ITEM As PictureBox = CType(R_ROWITEM.Item(PD_IMAGEDATAwCtlObj), PictureBox)

                If I_TOP > CTL_PICTUREBOX_ITEM.Top Then
                    I_TOP = CTL_PICTUREBOX_ITEM.Top
                End If
                If I_LEFT > CTL_PICTUREBOX_ITEM.Left Then
                    I_LEFT = CTL_PICTUREBOX_ITEM.Left
                End If
                If I_BOTTOM < CTL_PICTUREBOX_ITEM.Bottom Then
                    I_BOTTOM = CTL_PICTUREBOX_ITEM.Bottom
                End If
                If I_RIGHT < CTL_PICTUREBOX_ITEM.Right Then
                    I_RIGHT = CTL_PICTUREBOX_ITEM.Right
                End If
                CTL_PICTUREBOX_ITEM = Nothing
            Next
        End If

        ' A top or left still at its sentinel means no row matched, so nothing is drawn.
        If I_TOP = Integer.MaxValue - 1 OrElse I_LEFT = Integer.MaxValue - 1 Then
            Return
        End If

        '基準となる座標（枠移動時に座標原点となる）
        Dim subjectRectangle As Rectangle = New Rectangle(S_MAINPICTUREBOX.PointToScreen(S_MAINPICTUREBOX.ClientRectangle.Location), S_MAINPICTUREBOX.ClientSize)
        ' Both rectangles are in screen coordinates, because the frame is drawn on the screen;
        ' picBox's client area bounds where the frame may appear.
        Dim targetRectangle As Rectangle = New Rectangle(picBox.PointToScreen(picBox.ClientRectangle.Location), picBox.ClientSize)
        ' The group's bounding box is moved by the cursor offset from S_ORIGINALPOINT and placed
        ' on screen using the main box's origin. With I_LEFT 40, a cursor move of +15 and a main
        ' box at screen X 200, X is 255.
        Dim moveRectangle As Rectangle = New Rectangle(I_LEFT + Cursor.Position.X - S_ORIGINALPOINT.X + subjectRectangle.X, I_TOP + Cursor.Position.Y - S_ORIGINALPOINT.Y + subjectRectangle.Y, I_RIGHT - I_LEFT, I_BOTTOM - I_TOP)

        ' A frame starting left of the target is moved to the target's X. Its width shrinks by the
        ' part cut off, but by no more than the gap between main box and target. With target 150
        ' and subject 100, a frame at 120 loses 30 and one at 90 loses 50.
        If moveRectangle.X < targetRectangle.X Then
            If subjectRectangle.X < targetRectangle.X Then
                If moveRectangle.X > subjectRectangle.X Then
                    moveRectangle.Width -= (targetRectangle.X - moveRectangle.X)
                Else
                    moveRectangle.Width -= (targetRectangle.X - subjectRectangle.X)
                End If
            End If
            moveRectangle.X = targetRectangle.X
        End If
        If moveRectangle.Y < targetRectangle.Y Then
            If subjectRectangle.Y < targetRectangle.Y Then
                If moveRectangle.Y > subjectRectangle.Y Then
                    moveRectangle.Height -= (targetRectangle.Y - moveRectangle.Y)
                Else
                    moveRectangle.Height -= (targetRectangle.Y - subjectRectangle.Y)
                End If
            End If
            moveRectangle.Y = targetRectangle.Y
        End If
        ' The right and bottom edges are cut back to the target's edges, which can leave a zero or
        ' negative size.
        If moveRectangle.X + moveRectangle.Width > targetRectangle.X + targetRectangle.Width Then
            moveRectangle.Width = targetRectangle.X + targetRectangle.Width - moveRectangle.X
        End If
        If moveRectangle.Y + moveRectangle.Height > targetRectangle.Y + targetRectangle.Height Then
            moveRectangle.Height = targetRectangle.Y + targetRectangle.Height - moveRectangle.Y
        End If
        ' Only a frame with positive width and height is drawn, as a dashed reversible outline.
        If 0 < moveRectangle.Width AndAlso 0 < moveRectangle.Height Then
            ControlPaint.DrawReversibleFrame(moveRectangle, Color.Transparent, FrameStyle.Dashed)
        End If
        CTL_PICTUREBOX = Nothing
    End Sub
End Class
