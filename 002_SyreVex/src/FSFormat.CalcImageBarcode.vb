' Implements the form's edit commands for layout items: calculation expressions, adding an image,
' image settings, barcode settings, moving items up the ImgZOrder sequence, and deletion. The
' settings commands select rows of S_DATATABLE_FORMAT that are not deleted, not locked and
' selected. They copy their values into the shared PD_PRINTIMAGE_SET, open a dialog that works on
' that shared state, and on OK write it back to every selected row. Each command calls
' SrecUndoRedo before it changes any row, and ends by calling SpictureString and setting
' S_EDITCHECK to True. Sizes are kept both as screen pixels in the Ctl columns and as millimetres,
' converted with the mm-per-pixel factors PD_PIXELSMM_X/Y and the zoom S_RATE.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

#Region "流用計算"
    ''' <summary>
    ''' Applies one calculation expression to every selected unlocked item. With one row, the dialog
    ''' sees that row's type, digits, field number and expression. With several rows, the expression
    ''' starts empty, and sDATATYPE becomes 0 when the rows' types differ.
    ''' </summary>
    Private Sub SretCalculation()
        Dim WrCount As Integer
        Dim WdRows As DataRow()
        Dim Wskisu As String


        ' Locked and deleted items are excluded, so they are never altered; an empty selection
        ' returns before the dialog opens.
        WdRows = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        If WdRows.Length = 0 Then Exit Sub

        With PD_PRINTIMAGE_SET
            WrCount = 0
            For Each r In WdRows
                WrCount += 1
                If WrCount = 1 Then
                    .sDATATYPE = r(PD_IMAGEDATA_TYPE)
                    .sLENG = r(PD_IMAGEDATAwDigit)
                    .sFILDSNO = r(PD_IMAGEDATA_DATANO)
                    .sCALCULATION = r(PD_IMAGEDATA_SIKI).ToString
                Else
                    If .sDATATYPE <> r(PD_IMAGEDATA_TYPE) Then
                        .sDATATYPE = 0
                    End If
                    ' Any second row clears sCALCULATION, so a multi-row edit never pre-fills an
                    ' expression.
                    .sCALCULATION = Nothing
                End If
            Next
        End With

        'イメージ設定表示
        Dim dSCulcu As New dSCalculation

        ' The dialog receives the format table and the form caption before ShowDialog.
        dSCulcu.csImgTbl = CS_FormatTable
        dSCulcu.Tag = MyBase.Text

        ' Rows change only on OK; on Cancel, SrecUndoRedo is never reached and nothing is written.
        If Windows.Forms.DialogResult.OK = dSCulcu.ShowDialog Then

            'ステータス更新
            SrecUndoRedo()

            Dim intWidth As Integer = 0
            Dim intHight As Integer = 0
            ' Dividing the mm-per-pixel factor by the zoom turns on-screen pixels back into
            ' millimetres, e.g. PD_PIXELSMM_X = 0.25 and S_RATE = 2 make a 100-pixel-wide control
            ' 12.5 mm.
            Dim WsngPIXELSMM_X As Single = PD_PIXELSMM_X / S_RATE
            Dim WsngPIXELSMM_Y As Single = PD_PIXELSMM_Y / S_RATE
            Dim WsngPIXELSMM_S As Single = 1 / PD_PIXELSMM_X

            Wskisu = ""
            For Each r As DataRow In WdRows
                With PD_PRINTIMAGE_SET
                    ' VB string equality treats Nothing and "" alike, so this branch handles both
                    ' a cleared and a never-filled expression: it reverts the old expression's
                    ' effects, then empties the stored expression.
                    If Nothing = .sCALCULATION Then
                        'クリア設定
                        If Nothing <> r(PD_IMAGEDATA_SIKI).ToString Then
                            Wskisu = r(PD_IMAGEDATA_SIKI).ToString
                            If Wskisu.Contains("複行") Then
                                ' Reverting a multi-line expression flips the line number's sign
                                ' back and rewrites the text's trailing bracket with it, e.g. line
                                ' -3 with text "X[A]" becomes 3 and "X[3]". The text must contain
                                ' "[", or LastIndexOf returns -1 and Substring throws.
                                r(PD_IMAGEDATA_LINENO) = CInt(r(PD_IMAGEDATA_LINENO)) * -1
                                S_NAM = r(PD_IMAGEDATA_TEXT).ToString
                                S_NAM = S_NAM.Substring(0, S_NAM.LastIndexOf("[")).ToString & "[" & CInt(r(PD_IMAGEDATA_LINENO)).ToString & "]"
                                r(PD_IMAGEDATA_TEXT) = S_NAM
                            ElseIf Wskisu.Contains("ダミー") Then
                                ' Leaving a dummy expression sets the item type back to 1 and
                                ' recomputes the width from the row's font and digit count.
                                r(PD_IMAGEDATA_TYPE) = 1
                                r(PD_IMAGEDATA_WIDTH) = PF_GETWIDTHMM_STRING(r(PD_IMAGEDATAwFont), "", r(PD_IMAGEDATAwDigit))
                            End If
                        End If
                        r(PD_IMAGEDATA_SIKI) = ""
                    Else
                        '複行コントロール設定
                        If (.sCALCULATION).Contains("複行") Then
                            ' Entering multi-line mode negates the line number and replaces the
                            ' bracketed suffix with "[A]"; the sign is flipped again when the
                            ' expression is later cleared or replaced.
                            r(PD_IMAGEDATA_LINENO) = CInt(r(PD_IMAGEDATA_LINENO)) * -1
                            S_NAM = r(PD_IMAGEDATA_TEXT).ToString
                            S_NAM = S_NAM.Substring(0, S_NAM.LastIndexOf("[")).ToString & "[A]"
                            r(PD_IMAGEDATA_TEXT) = S_NAM
                            r(PD_IMAGEDATA_SIKI) = .sCALCULATION
                            'ダミーコントロール設定
                        ElseIf (.sCALCULATION).Contains("ダミー") Then
                            ' A dummy expression sets type 6 and reads the three characters at
                            ' index 4 to 6 as an integer scaled by 0.1, e.g. "150" gives 15.0. The
                            ' expression must be at least seven characters long with digits there,
                            ' or Substring or Parse throws.
                            r(PD_IMAGEDATA_TYPE) = 6
                            r(PD_IMAGEDATA_WIDTH) = Integer.Parse((.sCALCULATION).Substring(4, 3)) * 0.1F
                        Else
                            ' Switching from a multi-line or dummy expression to any other
                            ' expression first reverts those effects, in the same way as the clear
                            ' branch.
                            If Nothing <> r(PD_IMAGEDATA_SIKI).ToString Then
                                Wskisu = r(PD_IMAGEDATA_SIKI).ToString
                                If Wskisu.Contains("複行") Then
                                    r(PD_IMAGEDATA_LINENO) = CInt(r(PD_IMAGEDATA_LINENO)) * -1L
                                    S_NAM = r(PD_IMAGEDATA_TEXT).ToString
                                    S_NAM = S_NAM.Substring(0, S_NAM.LastIndexOf("[")).ToString & "[" & r(PD_IMAGEDATA_LINENO).ToString & "]"
                                    r(PD_IMAGEDATA_TEXT) = S_NAM
                                ElseIf Wskisu.Contains("ダミー") Then
                                    r(PD_IMAGEDATA_TYPE) = 1
                                    r(PD_IMAGEDATA_WIDTH) = PF_GETWIDTHMM_STRING(r(PD_IMAGEDATAwFont), "", r(PD_IMAGEDATAwDigit))
                                End If
                            End If
                        End If
                        'その他コントロール設定
                        r(PD_IMAGEDATA_SIKI) = .sCALCULATION
                    End If

                End With

                'イメージ設定
                Call STagetResize(r)
                ' The control is resized and its markers moved before its size is read back,
                ' because the stored sizes below come from the control afterwards.
                Call CSMarkerPictureBox_Move(r)

                With CType(r(PD_IMAGEDATAwCtlObj), PictureBox)
                    intHight = .Height
                    intWidth = .Width
                End With

                ' The pixel size is cached and the millimetre size recomputed from it, overwriting
                ' any width written earlier in this loop.
                r(PD_IMAGEDATAwCtlHeight) = intHight
                r(PD_IMAGEDATAwCtlWidth) = intWidth
                r(PD_IMAGEDATA_HEIGHT) = intHight * WsngPIXELSMM_Y
                r(PD_IMAGEDATA_WIDTH) = intWidth * WsngPIXELSMM_X

                'ツールチップ
                ToolTip1.SetToolTip(CType(r(PD_IMAGEDATAwCtlObj), PictureBox), FgetTooltip(r))

            Next

            With PD_PRINTIMAGE_SET
                ' Runs once, after all rows are updated, rather than once per row.
                Call SpictureString()
            End With

            S_EDITCHECK = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Adds an image file as a new, solely selected item at the layout's top-left corner. Its size
    ''' is the image's pixel size converted to mm, or the full paper size when the image exceeds the
    ''' paper at the printer resolution.
    ''' </summary>
    Private Sub SretImageadd()
        Dim strFolderPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory)

        Dim OpenFileDialog1 As New OpenFileDialog

        With OpenFileDialog1
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "イメージファイル(*.bmp,*.jpg,*.png,*.gif)|*.bmp;*.jpg;*.png;*.gif"
            .InitialDirectory = strFolderPath
        End With

        ' Cancel exits before SrecUndoRedo, so nothing is recorded or changed.
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        'ステータス更新
        SrecUndoRedo()

        Dim RdSelectRow As DataRow()
        RdSelectRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlSelect = True")

        ' Every selected row is deselected and its markers removed, locked ones included, since this
        ' filter does not test ImgLock; only the new image stays selected.
        If 0 < RdSelectRow.Length Then
            For Each r In RdSelectRow
                r(PD_IMAGEDATAwCtlSelect) = False
                CSMarkerPictureBox_Delete(r)
            Next
        End If

        Dim intRow As Integer = 0
        Dim intTag As Integer = 0
        Dim rPrintImage As PC_PRINTIMAGE_CONTEXT = Nothing
        Dim rCntrPictureBox As New PictureBox
        Dim rCntrSize As New Size(4, 4)
        Dim rCntrBorderColor As Color = Color.Red
        rCntrPictureBox.BackColor = Color.Transparent
        rCntrPictureBox.BorderStyle = BorderStyle.None

        '行追加
        Dim rAddImageRow As DataRow = S_DATATABLE_FORMAT.NewRow
        ' Every added image gets these same fixed type, data number, graphic type and alignment
        ' values.
        rAddImageRow(PD_IMAGEDATA_TYPE) = 11
        rAddImageRow(PD_IMAGEDATA_DATANO) = 0
        rAddImageRow(PD_IMAGEDATA_BITMAPFILE) = OpenFileDialog1.FileName.ToString
        rAddImageRow(PD_IMAGEDATA_TOP) = 0
        rAddImageRow(PD_IMAGEDATA_LEFT) = 0
        rAddImageRow(PD_IMAGEDATA_GRAPHICTYPE) = 9
        rAddImageRow(PD_IMAGEDATA_ALIGN) = 6
        ' The file is loaded only to read its pixel size, and is disposed right after so the lock
        ' that Image.FromFile holds on it is released.
        Dim prImage As Image = Image.FromFile(OpenFileDialog1.FileName.ToString())

        ' PaperSize is in hundredths of an inch, so ×0.01 gives inches and ×PD_SIZE_DPIX gives
        ' printer pixels, e.g. 827 at 300 dpi is about 2481 pixels. If either dimension of the
        ' image is larger, both sides take the paper size.
        If S_PRINTDOC.PrinterSettings.DefaultPageSettings.PaperSize.Width * 0.01F * PD_SIZE_DPIX < prImage.Size.Width Or S_PRINTDOC.PrinterSettings.DefaultPageSettings.PaperSize.Height * 0.01F * PD_SIZE_DPIY < prImage.Size.Height Then
            ' Hundredths of an inch ×0.01 ×25.4 gives millimetres, e.g. 827 becomes about 210.06
            ' mm; the image's aspect ratio is not kept.
            rAddImageRow(PD_IMAGEDATA_HEIGHT) = S_PRINTDOC.PrinterSettings.DefaultPageSettings.PaperSize.Height * 0.01F * 25.4F
            rAddImageRow(PD_IMAGEDATA_WIDTH) = S_PRINTDOC.PrinterSettings.DefaultPageSettings.PaperSize.Width * 0.01F * 25.4F
            rAddImageRow(PD_IMAGEDATA_BITMAPHEIGHT) = CSng(rAddImageRow(PD_IMAGEDATA_HEIGHT))
            rAddImageRow(PD_IMAGEDATA_BITMAPWIDTH) = CSng(rAddImageRow(PD_IMAGEDATA_WIDTH))
        Else
            ' Pixel count times mm-per-pixel gives millimetres; the bitmap size columns start
            ' equal to the item size in both branches.
            rAddImageRow(PD_IMAGEDATA_HEIGHT) = prImage.Size.Height * PD_PIXELSMM_Y
            rAddImageRow(PD_IMAGEDATA_WIDTH) = prImage.Size.Width * PD_PIXELSMM_X
            rAddImageRow(PD_IMAGEDATA_BITMAPHEIGHT) = CSng(rAddImageRow(PD_IMAGEDATA_HEIGHT))
            rAddImageRow(PD_IMAGEDATA_BITMAPWIDTH) = CSng(rAddImageRow(PD_IMAGEDATA_WIDTH))
        End If

        prImage.Dispose()
        ' The screen size divides millimetres by mm-per-pixel and multiplies by the zoom, the
        ' inverse of the conversion used when sizes are read back.
        rCntrPictureBox.Size = New Size(CInt(CSng(rAddImageRow(PD_IMAGEDATA_WIDTH)) / PD_PIXELSMM_X * S_RATE), CInt(CSng(rAddImageRow(PD_IMAGEDATA_HEIGHT)) / PD_PIXELSMM_Y * S_RATE))
        rAddImageRow(PD_IMAGEDATAwFont) = New Font("メイリオ", 11)

        ' The tag and name use the row count before the new row is added, e.g. 12 rows give
        ' "picImg12" with tag 12. Deleted rows stay in the table, so counts are not reused.
        intTag = S_DATATABLE_FORMAT.Rows.Count
        rCntrPictureBox.Name = "picImg" & intTag.ToString
        rAddImageRow("CtlName") = rCntrPictureBox.Name
        rCntrPictureBox.Tag = intTag
        rAddImageRow(PD_IMAGEDATAwCtlTag) = intTag
        rCntrPictureBox.BackgroundImageLayout = ImageLayout.Center
        rCntrPictureBox.Location = New Point(0, 0)
        ' Parenting to S_MAINPICTUREBOX places the control on the canvas at 0,0, and the Ctl
        ' geometry cached next reflects that.
        rCntrPictureBox.Parent = S_MAINPICTUREBOX
        rAddImageRow(PD_IMAGEDATAwCtlObj) = rCntrPictureBox

        rAddImageRow(PD_IMAGEDATAwCtlLeft) = rCntrPictureBox.Left
        rAddImageRow(PD_IMAGEDATAwCtlTop) = rCntrPictureBox.Top
        rAddImageRow(PD_IMAGEDATAwCtlHeight) = rCntrPictureBox.Height
        rAddImageRow(PD_IMAGEDATAwCtlWidth) = rCntrPictureBox.Width
        ' The new row ends up as the only selected one, because every earlier selection was
        ' cleared above.
        rAddImageRow(PD_IMAGEDATAwCtlSelect) = True
        ' The row must be in the table before STagetResize and marker creation are called with it.
        S_DATATABLE_FORMAT.Rows.Add(rAddImageRow)

        Call STagetResize(rAddImageRow)

        Call CSMarkerPictureBox_AddNew(rAddImageRow)

        ' SretDelete detaches handlers when an item is deleted.
        AddHandler rCntrPictureBox.MouseDown, AddressOf CSFormatPictureBox_MouseDown
        AddHandler rCntrPictureBox.MouseUp, AddressOf CSFormatPictureBox_MouseUp
        AddHandler rCntrPictureBox.PreviewKeyDown, AddressOf PspreviewKeydown
        AddHandler rCntrPictureBox.KeyUp, AddressOf PsKeyup

        With PD_PRINTIMAGE_SET
            Call SpictureString()

        End With

        S_EDITCHECK = True

    End Sub

