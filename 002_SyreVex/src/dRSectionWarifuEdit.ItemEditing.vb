' Implements the edit actions of this layout form: deleting items, changing label text, adding
' fields and images, applying image settings to several items, and putting items back in place
' after arrow-key moves. Each item is a RectangleShape in S_SHAPECONTAINER whose numeric Tag
' indexes S_PRINTIMAGE. A solid border (DashStyle value 0) marks the items an action works on, and
' the delete, label and image-setting actions skip items whose sLOCK is set. An item may have a
' PictureBox overlay in S_MAINPICTUREBOX named "Move" plus the shape name, which these routines
' resize or move to sit one pixel inside the shape. Sizes are stored in millimetres and become
' screen pixels by dividing by PD_PIXELSMM_X or PD_PIXELSMM_Y and multiplying by S_RATE, while
' PD_PRINTIMAGE_SET carries values to and from the dialogs; most routines finish by calling
' S_RET_PICPRINT and setting S_EDITCHECK.
Partial Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 選択された項目を削除する処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub S_RET_DELETE()

        'メッセージ表示
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML,
                                                                    "DspMessage",
                                                                    Me.Name, _
                                                                    "PopMenu", _
                                                                    "Item" & PF_XMLSTRING_INDEX("Delete"), _
                                                                    "MsgBox" & PF_XMLSTRING_INDEX("Run") _
                                                                    ) Then Exit Sub

        'チェックオフ時の削除対象を確定
        Dim strList As String = Nothing
        ' Names are gathered in this pass and shapes are disposed only in the next one, so nothing
        ' is disposed while this loop walks the Shapes collection.
        For Each shp As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
            If Not (TypeOf shp Is Microsoft.VisualBasic.PowerPacks.RectangleShape) Then Continue For
            Dim rctl As Microsoft.VisualBasic.PowerPacks.RectangleShape = DirectCast(shp, Microsoft.VisualBasic.PowerPacks.RectangleShape)
            If rctl.Tag Is Nothing Then Continue For
            If Not IsNumeric(rctl.Tag.ToString) Then Continue For
            ' Only solid-bordered shapes count, and locked ones among them are left out.
            If Not 0 = rctl.BorderStyle Then Continue For
            If S_PRINTIMAGE(CInt(rctl.Tag)).sLOCK = True Then Continue For

            strList = strList & "," & rctl.Name.ToString
            rctl = Nothing
        Next

        ' When no shape qualified, strList is still Nothing and the routine returns without
        ' reprinting or marking the form edited.
        If strList = Nothing Then Return
        ' Drops the leading comma: picImg1 then picImg3 build ",picImg1,picImg3", which becomes
        ' "picImg1,picImg3".
        strList = strList.Substring(1)

        'チェック外された項目を一覧から抽出
        Dim lstSelect() As String = strList.Split(","c)
        For intpos = 0 To (lstSelect.Length - 1)

            '帳票項目削除
            For Each shp As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                If Not (TypeOf shp Is Microsoft.VisualBasic.PowerPacks.RectangleShape) Then Continue For
                If shp.Name.ToString = Nothing Then Continue For
                ' Matching is by name only; the first matching shape is disposed and the search
                ' for that name stops.
                If lstSelect(intpos) = shp.Name Then

                    shp.Dispose()

                    Exit For

                End If

            Next

            '項目名用ラベル削除
