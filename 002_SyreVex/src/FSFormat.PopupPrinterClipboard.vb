' Handles the layout editor's popup menu, its printer setup and its copy, cut and paste of layout
' items. Every item is a row in S_DATATABLE_FORMAT whose CtlObj holds its PictureBox, and whose
' CtlSelect, CtlDelete and ImgLock flags drive each operation here. Editing methods snapshot with
' SrecUndoRedo before changing rows, then call SpictureString and set S_EDITCHECK. Copy and cut
' fill the shared BasConst.PD_DATATABLE_COPY buffer. Paste reads that buffer, and the popup menu
' enables Pasting only while the buffer exists.
Option Explicit On

Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when a control whose name starts with "DmyPic" is dropped on picBox. It clears the
    ''' selection of unlocked items, then appends a new format row, selects it and wires it like
    ''' every other item.
    ''' </summary>
    Private Sub PicboxControladded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles picBox.ControlAdded

        ' In Visual Basic a string compared to Nothing equals it when empty, so controls with no
        ' name are ignored here.
        If e.Control.Name.ToString = Nothing Then Exit Sub
        If "DmyPic" <> e.Control.Name.Substring(0, 6) Then Exit Sub

        SrecUndoRedo()

        Dim drSelect() As DataRow
        ' Only unlocked selected rows are deselected, so a locked item that was selected keeps its
        ' CtlSelect flag.
        drSelect = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")

        For Each fdr As DataRow In drSelect
            Dim SelPicBox As PictureBox = fdr.Item(BasConst.PD_IMAGEDATAwCtlObj)
            RemoveHandler SelPicBox.MouseMove, AddressOf CSFormatPictureBox_MouseMove
            SelPicBox = Nothing
            fdr.Item("CtlSelect") = False
            CSMarkerPictureBox_Delete(fdr)
        Next

        ' Rows.Add fills the new row from the PD_ROWFORMAT value array. The row is appended last,
        ' so its index is Count - 1.
        S_DATATABLE_FORMAT.Rows.Add(BasConst.PD_ROWFORMAT)
        Dim NewRowIdx As Integer = S_DATATABLE_FORMAT.Rows.Count - 1
        Dim nRow As DataRow = S_DATATABLE_FORMAT.Rows(NewRowIdx)
        nRow.Item(BasConst.PD_IMAGEDATAwCtlSelect) = True

        ' Resizing and marker creation run before the handlers are attached, and both read the row
        ' just marked as selected.
        STagetResize(nRow)
        CSMarkerPictureBox_AddNew(nRow)

        Dim PicBox1 As PictureBox = nRow.Item("CtlObj")

        AddHandler PicBox1.MouseDown, AddressOf CSFormatPictureBox_MouseDown
        AddHandler PicBox1.MouseUp, AddressOf CSFormatPictureBox_MouseUp
        AddHandler PicBox1.MouseMove, AddressOf CSFormatPictureBox_MouseMove
        AddHandler PicBox1.PreviewKeyDown, AddressOf PspreviewKeydown
        AddHandler PicBox1.KeyUp, AddressOf PsKeyup

        ' Set here and by every editing method below, so the form knows the layout has unsaved
        ' changes.
        S_EDITCHECK = True

        PicBox1 = Nothing

        SpictureString()


    End Sub

    ''' <summary>
    ''' Builds the popup menu's enabled states from the current non-deleted selection. It first
    ''' gathers per-kind flags over the selected rows, then applies the rules for locked, empty,
    ''' single and multiple selections.
    ''' </summary>
    Private Sub PopmenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popMenu.Opening

        Dim intAsection As Integer = 0
        Dim intBsection As Integer = 0

        Dim intSelectCnt As Integer = 0

        Dim intType As Integer = 0

        Dim bolLabel As Boolean = False
        Dim bolImage As Boolean = False
        Dim bolString As Boolean = False
        Dim bolNumber As Boolean = False

        Dim bolFontSet As Boolean = False
        Dim bolBarcode As Boolean = False
        Dim bolItem As Boolean = False

        Dim bolLock As Boolean = False

        Dim drSelect() As DataRow

        drSelect = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlSelect = True")

        If 0 < drSelect.Length Then

            For Each fdr As DataRow In drSelect

                intSelectCnt = intSelectCnt + 1
                intType = fdr.Item(BasConst.PD_IMAGEDATA_TYPE)

                ' Type 0 counts as a label, type 7 as an image and any other type as an item.
                ' Among items, type 4 is always a string, and type 5 is a string only below DataNo
                ' 300: DataNo 250 gives a string, DataNo 300 does not.
                Select Case intType

                    Case 0
                        bolLabel = True
                    Case 7
                        bolImage = True
                    Case Else

                        bolItem = True

                        Select Case intType

                            Case 4
                                bolString = True
                            Case 5
                                If fdr.Item(BasConst.PD_IMAGEDATA_DATANO) < 300 Then bolString = True

                            Case Else  ' NOP
                        End Select

                        ' Item rows alone set these flags: an ImgAlign value above 3 marks a
                        ' number item, and any nonzero ImgBarType marks a barcode.
                        If 3 < fdr.Item(BasConst.PD_IMAGEDATA_ALIGN) Then bolNumber = True
                        If 0 <> fdr.Item("ImgBarType") Then bolBarcode = True

                End Select

                If fdr.Item("ImgLock") Then bolLock = True

            Next

        End If

        ' A single locked row anywhere in the selection leaves UnLock as the only usable entry.
        If bolLock Then

            For Each fstrip As ToolStripItem In popMenu.Items
                If "UnLock" = fstrip.Name.ToString Then
                    fstrip.Enabled = True
                Else
                    fstrip.Enabled = False
                End If
            Next

        Else

            ' Everything is enabled first, so each case below only has to disable what does not
            ' apply.
            For Each fstrip As ToolStripItem In popMenu.Items
                fstrip.Enabled = True
            Next

            Select Case intSelectCnt

                ' With nothing selected, only Pasting can be enabled, and only when a copy buffer
                ' exists.
                Case 0

                    For Each fstrip As ToolStripItem In popMenu.Items

                        If fstrip.Name.ToString = "Pasting" And BasConst.PD_DATATABLE_COPY IsNot Nothing Then
                            fstrip.Enabled = True
                        Else
                            fstrip.Enabled = False
                        End If

                    Next


                ' For example, one type 5 row with DataNo 250, ImgAlign 2 and ImgBarType 0 enables
                ' Font, Extension and Barcode. It disables StringAdd, Format, Calculation,
                ' ItemChange, GraphicSetting and ImageSetting.
                Case 1

                    popMenu.Items.Item("Align").Enabled = False
                    popMenu.Items.Item("Font").Enabled = Not (bolNumber Or bolImage Or bolBarcode)
                    popMenu.Items.Item("Extension").Enabled = Not (bolNumber Or bolImage)

                    If Not bolString Then
                        popMenu.Items.Item("StringAdd").Enabled = Not (bolNumber Or bolImage)
                        popMenu.Items.Item("Format").Enabled = Not (bolNumber Or bolImage)
                        popMenu.Items.Item("Calculation").Enabled = Not (bolNumber Or bolImage)
                    Else
                        popMenu.Items.Item("StringAdd").Enabled = False
                        popMenu.Items.Item("Format").Enabled = False
                        popMenu.Items.Item("Calculation").Enabled = False
                    End If

                    With popMenu.Items.Item("ItemChange")
                        If bolItem AndAlso Not bolString Then
                            .Enabled = True
                        Else
                            .Enabled = False
                        End If
                    End With

                    popMenu.Items.Item("LabelEdit").Enabled = bolLabel

                    With popMenu.Items.Item("Barcode")
                        If bolNumber Then
                            .Enabled = False
                        Else
                            If bolLabel OrElse bolItem Then
                                .Enabled = True
                            Else
                                .Enabled = False
                            End If
                        End If
                    End With

                    With popMenu.Items.Item("GraphicSetting")
                        If bolNumber Then
                            .Enabled = False
                        Else
                            If bolImage Then
                                .Enabled = True
                            Else
                                .Enabled = False
                            End If
                        End If

                    End With

                    popMenu.Items.Item("ImageSetting").Enabled = bolNumber

                    If BasConst.PD_DATATABLE_COPY Is Nothing Then
                        popMenu.Items.Item("Pasting").Enabled = False
                    Else
                        popMenu.Items.Item("Pasting").Enabled = True
                    End If


                ' For several selected rows, entries not named below keep the enabled state set
                ' above. For example, Font stays enabled unless a barcode is selected.
                Case Else


                    If bolBarcode Then popMenu.Items.Item("Font").Enabled = False

                    popMenu.Items.Item("Align").Enabled = True

                    popMenu.Items.Item("ItemChange").Enabled = False
                    popMenu.Items.Item("Barcode").Enabled = False
                    popMenu.Items.Item("LabelEdit").Enabled = False
                    popMenu.Items.Item("Calculation").Enabled = False

                    ' ImageSetting is enabled only when a number item is selected and no image or
                    ' label is.
                    With popMenu.Items.Item("ImageSetting")
                        If bolNumber Then
                            If bolImage OrElse bolLabel Then
                                .Enabled = False
                            Else
                                .Enabled = True
                            End If
                        Else
                            .Enabled = False
                        End If
                    End With

                    ' GraphicSetting is enabled only when images are selected together with no
                    ' label or item.
                    With popMenu.Items.Item("GraphicSetting")
                        If bolImage Then
                            If bolItem OrElse bolLabel Then
                                .Enabled = False
                            Else
                                .Enabled = True
                            End If
                        Else
                            .Enabled = False
                        End If
                    End With

                    If BasConst.PD_DATATABLE_COPY Is Nothing Then
                        popMenu.Items.Item("Pasting").Enabled = False
                    Else
                        popMenu.Items.Item("Pasting").Enabled = True
                    End If

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Applies the stored printer setting for the given form and setting number to S_PRINTDOC. It
    ''' returns the unmanaged DEVMODE buffer, or IntPtr.Zero when no row or no DriverData exists.
    ''' The caller owns that buffer and must free it with Marshal.FreeHGlobal.
    ''' </summary>
    Private Function LoadPrinterSetting(ByVal intFormNo As Integer, ByVal intSettingNo As Integer) As IntPtr

        Dim tmpPtr As IntPtr = IntPtr.Zero
        Dim sTable As String = "PPPrinter"

        ' List settings are stored in PLPrinter and page settings in PPPrinter. Both tables use
        ' the same columns.
        If S_LISTSETTING Then
            sTable = "PLPrinter"
        End If

        Dim pdt As New DataTable

        BasConst.PD_SQLWORK = "Select * From " & sTable & " Where PFormNo=" & intFormNo & " And SettingNo=" & intSettingNo

        Dim pAdapter As New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)

        pAdapter.Fill(pdt)

        If 0 < pdt.Rows.Count Then
            ' A DBNull or empty DriverData gives "" here, so the whole block is skipped and
            ' S_PRINTDOC keeps its current page settings.
            If Nothing <> pdt.Rows(0).Item("DriverData").ToString Then

                ' Any failure here is ignored; tmpPtr may already be allocated and is still
                ' returned. A failed SetHdevmode (not implemented on Mono) still lets the stored
                ' paper and orientation below be applied.
                Try
                    Dim v_DriverData As Byte() = pdt.Rows(0).Item("DriverData")
                    tmpPtr = Marshal.AllocHGlobal(v_DriverData.Length)
                    Marshal.Copy(v_DriverData, 0, tmpPtr, v_DriverData.Length)
                    S_PRINTDOC.PrinterSettings.SetHdevmode(tmpPtr)
                Catch ex As Exception
                End Try
                Try

                    With S_PRINTDOC.DefaultPageSettings
                        ' Landscape is set only when the stored value reads exactly "1". Any other
                        ' value gives portrait.
                        .Landscape = (pdt.Rows(0).Item("Landscape").ToString = "1")
                        ' For RawKind 256, the paper size is rebuilt from the hard margins plus
                        ' the printable area, all in hundredths of an inch.
                        If .PaperSize.RawKind = 256 Then

                            Dim pw As Single = .HardMarginX + .PrintableArea.X + .PrintableArea.Width
                            Dim ph As Single = .HardMarginY + .PrintableArea.Y + .PrintableArea.Height

                            .PaperSize = New System.Drawing.Printing.PaperSize("楽送ユーザー", pw, ph) With {.RawKind = 256}

                        ' A driver custom size of RawKind 257 is rebuilt the same way but keeps
                        ' the stored paper name.
                        ElseIf .PaperSize.RawKind = 257 AndAlso .PaperSize.Kind = System.Drawing.Printing.PaperKind.Custom Then

                            Dim pw As Single = .HardMarginX + .PrintableArea.X + .PrintableArea.Width
                            Dim ph As Single = .HardMarginY + .PrintableArea.Y + .PrintableArea.Height

                            .PaperSize = New System.Drawing.Printing.PaperSize(pdt.Rows(0).Item("PaperName").ToString, pw, ph) With {.RawKind = 257}

                        ElseIf (.PaperSize.RawKind = PaperKind.Custom AndAlso .PaperSize.PaperName = "custom") OrElse .PaperSize.PaperName <> pdt.Rows(0).Item("PaperName").ToString Then
                            ' Millimetres become hundredths of an inch: 100 mm gives 393.7, which
                            ' becomes 394 when passed to PaperSize's integer width.
                            Dim w As Single = pdt.Rows(0).Item("PaperWidht") / 25.4F * 100.0F
                            Dim h As Single = pdt.Rows(0).Item("PaperHeight") / 25.4F * 100.0F

                            .PaperSize = New System.Drawing.Printing.PaperSize("楽送ユーザー", w, h) With {.RawKind = 256}

                        End If


                    End With

                Catch ex As Exception

                End Try

            End If

        End If

        pdt.Dispose()
        pAdapter.Dispose()

        Return tmpPtr

    End Function

    ''' <summary>
    ''' Lets the user pick a printer setting for this form, then loads the default setting and
    ''' applies it. It then recomputes the paper margins and moves every item's PictureBox to match
    ''' them.
    ''' </summary>
    Private Sub SretPrinter()

        Try

            Dim iFrm As New dSPrinterSettingList With {.CS_FormNo = Me.CS_FormNo, .CS_FormName = Me.CS_FormName}

            If DialogResult.OK = iFrm.ShowDialog(Me) Then

                Dim pdt As New DataTable

                If S_LISTSETTING Then
                    BasConst.PD_SQLWORK = "Select * From PLPrinter Where PFormNo=" & CS_FormNo & " And DefaultCheck=True"
                Else
                    BasConst.PD_SQLWORK = "Select * From PPPrinter Where PFormNo=" & CS_FormNo & " And DefaultCheck=True"
                End If

                Dim pAdapter As New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)

                pAdapter.Fill(pdt)

                ' When the form has no default setting, nothing changes, not even the printer
                ' document.
                If 0 = pdt.Rows.Count Then
                    Exit Sub
                End If

                S_SETTINGNO = pdt.Rows(0).Item("SettingNo").ToString

                ' A fresh PrintDocument is created so that page settings from the previous printer
                ' do not carry over.
                S_PRINTDOC = New System.Drawing.Printing.PrintDocument

                S_PRINTDOC.PrinterSettings.PrinterName = pdt.Rows(0).Item("PrinterName").ToString

                ' Only LoadPrinterSetting's effect on S_PRINTDOC is kept, so the returned DEVMODE
                ' buffer is freed at once.
                Dim hDevMode As IntPtr = LoadPrinterSetting(CS_FormNo, S_SETTINGNO)
                If hDevMode <> IntPtr.Zero Then Marshal.FreeHGlobal(hDevMode)

                S_MAINPICTUREBOX = picCps
                S_PAPERSIZE_HEIGHT = pdt.Rows(0).Item("PaperHeight").ToString
                S_PAPERSIZE_WIDTH = pdt.Rows(0).Item("PaperWidht").ToString
                S_PAPERMARGIN_LEFT = pdt.Rows(0).Item("MarginLeft").ToString
                S_PAPERMARGIN_TOP = pdt.Rows(0).Item("MarginTop").ToString
                ' PD_PIXELSMM is used as millimetres per pixel, so a 10 mm margin at 0.25 gives 40
                ' pixels.
                S_PAPERMARGIN_LEFT_P = CInt(S_PAPERMARGIN_LEFT / BasConst.PD_PIXELSMM_X)
                S_PAPERMARGIN_TOP_P = CInt(S_PAPERMARGIN_TOP / BasConst.PD_PIXELSMM_Y)

                pdt.Dispose()
                pAdapter.Dispose()

                SPaperDisplay()

                SrecUndoRedo()

                Dim fmmx As Single = 1.0F / BasConst.PD_PIXELSMM_X
                Dim fmmy As Single = 1.0F / BasConst.PD_PIXELSMM_Y

                ' Every row is repositioned, deleted ones included, so hidden boxes stay
                ' consistent if an undo brings them back.
                For Each fdr As DataRow In S_DATATABLE_FORMAT.Rows

                    Dim fmbox As PictureBox = fdr.Item(BasConst.PD_IMAGEDATAwCtlObj)
                    Select Case fdr.Item(BasConst.PD_IMAGEDATA_TYPE)

                        ' Lines and squares are placed at their raw millimetre position, with no
                        ' margin offset.
                        Case ConstItemNo.cnsLine, ConstItemNo.cnsSquare

                            fmbox.Location = New Point(fdr.Item(BasConst.PD_IMAGEDATA_LEFT) * fmmx, fdr.Item(BasConst.PD_IMAGEDATA_TOP) * fmmy)

                        Case Else

                            If Not S_LISTSETTING Then
                                ' In page mode, items in section Wkb ignore the margin. All other
                                ' items are shifted by it.
                                If fdr.Item(BasConst.PD_IMAGEDATA_SECTION) = ConstPage.Wkb Then
                                    fmbox.Location = New Point(fdr.Item(BasConst.PD_IMAGEDATA_LEFT) * fmmx, fdr.Item(BasConst.PD_IMAGEDATA_TOP) * fmmy)
                                Else
                                    ' For example, ImgLeft 30 with a 10 mm margin at 0.25 mm per
                                    ' pixel gives (30 + 10) * 4 = 160 pixels.
                                    fmbox.Location = New Point((fdr.Item(BasConst.PD_IMAGEDATA_LEFT) + S_PAPERMARGIN_LEFT) * fmmx, (fdr.Item(BasConst.PD_IMAGEDATA_TOP) + S_PAPERMARGIN_TOP) * fmmy)
                                End If
                            Else
                                fmbox.Location = New Point((fdr.Item(BasConst.PD_IMAGEDATA_LEFT) + S_PAPERMARGIN_LEFT) * fmmx, (fdr.Item(BasConst.PD_IMAGEDATA_TOP) + S_PAPERMARGIN_TOP) * fmmy)
                            End If

                    End Select

                    ' The box's final geometry is written back, so that the row's Ctl columns
                    ' match the new layout.
                    fdr.Item(BasConst.PD_IMAGEDATAwCtlLeft) = fmbox.Left
                    fdr.Item(BasConst.PD_IMAGEDATAwCtlTop) = fmbox.Top
                    fdr.Item(BasConst.PD_IMAGEDATAwCtlWidth) = fmbox.Width
                    fdr.Item(BasConst.PD_IMAGEDATAwCtlHeight) = fmbox.Height

                    fmbox = Nothing

                Next

                SpictureString()

                S_EDITCHECK = True

            End If

        Catch ex As Exception

            ' Err.Description carries the message of the caught exception.
            MsgBox(Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Moves every unlocked selected item to section iSect, which defaults to 0. Nothing is
    ''' recorded for undo when no such item is selected.
    ''' </summary>
    Private Sub SretPerpage(Optional iSect As Integer = 0)

        Dim drSelect() As DataRow

        drSelect = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")

        If drSelect.Length = 0 Then Exit Sub

        SrecUndoRedo()

        For Each fdr As DataRow In drSelect
            fdr.Item(BasConst.PD_IMAGEDATA_SECTION) = iSect
        Next

        SpictureString()

        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' Locks or unlocks the selected items.
    ''' </summary>
    Private Sub SretLock(ByVal bolLock As Boolean)

        Dim drSelect() As DataRow

        ' bolLock.ToString gives True or False, which the filter accepts. Only rows whose lock
        ' differs are picked, so a call that changes nothing records no undo step.
        drSelect = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock <> " & bolLock.ToString & "  And CtlSelect = True")

        If drSelect.Length = 0 Then Exit Sub

        SrecUndoRedo()

        For Each fdr As DataRow In drSelect
            fdr.Item("ImgLock") = bolLock
        Next

        SpictureString()

        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' Shows the dSDummy dialog modally and ignores its result.
    ''' </summary>
    Private Sub SretDummy()

        Dim dmyFRM As New dSDummy With {.StartPosition = FormStartPosition.CenterParent}
        dmyFRM.ShowDialog()

    End Sub

    ''' <summary>
    ''' Copies the unlocked selected rows into the shared copy buffer. Their positions are stored
    ''' relative to the top-left of the group, so paste can rebuild the same arrangement. The layout
    ''' itself is unchanged, so no undo step is recorded.
    ''' </summary>
    Private Sub SretCopy()

        Dim drSelect() As DataRow

        drSelect = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")

        If drSelect.Length = 0 Then Exit Sub

        BasConst.PD_DATATABLE_COPY = New DataTable
        ' Clone copies only the schema, so the buffer starts empty but has every format column.
        BasConst.PD_DATATABLE_COPY = S_DATATABLE_FORMAT.Clone

        Dim nRow As DataRow
        Dim MinTop As Integer, MinLeft As Integer

        For Each fdr As DataRow In drSelect
            nRow = BasConst.PD_DATATABLE_COPY.NewRow
            ' ItemArray copies field values, so CtlObj still points at the live PictureBox. The
            ' loops below read positions from it.
            nRow.ItemArray = fdr.ItemArray
            BasConst.PD_DATATABLE_COPY.Rows.Add(nRow)
        Next

        ' The 999999 start value is lowered to the smallest Top and Left found in the buffer.
        MinTop = 999999
        MinLeft = 999999


        For Each fdr As DataRow In BasConst.PD_DATATABLE_COPY.Rows
            Dim fpict As PictureBox = fdr.Item(BasConst.PD_IMAGEDATAwCtlObj)
            If MinTop > fpict.Top Then MinTop = fpict.Top
            If MinLeft > fpict.Left Then MinLeft = fpict.Left
            fpict = Nothing
        Next

        ' For example, boxes at (120, 80) and (200, 50) give a minimum of (120, 50). Their stored
        ' offsets become (0, 30) and (80, 0).
        For Each fdr As DataRow In BasConst.PD_DATATABLE_COPY.Rows
            Dim fpict As PictureBox = fdr.Item(BasConst.PD_IMAGEDATAwCtlObj)
            fdr.Item(BasConst.PD_IMAGEDATAwCtlTop) = fpict.Top - MinTop
            fdr.Item(BasConst.PD_IMAGEDATAwCtlLeft) = fpict.Left - MinLeft
            fpict = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Works like SretCopy but also removes the originals. They are soft-deleted with CtlDelete,
    ''' and their boxes are hidden, so the rows stay in the table for undo.
    ''' </summary>
    Private Sub SretCut()

        Dim drSelect() As DataRow

        drSelect = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")

        If drSelect.Length = 0 Then Exit Sub

        SrecUndoRedo()

        BasConst.PD_DATATABLE_COPY = New DataTable
        BasConst.PD_DATATABLE_COPY = S_DATATABLE_FORMAT.Clone

        Dim nRow As DataRow
        Dim MinTop As Integer, MinLeft As Integer

        For Each fdr As DataRow In drSelect
            nRow = BasConst.PD_DATATABLE_COPY.NewRow
            ' Values are copied before the flags change, so the buffered rows keep CtlSelect True
            ' and CtlDelete False.
            nRow.ItemArray = fdr.ItemArray
            BasConst.PD_DATATABLE_COPY.Rows.Add(nRow)
            fdr.Item("CtlSelect") = False
            fdr.Item("CtlDelete") = True
            Dim fpict As PictureBox = fdr.Item(BasConst.PD_IMAGEDATAwCtlObj)
            fpict.Visible = False
        Next

        MinTop = 999999
        MinLeft = 999999

        ' Hidden boxes keep their Top and Left, so the offsets match those SretCopy would produce.
        For Each fdr As DataRow In BasConst.PD_DATATABLE_COPY.Rows
            Dim fpict As PictureBox = fdr.Item(BasConst.PD_IMAGEDATAwCtlObj)
            If MinTop > fpict.Top Then MinTop = fpict.Top
            If MinLeft > fpict.Left Then MinLeft = fpict.Left
            fpict = Nothing
        Next

        For Each fdr As DataRow In BasConst.PD_DATATABLE_COPY.Rows
            Dim fpict As PictureBox = fdr.Item(BasConst.PD_IMAGEDATAwCtlObj)
            fdr.Item(BasConst.PD_IMAGEDATAwCtlTop) = fpict.Top - MinTop
            fdr.Item(BasConst.PD_IMAGEDATAwCtlLeft) = fpict.Left - MinLeft
            fpict = Nothing
        Next

        SpictureString()

        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' Pastes the buffered rows below the lowest selected item, keeping their relative offsets. It
    ''' requires PD_DATATABLE_COPY to be set, which the popup menu enforces by disabling Pasting
    ''' otherwise.
    ''' </summary>
    Private Sub SretPasting()

        Dim Xpos As Integer = 0
        Dim Ypos As Integer = 0

        Dim drSelect() As DataRow

        drSelect = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlSelect = True")

        If 0 < drSelect.Length Then

            For Each fdr As DataRow In drSelect

                Dim fpic As PictureBox = fdr.Item(BasConst.PD_IMAGEDATAwCtlObj)
                ' The anchor is the Left and Bottom of the selected box that reaches lowest. With
                ' no selection, the anchor stays at (0, 0).
                If Ypos < fpic.Bottom Then
                    Xpos = fpic.Left
                    Ypos = fpic.Bottom
                End If

                fpic = Nothing
                fdr.Item(BasConst.PD_IMAGEDATAwCtlSelect) = False
                CSMarkerPictureBox_Delete(fdr)

            Next

        End If


        SrecUndoRedo()

        ' The name and Tag of each new box come from the row count at paste time and go up by one
        ' per pasted row.
        Dim ct As Integer = S_DATATABLE_FORMAT.Rows.Count
        Dim addRow As DataRow
        Dim AddPicBox As PictureBox

        For Each fdr As DataRow In BasConst.PD_DATATABLE_COPY.Rows

            addRow = S_DATATABLE_FORMAT.NewRow
            ' Buffered rows carry CtlSelect True, so every pasted item becomes selected and gets
            ' markers.
            addRow.ItemArray = fdr.ItemArray

            AddPicBox = New PictureBox

            AddPicBox.Name = "picImg" & ct

            AddPicBox.Tag = ct

            AddPicBox.BackColor = Color.Transparent
            ' For example, an anchor at (120, 300) and an offset of (80, 0) place the box at (200,
            ' 300).
            AddPicBox.Left = Xpos + fdr.Item(BasConst.PD_IMAGEDATAwCtlLeft)
            AddPicBox.Top = Ypos + fdr.Item(BasConst.PD_IMAGEDATAwCtlTop)
            AddPicBox.Parent = S_MAINPICTUREBOX
            With AddPicBox
                .BringToFront()
            End With

            addRow.Item("CtlName") = AddPicBox.Name
            addRow.Item(BasConst.PD_IMAGEDATAwCtlTag) = ct
            addRow.Item("CtlLeft") = AddPicBox.Left
            addRow.Item("CtlTop") = AddPicBox.Top
            ' Converts the pixel position back to millimetres, removing the margin for items placed
            ' with it; for example, if
            ' PD_PIXELSMM_X is 0.25 and S_RATE is 1, Left 200 with margin 10 gives ImgLeft 40.
            Dim bolNoMargin As Boolean = addRow.Item(BasConst.PD_IMAGEDATA_TYPE) = ConstItemNo.cnsLine OrElse addRow.Item(BasConst.PD_IMAGEDATA_TYPE) = ConstItemNo.cnsSquare _
                OrElse Not S_LISTSETTING AndAlso addRow.Item(BasConst.PD_IMAGEDATA_SECTION) = ConstPage.Wkb
            addRow.Item("ImgLeft") = (AddPicBox.Left * BasConst.PD_PIXELSMM_X / S_RATE) - If(bolNoMargin, 0, S_PAPERMARGIN_LEFT)
            addRow.Item("ImgTop") = (AddPicBox.Top * BasConst.PD_PIXELSMM_Y / S_RATE) - If(bolNoMargin, 0, S_PAPERMARGIN_TOP)

            ' The row gets the new box, replacing the copied reference, so the pasted item no
            ' longer shares the original's PictureBox.
            addRow.Item("CtlObj") = AddPicBox
            S_DATATABLE_FORMAT.Rows.Add(addRow)

            'Add Mark

            STagetResize(addRow)
            CSMarkerPictureBox_AddNew(addRow)

            AddHandler AddPicBox.MouseDown, AddressOf CSFormatPictureBox_MouseDown
            AddHandler AddPicBox.MouseUp, AddressOf CSFormatPictureBox_MouseUp
            AddHandler AddPicBox.PreviewKeyDown, AddressOf PspreviewKeydown
            AddHandler AddPicBox.KeyUp, AddressOf PsKeyup

            ct = ct + 1

        Next

        SpictureString()

        S_EDITCHECK = True


    End Sub

End Class