#Region "イメージ設定"
    ''' <summary>
    ''' Opens the image settings dialog for the selected unlocked items, pre-filled from the first
    ''' row. A field whose value differs across rows gets a marker instead: &amp;HFF for type,
    ''' &amp;H9 for alignment, -1 for the others. Auto-set always comes from the first row.
    ''' </summary>
    Private Sub SretImagesetting()
        Dim WrCount As Integer
        Dim WdRows As DataRow()
        Dim WblnSet1 As Boolean = True
        Dim WblnSet2 As Boolean = True
        Dim WblnSet3 As Boolean = True
        Dim WblnSet4 As Boolean = True
        Dim WblnSet5 As Boolean = True
        Dim WblnSet6 As Boolean = True
        Dim WblnSet7 As Boolean = True


        WdRows = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        If WdRows.Length = 0 Then Exit Sub

        With PD_PRINTIMAGE_SET
            WrCount = 0
            For Each r In WdRows
                WrCount += 1
                If WrCount = 1 Then
                    .sDATATYPE = r(PD_IMAGEDATA_TYPE)
                    .sALIGNMENT = r(PD_IMAGEDATA_ALIGN)
                    .sANGLE = r(PD_IMAGEDATA_KAKUDO)
                    .sIMAGEHEIGHT = r(PD_IMAGEDATA_BITMAPHEIGHT)
                    .sIMAGEWIDTH = r(PD_IMAGEDATA_BITMAPWIDTH)
                    .sAUTOSET = r(PD_IMAGEDATA_AUTOSET)
                    .sRECTWIDTH = r(PD_IMAGEDATA_WIDTH)
                    .sRECTHEIGHT = r(PD_IMAGEDATA_HEIGHT)
                Else
                    If .sDATATYPE <> r(PD_IMAGEDATA_TYPE) Then
                        WblnSet1 = False
                    End If
                    If .sALIGNMENT <> r(PD_IMAGEDATA_ALIGN) Then
                        WblnSet2 = False
                    End If
                    If .sANGLE <> r(PD_IMAGEDATA_KAKUDO) Then
                        WblnSet3 = False
                    End If
                    If .sIMAGEHEIGHT <> r(PD_IMAGEDATA_BITMAPHEIGHT) Then
                        WblnSet4 = False
                    End If
                    If .sIMAGEWIDTH <> r(PD_IMAGEDATA_BITMAPWIDTH) Then
                        WblnSet5 = False
                    End If
                    If .sRECTHEIGHT <> r(PD_IMAGEDATA_HEIGHT) Then
                        WblnSet6 = False
                    End If
                    If .sRECTWIDTH <> r(PD_IMAGEDATA_WIDTH) Then
                        WblnSet7 = False
                    End If
                End If
            Next

            ' E.g. two rows with angles 0 and 90 clear WblnSet3, so sANGLE becomes -1.
            If WblnSet1 = False Then
                .sDATATYPE = &HFF
            End If
            If WblnSet2 = False Then
                .sALIGNMENT = &H9
            End If
            If WblnSet3 = False Then
                .sANGLE = -1
            End If
            If WblnSet4 = False Then
                .sIMAGEHEIGHT = -1
            End If
            If WblnSet5 = False Then
                .sIMAGEWIDTH = -1
            End If
            If WblnSet6 = False Then
                .sRECTHEIGHT = -1
            End If
            If WblnSet7 = False Then
                .sRECTWIDTH = -1
            End If
        End With

        'イメージ設定表示
        Dim dSImage As New dSImage
        dSImage.Tag = MyBase.Text

        If Windows.Forms.DialogResult.OK = dSImage.ShowDialog Then

            'ステータス更新
            SrecUndoRedo()

            Dim WintWidth As Integer = 0
            Dim WintHeight As Integer = 0
            Dim WsngPIXELSMM_X As Single = PD_PIXELSMM_X / S_RATE
            Dim WsngPIXELSMM_Y As Single = PD_PIXELSMM_Y / S_RATE

            For Each r In WdRows

                With PD_PRINTIMAGE_SET
                    '項目編集
                    If .sDATATYPE <> &HFF Then
                        r(PD_IMAGEDATA_TYPE) = .sDATATYPE
                    End If

                    r(PD_IMAGEDATA_ALIGN) = .sALIGNMENT
                    If .sANGLE <> -1 Then
                        r(PD_IMAGEDATA_KAKUDO) = .sANGLE
                    End If
                    r(PD_IMAGEDATA_BITMAPHEIGHT) = .sIMAGEHEIGHT
                    r(PD_IMAGEDATA_BITMAPWIDTH) = .sIMAGEWIDTH
                    r(PD_IMAGEDATA_AUTOSET) = .sAUTOSET

                    ' An auto-set value of 4 leaves the item's rectangle size alone; any other
                    ' value applies the dialog's height and width before the resize.
                    If 4 <> .sAUTOSET Then
                        r(PD_IMAGEDATA_HEIGHT) = .sRECTHEIGHT
                        r(PD_IMAGEDATA_WIDTH) = .sRECTWIDTH
                    End If

                End With
                'イメージ設定
                Call STagetResize(r)
                Call CSMarkerPictureBox_Move(r)
                With CType(r(PD_IMAGEDATAwCtlObj), PictureBox)
                    WintHeight = .Height
                    WintWidth = .Width
                End With

                ' The final sizes come from the resized control and replace the rectangle size
                ' written above; here the height is set through its column name.
                r("CtlHeight") = WintHeight
                r(PD_IMAGEDATAwCtlWidth) = WintWidth

                r(PD_IMAGEDATA_WIDTH) = WintWidth * WsngPIXELSMM_X
                r(PD_IMAGEDATA_HEIGHT) = WintHeight * WsngPIXELSMM_Y
            Next

            '内容へ反映
            Call SpictureString()

            S_EDITCHECK = True
        End If
    End Sub
#End Region


#Region "バーコード設定"
    ''' <summary>
    ''' Shows barcode settings for the selected unlocked items and writes the result to all of them.
    ''' Each row overwrites the shared settings in turn, so the dialog opens with the last selected
    ''' row's values.
    ''' </summary>
    Private Sub SretBarcode()
        Dim WdRows As DataRow()

        WdRows = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        If WdRows.Length = 0 Then Exit Sub

        For Each r In WdRows
            With PD_PRINTIMAGE_SET
                .sBARTYPE = r(PD_IMAGEDATA_BARTYPE)
                .sBARROTATE = r(PD_IMAGEDATA_BARROTATET)
                .sBARCHECKSET = r(PD_IMAGEDATA_BARCHECKSET)
                .sBARMESSAGESET = r(PD_IMAGEDATA_BARMESSAGESET)
                .sBARCHARHEIGHT = r(PD_IMAGEDATA_BARCHARHEIGHT)
                .sBARCHARGAP = r(PD_IMAGEDATA_BARCHARGAP)
                .sBARFlATHEIGHT = r(PD_IMAGEDATA_BARFLATHEIGHT)
                .sBARCODE128START = r(PD_IMAGEDATA_BARCODE128START)
                .sBARITFSHOWBEARER = r(PD_IMAGEDATA_BARITFSHOWBEARER)
                .sBARNW7CHECKSUM = r(PD_IMAGEDATA_BARNW7CHECKSUM)
                .sBARQRMODEL = r(PD_IMAGEDATA_BARQRMODEL)
                .sBARQRLEVEL = r(PD_IMAGEDATA_BARQRLEVEL)
                .sBARQRVERSION = r(PD_IMAGEDATA_BARQRVERSION)
                .sBARQRMASK = r(PD_IMAGEDATA_BARQRMASK)
                .sBARHEIGHT = r(PD_IMAGEDATA_BARHEIGHT)
                .sBARELEMENTWIDTH = r(PD_IMAGEDATA_BARELEMENTWIDTH)
                ' Black ratio is parsed from its text form, so a value that is not integer text
                ' throws here, before the dialog opens.
                .sBARBLACKRATIO = Integer.Parse(r(PD_IMAGEDATA_BARBLACKRATIO).ToString)
                .sBARWIDTH = r(PD_IMAGEDATA_BARWIDTH)
                .sBARBARRATIO = r(PD_IMAGEDATA_BARBARRATIO)
                .sBARSTARTSTOP = r(PD_IMAGEDATA_BARSTARTSTOP).ToString
                .sBARYUBINPOINT = r(PD_IMAGEDATA_BARYUBINPOINT)

                ' With bar type 0, the check, message and flat-height flags are forced to 2;
                ' otherwise a 0 flag becomes 1 and nonzero flags are kept.
                If 0 = .sBARTYPE Then
                    '設定済み
                    .sBARCHECKSET = 2
                    .sBARMESSAGESET = 2
                    .sBARFlATHEIGHT = 2
                Else
                    '設定クリア
                    If 0 = .sBARCHECKSET Then
                        .sBARCHECKSET = 1
                    End If
                    If 0 = .sBARMESSAGESET Then
                        .sBARMESSAGESET = 1
                    End If
                    If 0 = .sBARFlATHEIGHT Then
                        .sBARFlATHEIGHT = 1
                    End If

                End If
            End With
        Next

        'バーコード設定表示
        Dim dSBarCode As New dSBarCode
        dSBarCode.Tag = Me.Text

        ' Unlike the other settings commands, nothing is resized here; each row's markers are
        ' removed and the barcode fields are written by column name.
        If Windows.Forms.DialogResult.OK = dSBarCode.ShowDialog Then
            Dim WintWidth As Integer = 0
            Dim WintHeight As Integer = 0
            Dim WsngPIXELSMM_X As Single = PD_PIXELSMM_X / S_RATE
            Dim WsngPIXELSMM_Y As Single = PD_PIXELSMM_Y / S_RATE

            'ステータス更新
            SrecUndoRedo()

            'イメージ設定
            For Each r In WdRows
                CSMarkerPictureBox_Delete(r)

                With PD_PRINTIMAGE_SET
                    ' All 21 values go to every selected row, so a multi-selection ends up with
                    ' identical barcode settings.
                    r("ImgBarType") = .sBARTYPE
                    r("ImgBarRotate") = .sBARROTATE
                    r("ImgBarCheckSet") = .sBARCHECKSET
                    r("ImgBarMessageSet") = .sBARMESSAGESET
                    r("ImgBarFlatHeight") = .sBARFlATHEIGHT
                    r("ImgBarCode128Start") = .sBARCODE128START
                    r("ImgBarItfShowBearer") = .sBARITFSHOWBEARER
                    r("ImgBarNw7Checksum") = .sBARNW7CHECKSUM
                    r("ImgBarQRModel") = .sBARQRMODEL
                    r("ImgBarQRLevel") = .sBARQRLEVEL
                    r("ImgBarQRVersion") = .sBARQRVERSION
                    r("ImgBarQRMask") = .sBARQRMASK
                    r("ImgBarHeight") = .sBARHEIGHT
                    r("ImgBarElementWidth") = .sBARELEMENTWIDTH
                    r("ImgBarBlackRatio") = .sBARBLACKRATIO
                    r("ImgBarWidth") = .sBARWIDTH
                    r("ImgBarBarRatio") = .sBARBARRATIO
                    r("ImgBarCharGap") = .sBARCHARGAP
                    r("ImgBarCharHeight") = .sBARCHARHEIGHT
                    r("ImgBarStartStop") = .sBARSTARTSTOP
                    r("ImgBarYubinPoint") = .sBARYUBINPOINT

                End With
            Next

            '内容へ反映
            Call SpictureString()

            S_EDITCHECK = True
        End If
    End Sub