Retry_For:
            For Each pic As Control In S_MAINPICTUREBOX.Controls
                ' Disposing a control removes it from Controls, so enumeration restarts from the
                ' top after every removal. Every control whose name ends with the item name is
                ' removed, including its Move and Mark overlays.
                If pic.Name.EndsWith(lstSelect(intpos)) Then pic.Dispose() : GoTo Retry_For

            Next
        Next

        '帳票項目印刷
        S_RET_PICPRINT()

        'データの更新を記録
        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' 選択された項目を編集する処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub S_RET_LABELEDIT()
        Dim intCNT As Integer = 0

        ' Each selected, unlocked item copies its text into PD_PRINTIMAGE_SET.sTEXT, so with
        ' several items the dialog opens on the text of the last one enumerated; if none qualifies
        ' it shows whatever that field already held.
        For Each shp As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
            If Not (TypeOf shp Is Microsoft.VisualBasic.PowerPacks.RectangleShape) Then Continue For
            Dim rctl As Microsoft.VisualBasic.PowerPacks.RectangleShape = DirectCast(shp, Microsoft.VisualBasic.PowerPacks.RectangleShape)
            If rctl.Tag Is Nothing Then Continue For
            If Not IsNumeric(rctl.Tag.ToString) Then Continue For
            If Not 0 = rctl.BorderStyle Then Continue For
            intCNT = CInt(rctl.Tag)

            If S_PRINTIMAGE(intCNT).sLOCK = True Then Continue For
            PD_PRINTIMAGE_SET.sTEXT = S_PRINTIMAGE(intCNT).sTEXT

            rctl = Nothing
        Next

        Dim dlgLabel As New dSLabel

        dlgLabel.Tag = Me.Text

        dlgLabel.strLabelText = PD_PRINTIMAGE_SET.sTEXT
        ' Anything but OK leaves every item unchanged and skips the reprint.
        If Not DialogResult.OK = dlgLabel.ShowDialog() Then Exit Sub

        '文字幅用Graphic
        Dim imgPicture As New Bitmap(S_MAINPICTUREBOX.Width * 2, S_MAINPICTUREBOX.Height * 2)
        Dim InstringDrawToot As Graphics = Graphics.FromImage(imgPicture)
        InstringDrawToot.PageUnit = GraphicsUnit.Millimeter

        Dim intTOP As Integer = 0
        Dim intLEFT As Integer = 0
        Dim strList As String = Nothing
        Dim strNam() As String

        ' The selection is collected again after the dialog because the first loop kept only the
        ' text, not the names.
        For Each shp As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
            If Not (TypeOf shp Is Microsoft.VisualBasic.PowerPacks.RectangleShape) Then Continue For
            Dim rctl As Microsoft.VisualBasic.PowerPacks.RectangleShape = DirectCast(shp, Microsoft.VisualBasic.PowerPacks.RectangleShape)
            If rctl.Tag Is Nothing Then Continue For
            If Not IsNumeric(rctl.Tag.ToString) Then Continue For
            If Not 0 = rctl.BorderStyle Then Continue For
            intCNT = CInt(rctl.Tag)
            If S_PRINTIMAGE(intCNT).sLOCK = True Then Continue For
            strList = strList & "," & rctl.Name.ToString

            rctl = Nothing
        Next

        ' With nothing selected, the measuring objects are released before leaving and no reprint
        ' happens.
        If strList = Nothing Then InstringDrawToot.Dispose() : imgPicture.Dispose() : Exit Sub
        strList = strList.Substring(1)

        strNam = strList.Split(","c)
        For intpos = 0 To (strNam.Length - 1)
            For Each shp As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                If shp.Name Is Nothing Then Continue For
                If shp.Name.ToString = strNam(intpos) Then
                    Dim rctl As Microsoft.VisualBasic.PowerPacks.RectangleShape = DirectCast(shp, Microsoft.VisualBasic.PowerPacks.RectangleShape)
                    intCNT = CInt(rctl.Tag)
                    With S_PRINTIMAGE(intCNT)
                        .sTEXT = dlgLabel.strLabelText
                        ' sLENG is the byte count given by P_SJis, which can exceed the character
                        ' count.
                        .sLENG = P_SJis.GetByteCount(dlgLabel.strLabelText)
                        .sRECTHEIGHT = .sFONT.Height * PD_PIXELSMM_Y
                        ' The width is measured on a string of sLENG nines, not on the text
                        ' itself: text counting as 4 bytes is sized as "9999" in the item's font,
                        ' so the frame depends only on byte length. 5000 is the layout width
                        ' passed to MeasureString.
                        .sRECTWIDTH = InstringDrawToot.MeasureString(StrDup(.sLENG, "9"c), .sFONT, 5000).Width
                    End With
                    ' The overlay keeps the shape's current height and takes the new width
                    ' converted to pixels: sRECTWIDTH 20 with PD_PIXELSMM_X 0.25 and S_RATE 1.5
                    ' gives 20 / 0.25 * 1.5 = 120.
                    intTOP = rctl.Height
                    intLEFT = CInt(S_PRINTIMAGE(intCNT).sRECTWIDTH / PD_PIXELSMM_X * S_RATE)

                    S_NAM = "Move" & rctl.Name.ToString
                    rctl = Nothing
                    Try
                        ' Only the Move overlay is resized here, 2 pixels smaller than the frame;
                        ' when an item has no overlay the lookup yields Nothing, the exception is
                        ' swallowed and the loop continues.
                        With DirectCast(S_MAINPICTUREBOX.Controls(S_NAM), PictureBox)
                            .Size = New Size(intLEFT - 2, intTOP - 2)
                        End With
                    Catch ex As Exception
                    End Try
                    Exit For
                End If
            Next
        Next
        InstringDrawToot.Dispose()
        imgPicture.Dispose()

        '帳票項目印刷
        S_RET_PICPRINT()

        'データの更新を記録
        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' 選択された項目を追加する処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub S_RET_ITEMADD()

        Dim strList As String = Nothing
        Dim strName As String = ""
        ' Every overlay whose name starts with "Move" or "Mark" is collected; PadRight(4) stops
        ' Substring(0, 4) from failing on names shorter than four characters.
        For Each pic As Control In S_MAINPICTUREBOX.Controls
            If pic.Name.ToString = Nothing Then Continue For
            strName = pic.Name.PadRight(4).Substring(0, 4)
            If Not strName = "Move" AndAlso _
                    Not strName = "Mark" Then Continue For
            strList = strList & "," & pic.Name
        Next

        If Not strList = Nothing Then
            strList = strList.Substring(1)
            Dim lstSelect() As String = strList.Split(","c)

            ' Disposal is done by name in a separate loop, after enumeration of Controls has
            ' finished.
            For intpos = 0 To (lstSelect.Length - 1)
                S_MAINPICTUREBOX.Controls(lstSelect(intpos)).Dispose()
            Next
            Refresh()
        End If


        ' The dialog is given this form, the shape container, picBox and the left and top paper
        ' margins; on OK the layout is reprinted and marked edited.
        Dim DSFLDADD As New dSFieldAdd
        DSFLDADD.Text = Me.Text '画面の名称
        DSFLDADD.csMarginLeft = S_PAPERMARGIN_LEFT_P
        DSFLDADD.csMarginTop = S_PAPERMARGIN_TOP_P
        DSFLDADD.Custom_FORM = Me
        DSFLDADD.Custom_CONT = S_SHAPECONTAINER
        DSFLDADD.Custom_PANL = picBox
        DSFLDADD.ShowDialog(Me)

        If DSFLDADD.DialogResult = DialogResult.OK Then
            S_RET_PICPRINT()
            'データの更新を記録
            S_EDITCHECK = True
        End If

        '枠色変更
        For intCNT As Integer = 0 To S_SHAPECONTAINER.Shapes.Count - 1

            If Not TypeOf S_SHAPECONTAINER.Shapes(intCNT) Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then Continue For
            Dim rctl As Microsoft.VisualBasic.PowerPacks.RectangleShape = DirectCast(S_SHAPECONTAINER.Shapes(intCNT), Microsoft.VisualBasic.PowerPacks.RectangleShape)

            rctl.BackgroundImage = Nothing

            If rctl.Tag Is Nothing Then Continue For
            If Not IsNumeric(rctl.Tag.ToString) Then Continue For
            If Not 0 = rctl.BorderStyle Then Continue For

            rctl.BorderStyle = Drawing2D.DashStyle.Dot

            rctl = Nothing
        Next

    End Sub

    ''' <summary>
    ''' 選択された項目を追加する処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub S_RET_IMAGEADD()

        ' The picker opens in the desktop folder and accepts only existing bmp, jpg, png or gif
        ' files.
        Dim FDLG As New System.Windows.Forms.OpenFileDialog()
        Dim MyDocPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)


        With FDLG
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter =
        "イメージファイル(*.bmp,*.jpg,*.png,*.gif)|*.bmp;*.jpg;*.png;*.gif"
            .InitialDirectory = MyDocPath
        End With


        ' Cancel does nothing; any other result adds the chosen image as a new item.
        If FDLG.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
        Else
            Dim intCNT As Integer = 0
            Dim intCNTMAX As Integer = 0
            Dim PRINTIMAGE_SET As New PC_PRINTIMAGE_CONTEXT
            Dim MARKSIZE As New Size(S_MARKWIDTH, S_MARKHEIGHT)
            Dim iMARKCOLOR As Color = Color.Red

            Dim PTYP As New Microsoft.VisualBasic.PowerPacks.RectangleShape
            PTYP.BackStyle = Microsoft.VisualBasic.PowerPacks.BackStyle.Transparent
            PTYP.BorderColor = Color.Black
            ' A solid border is what the delete, label and setting routines look for, so they will
            ' act on the new item.
            PTYP.BorderStyle = Drawing2D.DashStyle.Solid

            Dim Picture As Image
            With PRINTIMAGE_SET
                .sDATATYPE = 11                     '帳票項目種別
                .sFILDSNO = 0                       '所属フィールドＮＯ

                .sIMAGEFILE = FDLG.FileName.ToString                       'イメージデータファイル
                ' The image is loaded only to read its pixel size.
                Picture = Image.FromFile(.sIMAGEFILE)
                .sRECTTOP = 0                  '出力枠位置（上から）　mm
                .sRECTLEFT = 0                 '出力枠位置（左から）　mm

            End With

            '出力枠サイズ
            With PRINTIMAGE_SET
                .sGRAPHICTYPE = 9
                .sALIGNMENT = 6                  '縦横位置
                .sAUTOSET = 1
                ' The picture's pixel size is compared with the paper size converted to pixels. If
                ' either side is larger, the frame takes the whole paper while the image fields
                ' keep the picture's own size in mm; otherwise frame and image both equal the
                ' picture size. For example, 210 mm paper with PD_PIXELSMM_X 0.25 is 840 pixels,
                ' so a picture 1000 pixels wide gives sRECTWIDTH 210 and sIMAGEWIDTH 250.
                If S_PAPERSIZE_WIDTH / PD_PIXELSMM_X < Picture.Size.Width OrElse
                S_PAPERSIZE_HEIGHT / PD_PIXELSMM_Y < Picture.Size.Height Then
                    .sRECTHEIGHT = S_PAPERSIZE_HEIGHT
                    .sRECTWIDTH = S_PAPERSIZE_WIDTH
                    .sIMAGEHEIGHT = Picture.Size.Height * PD_PIXELSMM_Y    '出力枠内イメージオプション    高さ    mm
                    .sIMAGEWIDTH = Picture.Size.Width * PD_PIXELSMM_X      '出力枠内イメージオプション    幅      mm
                Else
                    .sRECTHEIGHT = Picture.Size.Height * PD_PIXELSMM_Y        '出力枠位置（高）　mm
                    .sRECTWIDTH = Picture.Size.Width * PD_PIXELSMM_X      '出力枠位置（幅）  mm
                    .sIMAGEHEIGHT = .sRECTHEIGHT    '出力枠内イメージオプション    高さ    mm
                    .sIMAGEWIDTH = .sRECTWIDTH      '出力枠内イメージオプション    幅      mm
                End If

                ' The shape's on-screen size is the frame in mm converted back to pixels and
                ' scaled by S_RATE.
                PTYP.Size = New Size(CInt(.sRECTWIDTH / PD_PIXELSMM_X * S_RATE), CInt(.sRECTHEIGHT / PD_PIXELSMM_Y * S_RATE))

            End With

            ' Disposing the Image also releases the file that Image.FromFile keeps open.
            Picture.Dispose()

            ' The new number is one above the highest numeric Tag among all rectangles, marked or
            ' not: tags 1, 2 and 5 give 6 and the name "picImg6"; with no numbered shapes it is 1.
            For Each shp As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                If Not (TypeOf shp Is Microsoft.VisualBasic.PowerPacks.RectangleShape) Then Continue For
                Dim rctl As Microsoft.VisualBasic.PowerPacks.RectangleShape = DirectCast(shp, Microsoft.VisualBasic.PowerPacks.RectangleShape)
                If rctl.Tag Is Nothing Then Continue For
                If Not IsNumeric(rctl.Tag.ToString) Then Continue For
                intCNT = CInt(rctl.Tag)
                If intCNT > intCNTMAX Then intCNTMAX = intCNT
                rctl = Nothing
            Next

            intCNTMAX = intCNTMAX + 1

            With PRINTIMAGE_SET
                .sFONT = New System.Drawing.Font("メイリオ", 11)
            End With

            PTYP.BackgroundImageLayout = ImageLayout.Center
            PTYP.Name = "picImg" & CStr(intCNTMAX)
            PTYP.Tag = intCNTMAX

            PTYP.Location = New System.Drawing.Point(0, 0)
            ' Setting Parent places the shape in S_SHAPECONTAINER at the top-left corner.
            PTYP.Parent = S_SHAPECONTAINER

            ' The new item's settings are handed over only through PD_PRINTIMAGE_SET; this routine
            ' does not write them into S_PRINTIMAGE.
            PD_PRINTIMAGE_SET = PRINTIMAGE_SET

            ' A TextBox named "DmyPic" plus the new number is added to and at once removed from
            ' the control named "picbox", which raises that control's ControlAdded and
            ' ControlRemoved events; the TextBox is then disposed and never shown.
            Dim Panel_Work As New TextBox

            Panel_Work.Name = "DmyPic" & CStr(intCNTMAX)
            Controls("picbox").Controls.Add(Panel_Work)
            Controls("picbox").Controls.Remove(Panel_Work)
            Panel_Work.Dispose()

            '帳票項目印刷
            S_RET_PICPRINT()

            'データの更新を記録
            S_EDITCHECK = True

        End If

    End Sub

    ''' <summary>
    ''' 選択された項目を設定する処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub S_RET_IMAGESETTING()
        Dim intLEFT As Integer = 0
        Dim intTOP As Integer = 0
        Dim intCNT As Integer = 0
        Dim intSelCNT As Integer = 0
        Dim DTYP As Boolean = True
        Dim ALNM As Boolean = True
        Dim ANGL As Boolean = True
        Dim IMGH As Boolean = True
        Dim IMGW As Boolean = True

        ' The first selected, unlocked item seeds PD_PRINTIMAGE_SET, and each later one clears the
        ' flag of any field where it differs; sAUTOSET is not compared and comes from the first
        ' item.
        For Each shp As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
            If Not (TypeOf shp Is Microsoft.VisualBasic.PowerPacks.RectangleShape) Then Continue For
            Dim rctl As Microsoft.VisualBasic.PowerPacks.RectangleShape = DirectCast(shp, Microsoft.VisualBasic.PowerPacks.RectangleShape)
            If rctl.Tag Is Nothing Then Continue For
            If Not IsNumeric(rctl.Tag.ToString) Then Continue For
            If Not 0 = rctl.BorderStyle Then Continue For
            intCNT = CInt(rctl.Tag)
            If S_PRINTIMAGE(intCNT).sLOCK = True Then Continue For
            intSelCNT += 1
            If intSelCNT = 1 Then
                PD_PRINTIMAGE_SET.sDATATYPE = S_PRINTIMAGE(intCNT).sDATATYPE
                PD_PRINTIMAGE_SET.sALIGNMENT = S_PRINTIMAGE(intCNT).sALIGNMENT
                PD_PRINTIMAGE_SET.sANGLE = S_PRINTIMAGE(intCNT).sANGLE
                PD_PRINTIMAGE_SET.sIMAGEHEIGHT = S_PRINTIMAGE(intCNT).sIMAGEHEIGHT
                PD_PRINTIMAGE_SET.sIMAGEWIDTH = S_PRINTIMAGE(intCNT).sIMAGEWIDTH
                PD_PRINTIMAGE_SET.sAUTOSET = S_PRINTIMAGE(intCNT).sAUTOSET

            Else
                If Not PD_PRINTIMAGE_SET.sDATATYPE = S_PRINTIMAGE(intCNT).sDATATYPE Then DTYP = False           '帳票項目種別
                If Not PD_PRINTIMAGE_SET.sALIGNMENT = S_PRINTIMAGE(intCNT).sALIGNMENT Then ALNM = False         '縦横位置
                If Not PD_PRINTIMAGE_SET.sANGLE = S_PRINTIMAGE(intCNT).sANGLE Then ANGL = False
                If Not PD_PRINTIMAGE_SET.sIMAGEHEIGHT = S_PRINTIMAGE(intCNT).sIMAGEHEIGHT Then IMGH = False '出力枠内イメージオプション    高さ    mm
                If Not PD_PRINTIMAGE_SET.sIMAGEWIDTH = S_PRINTIMAGE(intCNT).sIMAGEWIDTH Then IMGW = False '出力枠内イメージオプション    幅      mm
            End If

            rctl = Nothing
        Next

        ' Fields the items disagree on are overwritten with fixed values before the dialog opens;
        ' only 255 in sDATATYPE is tested afterwards, where it keeps each item's own type. With no
        ' item selected the flags stay True and the dialog opens on whatever PD_PRINTIMAGE_SET
        ' already held.
        If Not DTYP Then PD_PRINTIMAGE_SET.sDATATYPE = 255
        If Not ALNM Then PD_PRINTIMAGE_SET.sALIGNMENT = 9
        If Not ANGL Then PD_PRINTIMAGE_SET.sANGLE = -1
        If Not IMGH Then PD_PRINTIMAGE_SET.sIMAGEHEIGHT = -1
        If Not IMGW Then PD_PRINTIMAGE_SET.sIMAGEWIDTH = -1

        Dim dlgImage As New dSImage

        dlgImage.Tag = Me.Text

        ' Anything but OK leaves every item untouched and skips the reprint.
        If Not DialogResult.OK = dlgImage.ShowDialog() Then Exit Sub

        intTOP = 0
        intLEFT = 0

        For intpos As Integer = 0 To S_SHAPECONTAINER.Shapes.Count - 1
            If Not TypeOf S_SHAPECONTAINER.Shapes(intpos) Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then Continue For
            Dim rctl As Microsoft.VisualBasic.PowerPacks.RectangleShape = DirectCast(S_SHAPECONTAINER.Shapes(intpos), Microsoft.VisualBasic.PowerPacks.RectangleShape)
            If rctl.Tag Is Nothing Then Continue For
            If Not IsNumeric(rctl.Tag.ToString) Then Continue For
            If Not 0 = rctl.BorderStyle Then Continue For
            intCNT = CInt(rctl.Tag)
            With S_PRINTIMAGE(intCNT)
                ' Continue For inside the With still moves on to the next shape, so locked items
                ' keep their settings.
                If .sLOCK = True Then Continue For
                If Not PD_PRINTIMAGE_SET.sDATATYPE = 255 Then .sDATATYPE = PD_PRINTIMAGE_SET.sDATATYPE           '帳票項目種別
                .sALIGNMENT = PD_PRINTIMAGE_SET.sALIGNMENT         '縦横位置
                .sANGLE = PD_PRINTIMAGE_SET.sANGLE
                .sIMAGEHEIGHT = PD_PRINTIMAGE_SET.sIMAGEHEIGHT '出力枠内イメージオプション    高さ    mm
                .sIMAGEWIDTH = PD_PRINTIMAGE_SET.sIMAGEWIDTH '出力枠内イメージオプション    幅      mm
                .sAUTOSET = PD_PRINTIMAGE_SET.sAUTOSET

                ' For any alignment other than 4 the frame is resized to the image size; with 4
                ' the frame keeps its current size.
                If Not .sALIGNMENT = 4 Then '配置（中央）
                    .sRECTHEIGHT = .sIMAGEHEIGHT
                    .sRECTWIDTH = .sIMAGEWIDTH
                End If
            End With

            ' Unlike the label routine, the shape itself is resized here from the frame size in
            ' mm.
            rctl.Height = CInt(S_PRINTIMAGE(intCNT).sRECTHEIGHT / PD_PIXELSMM_Y * S_RATE)
            rctl.Width = CInt(S_PRINTIMAGE(intCNT).sRECTWIDTH / PD_PIXELSMM_X * S_RATE)
            intTOP = rctl.Height
            intLEFT = rctl.Width

            S_NAM = "Move" & rctl.Name
            rctl = Nothing

            ' The frame is written back from the rounded pixel size, so it snaps to whole pixels:
            ' sIMAGEWIDTH 50.3 with PD_PIXELSMM_X 0.25 and S_RATE 1 gives 201.2, rounded to 201,
            ' stored back as 50.25.
            With S_PRINTIMAGE(intCNT)
                .sRECTWIDTH = intLEFT * PD_PIXELSMM_X / S_RATE
                .sRECTHEIGHT = intTOP * PD_PIXELSMM_Y / S_RATE
            End With

            Try
                ' The overlay is made 2 pixels smaller than the shape; an item without an overlay
                ' is skipped by the empty Catch.
                With DirectCast(S_MAINPICTUREBOX.Controls(S_NAM), PictureBox)
                    .Size = New Size(intLEFT - 2, intTOP - 2)
                End With
            Catch ex As Exception
            End Try
        Next

        '帳票項目印刷
        S_RET_PICPRINT()

        'データの更新を記録
        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' 帳票項目KeyUp処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub picImg_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Only arrow keys go on; every other key leaves the layout as it is.
        Select Case e.KeyCode
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
            Case Else
                Exit Sub
        End Select

        S_MOV = 0

        '帳票項目情報初期化
        Dim intCNT As Integer = 0
        Dim intLEFT As Integer = 0
        Dim intTOP As Integer = 0

        ' Each solid-bordered rectangle is put back at the position computed from the paper margin
        ' plus its stored sRECTLEFT and sRECTTOP, with no sLOCK check and no edit recorded. For
        ' example, margin 10 mm, sRECTLEFT 30, PD_PIXELSMM_X 0.25 and S_RATE 1 give Left 160, and
        ' the overlay goes to 161.
        For Each shp As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
            If Not (TypeOf shp Is Microsoft.VisualBasic.PowerPacks.RectangleShape) Then Continue For
            Dim rctl As Microsoft.VisualBasic.PowerPacks.RectangleShape = DirectCast(shp, Microsoft.VisualBasic.PowerPacks.RectangleShape)
            If rctl.Tag Is Nothing Then Continue For
            If Not IsNumeric(rctl.Tag.ToString) Then Continue For
            If Not 0 = rctl.BorderStyle Then Continue For
            intCNT = CInt(rctl.Tag)
            intLEFT = CInt((S_PAPERMARGIN_LEFT + S_PRINTIMAGE(intCNT).sRECTLEFT) / PD_PIXELSMM_X * S_RATE)
            intTOP = CInt((S_PAPERMARGIN_TOP + S_PRINTIMAGE(intCNT).sRECTTOP) / PD_PIXELSMM_Y * S_RATE)
            rctl.Left = intLEFT
            rctl.Top = intTOP

            S_NAM = "Move" & rctl.Name.ToString
            rctl = Nothing
            Try
                With DirectCast(S_MAINPICTUREBOX.Controls(S_NAM), PictureBox)
                    ' Offsetting by one pixel keeps the overlay inside the shape's border,
                    ' matching the 2-pixel-smaller size the other routines give it, and the
                    ' overlay is made visible again.
                    .Location = New Point(intLEFT + 1, intTOP + 1)
                    .Visible = True
                End With
            Catch ex As Exception
            End Try

        Next

        '帳票項目印刷
        S_RET_PICPRINT()

    End Sub

End Class
