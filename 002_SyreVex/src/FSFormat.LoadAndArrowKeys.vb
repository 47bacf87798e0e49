Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prepares the designer before Shown places the items: the form settings SretSave writes back
    ''' (PLTable for a list layout "PLImg…", PPTable otherwise), the paper and 串刺し of the form's
    ''' default printer setting as SretPrinter sets them (the printer's own paper when there is none), the
    ''' paper picture picCps with its mouse and key handlers, the font list, and the function strip
    ''' and pop-up menu from the XML. The main menu stays disabled until the last designer closes.
    ''' </summary>
    Private Sub FSFormat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Font = PD_FONT_POPUP
        FMMain.FncMenu.Enabled = False
        Sfontlist()
        PD_FONTNOTHING = ""
        S_LISTSETTING = CS_FormatTable.StartsWith("PLImg")

        Dim dt As New DataTable
        Using adp As New OleDb.OleDbDataAdapter("Select * From " & If(S_LISTSETTING, "PLTable", "PPTable") & " Where FormNo=" & CS_FormNo, PD_connection_DATA)
            adp.Fill(dt)
        End Using
        If dt.Rows.Count > 0 Then
            With dt.Rows(0)
                If S_LISTSETTING Then
                    Dim sHeights() As String = {"AllHead", "PageHead", "Group1Head", "Group2Head", "Group3Head", "Group4Head", "Group5Head", "Details",
                                                "Group5Foot", "Group4Foot", "Group3Foot", "Group2Foot", "Group1Foot", "PageFoot", "AllFoot"}
                    For i As Integer = 0 To 14
                        S_LISTSECTION_HEIGHT(i) = CSng(Val(.Item(sHeights(i)).ToString))
                    Next
                    For i As Integer = 0 To 4
                        S_LISTSECTION_GROUP(i) = CInt(Val(.Item("Group" & (i + 1) & "Item").ToString))
                        S_LISTSECTION_PAGE(i) = (.Item("Group" & (i + 1) & "Page").ToString = "True")
                        S_LISTSECTION_TOTAL(i) = CInt(Val(.Item("TotalItem" & (i + 1)).ToString))
                    Next
                Else
                    S_FORM_PCOUNT = CInt(Val(.Item("FormPcnt").ToString))
                    S_FORM_UPDATE = (.Item("FormUpdate").ToString = "True")
                    S_FORM_UPDATENAME = .Item("UpdateName").ToString
                    S_FORM_RENBAN = .Item("Renban").ToString
                    S_FORM_NEXTNO = CInt(Val(.Item("NextPrintNo").ToString))
                    S_FORM_NEXTCHECK = (.Item("NextPrintCheck").ToString = "True")
                    S_FORM_CLASS = .Item("Class").ToString
                    S_FORM_REQUIRED = .Item("Required").ToString
                    S_FORM_LINKAGESETTING = CInt(Val(.Item("LinkageSetting").ToString))
                    S_FORM_LINKAGEPRINT = (.Item("OutputPrinter").ToString = "True")
                End If
            End With
        End If

        dt = New DataTable
        Using adp As New OleDb.OleDbDataAdapter("Select * From " & If(S_LISTSETTING, "PLPrinter", "PPPrinter") & " Where PFormNo=" & CS_FormNo & " And DefaultCheck=True", PD_connection_DATA)
            adp.Fill(dt)
        End Using
        S_PRINTDOC = New System.Drawing.Printing.PrintDocument
        If dt.Rows.Count > 0 Then
            S_SETTINGNO = CInt(Val(dt.Rows(0).Item("SettingNo").ToString))
            S_PRINTDOC.PrinterSettings.PrinterName = dt.Rows(0).Item("PrinterName").ToString
            Dim hDevMode As IntPtr = LoadPrinterSetting(CS_FormNo, S_SETTINGNO)
            If hDevMode <> IntPtr.Zero Then System.Runtime.InteropServices.Marshal.FreeHGlobal(hDevMode)
            S_PAPERSIZE_HEIGHT = CSng(Val(dt.Rows(0).Item("PaperHeight").ToString))
            S_PAPERSIZE_WIDTH = CSng(Val(dt.Rows(0).Item("PaperWidht").ToString))
            S_PAPERMARGIN_LEFT = CSng(Val(dt.Rows(0).Item("MarginLeft").ToString))
            S_PAPERMARGIN_TOP = CSng(Val(dt.Rows(0).Item("MarginTop").ToString))
            S_KUSHIZASHI = (dt.Rows(0).Item("Kushizashi").ToString = "True")
        Else
            ' PaperSize is in hundredths of an inch.
            S_PAPERSIZE_HEIGHT = S_PRINTDOC.DefaultPageSettings.PaperSize.Height * 0.254F
            S_PAPERSIZE_WIDTH = S_PRINTDOC.DefaultPageSettings.PaperSize.Width * 0.254F
        End If
        S_PAPERMARGIN_LEFT_P = CInt(S_PAPERMARGIN_LEFT / PD_PIXELSMM_X)
        S_PAPERMARGIN_TOP_P = CInt(S_PAPERMARGIN_TOP / PD_PIXELSMM_Y)
        dt.Dispose()

        S_MAINPICTUREBOX = picCps
        S_MAINPICTUREBOX.BackgroundImageLayout = ImageLayout.None
        S_MAINPICTUREBOX.SetBounds(0, 0, CInt(500 / PD_PIXELSMM_X), CInt(500 / PD_PIXELSMM_Y))
        AddHandler S_MAINPICTUREBOX.MouseUp, AddressOf MainPictureBox_MouseUp
        AddHandler S_MAINPICTUREBOX.PreviewKeyDown, AddressOf PspreviewKeydown
        AddHandler S_MAINPICTUREBOX.KeyUp, AddressOf PsKeyup
        SPaperDisplay()

        PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, "", fncMenu)
        PF_POPMENUSET(popMenu, PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "PopMenu", "Item")
        For Each itm As ToolStripItem In fncMenu.Items
            PS_MENUCLICKSET(itm)
        Next
        For Each itm As ToolStripItem In popMenu.Items
            PS_MENUCLICKSET(itm)
        Next
    End Sub

    ''' <summary>
    ''' Wires a menu item and its sub-items to Fncmenu_Click. Separators and text boxes are skipped.
    ''' </summary>
    Private Sub PS_MENUCLICKSET(ByVal itm As ToolStripItem)
        If Not TypeOf itm Is ToolStripMenuItem Then Exit Sub
        AddHandler itm.Click, AddressOf Fncmenu_Click
        For Each subItm As ToolStripItem In DirectCast(itm, ToolStripMenuItem).DropDownItems
            PS_MENUCLICKSET(subItm)
        Next
    End Sub

    ''' <summary>
    ''' Arrow keys move the selected, unlocked items: each press adds 1 mm (0.1 with Shift, 10 with
    ''' Ctrl) to S_SNGMOVEX/Y and draws the moved selection as a dashed frame; PsKeyup then applies
    ''' the move to the rows. As dRSectionWarifuFormat's PS_PreviewKeyDown.
    ''' </summary>
    Private Sub PspreviewKeydown(sender As Object, e As PreviewKeyDownEventArgs)
        Dim sngMove As Single = 1
        Select Case e.Modifiers
            Case Keys.Shift
                sngMove = 0.1F
            Case Keys.Control
                sngMove = 10
        End Select

        Select Case e.KeyCode
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                S_KEYDOWNCOUNT += 1
                Select Case e.KeyCode
                    Case Keys.Left
                        S_SNGMOVEX -= sngMove
                    Case Keys.Right
                        S_SNGMOVEX += sngMove
                    Case Keys.Up
                        S_SNGMOVEY -= sngMove
                    Case Keys.Down
                        S_SNGMOVEY += sngMove
                End Select

                ' The bounds of the moved selection in mm, margins included except for types 11
                ' and 12; 500 means no row set them.
                Dim sngStartX As Single = 500
                Dim sngStartY As Single = 500
                Dim sngEndX As Single = 0
                Dim sngEndY As Single = 0
                Dim drs() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
                If drs.Length = 0 Then
                    e.IsInputKey = True
                    Exit Sub
                End If
                For Each dr As DataRow In drs
                    Dim sngLeft As Single = Math.Max(0, DirectCast(dr(PD_IMAGEDATA_LEFT), Single) + S_SNGMOVEX)
                    Dim sngTop As Single = Math.Max(0, DirectCast(dr(PD_IMAGEDATA_TOP), Single) + S_SNGMOVEY)
                    If DirectCast(dr(PD_IMAGEDATA_TYPE), Integer) <> VP.CtlID.Image AndAlso DirectCast(dr(PD_IMAGEDATA_TYPE), Integer) <> VP.CtlID.Freename Then
                        sngLeft += S_PAPERMARGIN_LEFT
                        sngTop += S_PAPERMARGIN_TOP
                    End If
                    sngStartX = Math.Min(sngStartX, sngLeft)
                    sngStartY = Math.Min(sngStartY, sngTop)
                    sngEndX = Math.Max(sngEndX, sngLeft + DirectCast(dr(PD_IMAGEDATA_WIDTH), Single))
                    sngEndY = Math.Max(sngEndY, sngTop + DirectCast(dr(PD_IMAGEDATA_HEIGHT), Single))
                Next
                If sngStartX = 500 OrElse sngStartY = 500 Then Exit Sub

                ' The frame is drawn by inversion, so the picture is repainted on every second
                ' press to clear the earlier frames.
                If S_KEYDOWNCOUNT Mod 2 = 0 Then S_MAINPICTUREBOX.Refresh()
                Dim sngRasterX As Single = 1 / PD_PIXELSMM_X * S_RATE
                Dim sngRasterY As Single = 1 / PD_PIXELSMM_Y * S_RATE
                Dim ptBase As Point = S_MAINPICTUREBOX.PointToScreen(S_MAINPICTUREBOX.ClientRectangle.Location)
                Dim rctFrame As New Rectangle(CInt(sngStartX * sngRasterX) + ptBase.X, CInt(sngStartY * sngRasterY) + ptBase.Y,
                                              CInt((sngEndX - sngStartX) * sngRasterX), CInt((sngEndY - sngStartY) * sngRasterY))
                ControlPaint.DrawReversibleFrame(rctFrame, Color.Transparent, FrameStyle.Dashed)
                S_EDITCHECK = True
                e.IsInputKey = True
        End Select
    End Sub

End Class