#End Region


#Region "手前"
    ''' <summary>
    ''' Moves the selected unlocked items to the top of the ImgZOrder sequence while keeping their
    ''' relative order. Sorted by ImgZOrder, they get numbers starting at the table's row count,
    ''' which sort after indices already renumbered below that count. All undeleted rows are then
    ''' renumbered from 0.
    ''' </summary>
    Private Sub SretRear()
        Dim intindex As Integer = S_DATATABLE_FORMAT.Rows.Count
        Dim Rows As DataRow() = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True", "ImgZOrder")
        If Rows.Length = 0 Then Exit Sub
        'ステータス更新
        SrecUndoRedo()

        ' E.g. five rows with orders 0 to 4 and rows 1 and 3 selected: the selected rows become 5
        ' and 6, then renumbering gives the others 0, 1, 2 and the selected ones 3 and 4.
        For Each r In Rows
            r("ImgZOrder") = intindex
            intindex = intindex + 1
            ' SendToBack moves each PictureBox behind its siblings, so in ascending order the last
            ' one handled ends backmost among the controls.
            CType(r(PD_IMAGEDATAwCtlObj), PictureBox).SendToBack()
        Next

        intindex = 0
        ' Only undeleted rows are renumbered, which keeps their indices contiguous; deleted rows
        ' keep their old values.
        Rows = S_DATATABLE_FORMAT.Select("CtlDelete = False", "ImgZOrder")
        For Each r In Rows
            r("ImgZOrder") = intindex
            intindex = intindex + 1
        Next

        '内容へ反映
        Call SpictureString()

        S_EDITCHECK = True
    End Sub
#End Region


#Region "削除"
    ''' <summary>
    ''' Soft-deletes the selected unlocked items after a confirmation whose text comes from the
    ''' message XML. Rows stay in the table with CtlDelete set, so this form's Select filters skip
    ''' them, and their controls are hidden and unhooked rather than disposed.
    ''' </summary>
    Private Sub SretDelete()
        Dim Rows As DataRow() = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        If Rows.Length = 0 Then Exit Sub

        ' Only a No answer cancels; any other return value goes on with the delete.
        If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "PopMenu", "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
            Exit Sub
        End If

        'ステータス更新
        SrecUndoRedo()

        '削除表示
        For Each r In Rows
            ' The row is flagged first, then its selection markers are removed and its control is
            ' hidden.
            r("CtlDelete") = True   'DELETE設定
            CSMarkerPictureBox_Delete(r)
            With CType(r(PD_IMAGEDATAwCtlObj), PictureBox)
                .Visible = False
                RemoveHandler .MouseDown, AddressOf CSFormatPictureBox_MouseDown
                RemoveHandler .MouseUp, AddressOf CSFormatPictureBox_MouseUp
                RemoveHandler .MouseMove, AddressOf CSFormatPictureBox_MouseMove
                RemoveHandler .PreviewKeyDown, AddressOf PspreviewKeydown
            End With
        Next

        '内容へ反映
        Call SpictureString()

        S_EDITCHECK = True

    End Sub
#End Region


End Class
