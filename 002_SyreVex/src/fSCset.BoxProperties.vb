' Property commands for the shapes selected on the card layout. Each routine finds the selected
' items by the highlight colour PD_TARGETCOLOR: RectangleShapes in S_CONT, or, for grids, CS_PANEL
' borders in S_MAINPANEL. It opens a dialog preset with a value common to all of them, and on
' acceptance writes the result both to the PD_CARD_CONTROL record whose index is the shape's Tag
' and to the shape on screen. Stored sizes and positions are pixel values multiplied by
' PD_PIXELSMM_X or PD_PIXELSMM_Y, and they are divided by the same factors when shapes are placed
' again. Each shape has a companion PictureBox in S_PICT named "Move" plus the shape's name, and
' that box is moved and resized with it; most routines then call S_RET_PICPRINT to redraw and set
' S_CHANGE.
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class fSCset
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the selected grid shape. The first highlighted RectangleShape is removed along with
    ''' its Move box, and the dSCMultiple dialog opens with the geometry kept in record 999. On OK a
    ''' transparent placeholder CTL999 is rebuilt from that record and the dialog's bitmap is kept
    ''' in S_BMPLINE.
    ''' </summary>
    Private Sub S_RET_GRIDRELEASE()

        ' intNUM stays -1 when nothing is highlighted and is then used as the Shapes index below,
        ' so this routine needs a highlighted shape to exist.
        Dim intNUM As Integer = -1
        For intCNT As Integer = 0 To S_CONT.Shapes.Count - 1
            If TypeOf (S_CONT.Shapes(intCNT)) Is RectangleShape Then
                Dim myRect As RectangleShape = DirectCast(S_CONT.Shapes(intCNT), RectangleShape)
                If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                    intNUM = intCNT
                    FMMain.FncMenu.Items("GridSet").Enabled = True
                    PD_CARD_CONTROL(999).sTYPE = 100
                    ' Only the first highlighted shape is taken; finding it also enables GridSet
                    ' and sets record 999's sTYPE to 100.
                    Exit For
                End If
                myRect = Nothing
            End If
        Next

        Dim itmShpTemp As RectangleShape = DirectCast(S_CONT.Shapes(intNUM), RectangleShape)
        ' The Move box may be absent or of another type; any failure here is swallowed so the
        ' shape itself is still disposed.
        Try
            Dim cNo As String = "Move" & itmShpTemp.Name
            Dim shpTemp As PictureBox = DirectCast(S_PICT.Controls(cNo), PictureBox)
            shpTemp.Dispose()
        Catch ex As Exception

        End Try
        itmShpTemp.Dispose()
        itmShpTemp = Nothing

        'A4横での表示サイズ
        S_RET_PICPRINT()
        S_PICT.Refresh()

        ' The grid image is cleared before the dialog opens, and only an OK result sets it again
        ' from BMPIMAGE.
        S_BMPLINE = Nothing


        Dim fdSCGrid As New dSCMultiple
        fdSCGrid.customSyori = 0
        fdSCGrid.intDataNo = 0
        ' Window position and owner size are passed in pixels. Stored values are divided by the
        ' axis factor, e.g. an sCTLWIDTH of 40 with a PD_PIXELSMM_X of 0.2 gives 200.
        fdSCGrid.intWindowTop = CInt(PD_CARD_CONTROL(999).sGRIDWINDOWTOP / PD_PIXELSMM_Y)
        fdSCGrid.intWindowLeft = CInt(PD_CARD_CONTROL(999).sGRIDWINDOWLEFT / PD_PIXELSMM_X)
        fdSCGrid.FontSet = PD_CARD_CONTROL(999).sGRIDFONT
        fdSCGrid.FormOwnerForm = Me
        fdSCGrid.Custom_SCONT = S_CONT
        fdSCGrid.intOwnWidth = CInt(PD_CARD_CONTROL(999).sCTLWIDTH / PD_PIXELSMM_X)
        fdSCGrid.intOwnHeight = CInt(PD_CARD_CONTROL(999).sCTLHEIGHT / PD_PIXELSMM_Y)
        If System.Windows.Forms.DialogResult.OK = fdSCGrid.ShowDialog Then
            S_BMPLINE = fdSCGrid.BMPIMAGE

            '保存データ情報をコントロール格納に更新
            Dim newRect As New RectangleShape
            With newRect
                .Name = "CTL" & 999
                .BackColor = Color.White
                .BackStyle = PowerPacks.BackStyle.Transparent
                .BorderColor = Color.Transparent
                .BorderWidth = 1
                .BorderStyle = Drawing2D.DashStyle.Solid
                .SelectionColor = Color.Transparent
                ' The placeholder is pinned to top 0; only its left edge and its size come from
                ' the record.
                .Location = New System.Drawing.Point(CInt(PD_CARD_CONTROL(999).sCTLLEFT / PD_PIXELSMM_X), 0)
                .Size = New System.Drawing.Size(CInt(PD_CARD_CONTROL(999).sCTLWIDTH / PD_PIXELSMM_X), CInt(PD_CARD_CONTROL(999).sCTLHEIGHT / PD_PIXELSMM_Y))
                ' Tag 999 is what the other routines read with CInt(Tag), so when this shape is
                ' highlighted their edits go to record 999.
                .Tag = 999
            End With
            newRect.Parent = S_CONT
            ' The shape is created at run time, so its mouse and key handlers must be attached
            ' here.
            AddHandler newRect.MouseDown, AddressOf itmShp_MouseDown
            AddHandler newRect.PreviewKeyDown, AddressOf S_PICT_PreviewKeyDown

            'A4横での表示サイズ
            S_RET_PICPRINT()
            S_PICT.Refresh()

        Else
            S_BMPLINE = Nothing
        End If

        ' Set even on Cancel, because the old shape has already been disposed by then.
        S_CHANGE = True
    End Sub
    ''' <summary>
    ''' Changes the font and colour of highlighted grid panels. A panel counts only when both its
    ''' border colour and its border width match the target constants. The preset is taken from the
    ''' last matching panel, or is PD_FONT_CARD and black when none matches. bquantity and bSub are
    ''' never cleared here, so the preset is always applied.
    ''' </summary>
    Private Sub S_RET_GRIDFONT()

        Dim myFont As New FontDialog
        Dim bolPrint As Boolean = False
        Dim bquantity As Boolean = True
        Dim bSub As Boolean = True
        Dim myPrint As Font = PD_FONT_CARD
        Dim getcolor As Color = Color.Black

        Dim intWidth As Integer = 0 : Dim intHeight As Integer = 0
        For Each cts As System.Windows.Forms.Control In S_MAINPANEL.Controls
            If TypeOf (cts) Is CS_PANEL Then
                Dim tagPanel As CS_PANEL = DirectCast(cts, CS_PANEL)
                '対象レイヤー番号を取得
                If tagPanel.CustomBorderColor = BasConst.PD_TARGETCOLOR And tagPanel.CustomBorderWidth = BasConst.PD_TARGETBORDERWIDTH Then
                    myPrint = tagPanel.Font
                    getcolor = tagPanel.ForeColor
                End If
                tagPanel = Nothing
            End If
        Next

        With myFont
            .ShowColor = True
            .ShowEffects = False
            .ShowHelp = False
            If bquantity = True Then
                .Font = myPrint
            End If
            If bSub = True Then
                .Color = getcolor
            End If
        End With

        ' Any result other than Cancel is treated as acceptance.
        If myFont.ShowDialog <> DialogResult.Cancel Then
            Dim itmRec As Integer = 0
            For Each cts As System.Windows.Forms.Control In S_MAINPANEL.Controls
                If TypeOf (cts) Is CS_PANEL Then
                    Dim tagPanel As CS_PANEL = DirectCast(cts, CS_PANEL)

                    '対象レイヤー番号を取得
                    If tagPanel.CustomBorderColor = BasConst.PD_TARGETCOLOR And tagPanel.CustomBorderWidth = BasConst.PD_TARGETBORDERWIDTH Then
                        ' The panel's Tag holds the record index; intWidth and intHeight restart
                        ' for each panel.
                        itmRec = CInt(tagPanel.Tag.ToString)
                        intWidth = 0 : intHeight = 0

                        '各コントロールに設定値を更新
                        PD_CARD_CONTROL(itmRec).sFONT = myFont.Font
                        ' sGRIDFONT is the field S_RET_GRIDRELEASE reads from record 999 when it
                        ' prepares the grid dialog.
                        PD_CARD_CONTROL(itmRec).sGRIDFONT = myFont.Font
                        PD_CARD_CONTROL(itmRec).sFORECOLOR = myFont.Color
                        tagPanel.Font = myFont.Font
                        tagPanel.ForeColor = myFont.Color
                        ' The grid is expected to be the panel's first child control.
                        Dim itmDgv As CS_DATAGRIDVIEW = DirectCast(tagPanel.Controls(0), CS_DATAGRIDVIEW)
                        itmDgv.Font = myFont.Font
                        itmDgv.ForeColor = myFont.Color
                        For ItmC As Integer = 0 To itmDgv.ColumnCount - 1
                            ' Each column's width is the string size of its own record's sMAXDIGIT
                            ' in the new font, and the column's Tag is that record index. One
                            ' extra pixel per column is added to the running total.
                            itmDgv.Columns(ItmC).Width = PF_FORM_STRINGSIZE(Me, myFont.Font, PD_CARD_CONTROL(CInt(itmDgv.Columns(ItmC).Tag.ToString)).sMAXDIGIT, Nothing).Width
                            intWidth = intWidth + itmDgv.Columns(ItmC).Width + 1
                        Next

                        For ItmC As Integer = 0 To itmDgv.RowCount - 1
                            intHeight = intHeight + itmDgv.Rows(ItmC).Height + 1
                        Next
                        ' The header height copies the first row's height, so the grid needs at
                        ' least one row.
                        itmDgv.ColumnHeadersHeight = itmDgv.Rows(0).Height

                        ' Example: columns of 60 and 80 give 61 + 81 = 142; adding a 40 pixel row
                        ' header and a 17 pixel scroll bar makes the client width 199.
                        intWidth = intWidth + itmDgv.RowHeadersWidth + SystemInformation.VerticalScrollBarWidth
                        intHeight = intHeight + itmDgv.ColumnHeadersHeight + SystemInformation.HorizontalScrollBarHeight
                        itmDgv.ClientSize = New System.Drawing.Size(intWidth, intHeight)
                        itmDgv = Nothing

                        ' The panel takes the grid's size plus PD_PANELMARGIN on each side, and
                        ' the stored size is measured after that margin is added.
                        tagPanel.ClientSize = New System.Drawing.Size(intWidth, intHeight)
                        tagPanel.Height = tagPanel.Height + BasConst.PD_PANELMARGIN
                        tagPanel.Width = tagPanel.Width + BasConst.PD_PANELMARGIN
                        PD_CARD_CONTROL(itmRec).sCTLHEIGHT = tagPanel.Height * PD_PIXELSMM_Y
                        PD_CARD_CONTROL(itmRec).sCTLWIDTH = tagPanel.Width * PD_PIXELSMM_X

                    End If
                    tagPanel = Nothing
                End If
            Next
            S_CHANGE = True
        End If

    End Sub
    ''' <summary>
    ''' Changes the font and colour of the highlighted label shapes. The presets come from the first
    ''' highlighted record. A later record holding a different Font object clears bquantity; the
    ''' comparison is by reference, not by value, so an equal but separate font also drops the font
    ''' preset. With nothing highlighted the dialog starts from PD_FONT_PRINT and black.
    ''' </summary>
    Private Sub S_RET_FONT()

        Dim myFont As New FontDialog
        Dim bolPrint As Boolean = False
        Dim bquantity As Boolean = True
        Dim bSub As Boolean = True
        Dim myPrint As Font = PD_FONT_PRINT
        Dim getcolor As Color = Color.Black

        Dim itmRec As Integer = 0
        For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
            If TypeOf (itmShp) Is RectangleShape Then
                Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                    itmRec = CInt(myRect.Tag.ToString)

                    If bolPrint = False Then
                        bolPrint = True
                        myPrint = PD_CARD_CONTROL(itmRec).sFONT
                        getcolor = PD_CARD_CONTROL(itmRec).sFORECOLOR
                    Else
                        If myPrint IsNot PD_CARD_CONTROL(itmRec).sFONT Then
                            bquantity = False
                        End If
                        ' A colour mismatch clears bSub, so the dialog opens without a colour
                        ' preset.
                        If getcolor <> PD_CARD_CONTROL(itmRec).sFORECOLOR Then
                            bSub = False
                        End If
                    End If
                End If
                myRect = Nothing
            End If
        Next

        With myFont
            .ShowColor = True
            .ShowEffects = True
            .ShowHelp = False
            If bquantity = True Then
                .Font = myPrint
            End If
            If bSub = True Then
                .Color = getcolor
            End If
        End With

        If myFont.ShowDialog <> DialogResult.Cancel Then
            For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
                If TypeOf (itmShp) Is RectangleShape Then
                    ' For every shape whose name starts with dgv, highlighted or not,
                    ' S_RET_GRIDFONT runs and opens its own font dialog; the font chosen here is
                    ' not passed to it.
                    If Strings.Left(DirectCast(itmShp, RectangleShape).Name, 3) = "dgv" Then
                        Call S_RET_GRIDFONT()

                    Else
                        Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                        If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                            itmRec = CInt(myRect.Tag.ToString)

                            '各コントロールに設定値を更新
                            PD_CARD_CONTROL(itmRec).sFONT = myFont.Font
                            PD_CARD_CONTROL(itmRec).sFORECOLOR = myFont.Color

                            'itmType
                            ' 0:住所
                            ' 1:名前
                            ' 2:ID
                            ' 3:QR
                            ' 4:日付 '4: 再発行使用：シリアル番号追記（発行日付欄に日付と共に表示予定）
                            ' 5:四角

                            Select Case PD_CARD_CONTROL(itmRec).sTYPE
                                ' The size depends on the type: address uses 0 and 0, type 4 uses
                                ' 2 and 1, ID and QR use sMAXDIGIT + 3 and 2, and every other type
                                ' uses sMAXDIGIT and 1.
                                Case 0 : '住所
                                    myRect.Size = PF_FORMCONTROLTYPESIZE(PD_CARD_CONTROL(itmRec).sFONT, PD_CARD_CONTROL(itmRec).sTEXT, 0, 0)
                                Case 4
                                    myRect.Size = PF_FORMCONTROLTYPESIZE(PD_CARD_CONTROL(itmRec).sFONT, PD_CARD_CONTROL(itmRec).sTEXT, 2, 1) '4-> 2 : 再発行使用：シリアル番号追記（発行日付欄に日付と共に表示予定）
                                Case 2, 3 : 'ID,QR
                                    myRect.Size = PF_FORMCONTROLTYPESIZE(PD_CARD_CONTROL(itmRec).sFONT, PD_CARD_CONTROL(itmRec).sTEXT, PD_CARD_CONTROL(itmRec).sMAXDIGIT + 3, 2)
                                Case Else
                                    myRect.Size = PF_FORMCONTROLTYPESIZE(PD_CARD_CONTROL(itmRec).sFONT, PD_CARD_CONTROL(itmRec).sTEXT, PD_CARD_CONTROL(itmRec).sMAXDIGIT, 1)
                            End Select
                            ' The border width is added to both dimensions, e.g. 120x20 with a
                            ' BorderWidth of 1 becomes 121x21, and the stored size is taken after
                            ' this.
                            myRect.Size = New Size(myRect.Width + myRect.BorderWidth, myRect.Height + myRect.BorderWidth)
                            PD_CARD_CONTROL(itmRec).sCTLHEIGHT = myRect.Height * PD_PIXELSMM_Y
                            PD_CARD_CONTROL(itmRec).sCTLWIDTH = myRect.Width * PD_PIXELSMM_X
                            ' The Move box is 2 pixels smaller than the shape; with the +1 offset
                            ' used in S_RET_LOCATION it sits one pixel inside each edge.
                            S_PICT.Controls("Move" & myRect.Name).Width = myRect.Width - 2
                            S_PICT.Controls("Move" & myRect.Name).Height = myRect.Height - 2

                        End If
                        myRect = Nothing
                    End If
                End If
            Next

            'A4横での表示サイズ
            S_RET_PICPRINT()

            S_CHANGE = True
        End If

    End Sub
    ''' <summary>
    ''' The preset is the back colour shared by the highlighted shapes. If any two differ, bcolor is
    ''' cleared and the dialog keeps its own default. The chosen colour goes to both the record and
    ''' the shape.
    ''' </summary>
    Private Sub S_RET_BACKCOLOR()

        Dim myColor As New ColorDialog
        Dim bolPrint As Boolean = False
        Dim bcolor As Boolean = True
        Dim getcolor As Color = Color.Black

        For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
            If TypeOf (itmShp) Is RectangleShape Then
                Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                    If bolPrint = False Then
                        bolPrint = True
                        getcolor = myRect.BackColor
                    Else
                        If getcolor <> myRect.BackColor Then
                            bcolor = False
                        End If
                    End If
                End If
                myRect = Nothing
            End If
        Next

        With myColor
            .ShowHelp = False
            If bcolor = True Then
                .Color = getcolor
            End If
        End With

        If myColor.ShowDialog <> DialogResult.Cancel Then
            For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
                If TypeOf (itmShp) Is RectangleShape Then
                    Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                    If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                        Dim itmRec As Integer = CInt(myRect.Tag.ToString)

                        '各コントロールに設定値を更新
                        PD_CARD_CONTROL(itmRec).sBACKCOLOR = myColor.Color
                        myRect.BackColor = myColor.Color
                    End If
                End If
            Next

            'A4横での表示サイズ
            S_RET_PICPRINT()

            S_CHANGE = True
        End If


    End Sub
    ''' <summary>
    ''' Only sBORDERCOLOR in the record changes, while the shape's BorderColor stays the highlight
    ''' colour, so the shape remains selected.
    ''' </summary>
    Private Sub S_RET_BORDERCOLOR()

        Dim myBorderColor As New ColorDialog
        Dim bolPrint As Boolean = False
        Dim bcolor As Boolean = True
        Dim getcolor As Color = Color.Black

        For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
            If TypeOf (itmShp) Is RectangleShape Then
                Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                    If bolPrint = False Then
                        bolPrint = True
                        ' Selection is detected by this same colour, so getcolor always ends as
                        ' PD_TARGETCOLOR and that colour is the preset.
                        getcolor = myRect.BorderColor
                    Else
                        If getcolor <> myRect.BorderColor Then
                            bcolor = False
                        End If
                    End If
                End If
                myRect = Nothing
            End If
        Next

        With myBorderColor
            .ShowHelp = False
            If bcolor = True Then
                .Color = getcolor
            End If
        End With

        If myBorderColor.ShowDialog <> DialogResult.Cancel Then
            For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
                If TypeOf (itmShp) Is RectangleShape Then
                    Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                    If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                        Dim itmRec As Integer = CInt(myRect.Tag.ToString)

                        '各コントロールに設定値を更新
                        PD_CARD_CONTROL(itmRec).sBORDERCOLOR = myBorderColor.Color
                    End If
                End If
            Next

            'A4横での表示サイズ
            S_RET_PICPRINT()

            S_CHANGE = True
        End If


    End Sub
    ''' <summary>
    ''' Edits the text of the highlighted shapes. The dialog is preset with the first highlighted
    ''' record's text, and on OK every highlighted shape gets the same text and is resized to fit
    ''' it.
    ''' </summary>
    Private Sub S_RET_TEXT()

        Dim itmRec As Integer = 0
        Dim myTitle As New dSLabel
        myTitle.Owner = Me
        For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
            If TypeOf (itmShp) Is RectangleShape Then
                Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                    myTitle.strLabelText = PD_CARD_CONTROL(CInt(myRect.Tag.ToString)).sTEXT
                    Exit For
                End If
                myRect = Nothing
            End If
        Next

        If System.Windows.Forms.DialogResult.OK = myTitle.ShowDialog Then

            For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
                If TypeOf (itmShp) Is RectangleShape Then
                    Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                    If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                        itmRec = CInt(myRect.Tag.ToString)

                        ' The size is measured from the dialog text itself, with the record's font
                        ' and 1 as the digit argument, so sTEXT can be updated afterwards.
                        myRect.Size = PF_FORM_STRINGSIZE(Me, PD_CARD_CONTROL(itmRec).sFONT, 1, myTitle.strLabelText)
                        PD_CARD_CONTROL(itmRec).sCTLHEIGHT = myRect.Height * PD_PIXELSMM_Y
                        PD_CARD_CONTROL(itmRec).sCTLWIDTH = myRect.Width * PD_PIXELSMM_X
                        PD_CARD_CONTROL(itmRec).sTEXT = myTitle.strLabelText
                    End If
                    myRect = Nothing
                End If
            Next

            'A4横での表示サイズ
            S_RET_PICPRINT()

            S_CHANGE = True
        End If

    End Sub
    ''' <summary>
    ''' Only the changed flag is set here; no redraw follows the tab-order dialog.
    ''' </summary>
    Private Sub S_RET_TABORDER()
        Dim frmDialog As New dSCTabOrder
        If frmDialog.ShowDialog = DialogResult.OK Then
            '再表示
            S_CHANGE = True
        End If

    End Sub
    ''' <summary>
    ''' Sets the top and/or left of the highlighted shapes. -999 marks a coordinate that differs
    ''' between them or has no selection behind it. A -999 returned by the dialog leaves that
    ''' coordinate untouched on every shape.
    ''' </summary>
    Private Sub S_RET_LOCATION()
        Dim frmDialog As New dSPoint
        Dim bArr As Single = -999
        Dim bAll As Single = -999
        Dim bBArr As Boolean = False
        Dim bBAll As Boolean = False

        Dim itmRec As Integer = 0
        For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
            If TypeOf (itmShp) Is RectangleShape Then
                Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                    itmRec = CInt(myRect.Tag.ToString)
                    ' bBArr stops a later shape from restarting the comparison once a mismatch has
                    ' reset bArr to -999. Example: tops of 10, 12 and 12 give 10, then -999, and
                    ' bArr stays -999.
                    If bArr = -999 Then
                        If bBArr = False Then
                            bArr = PD_CARD_CONTROL(itmRec).sCTLTOP
                            bBArr = True
                        End If
                    Else
                        If bArr <> PD_CARD_CONTROL(itmRec).sCTLTOP Then
                            bArr = -999
                        End If
                    End If

                    If bAll = -999 Then
                        If bBAll = False Then
                            bAll = PD_CARD_CONTROL(itmRec).sCTLLEFT
                            bBAll = True
                        End If
                    Else
                        If bAll <> PD_CARD_CONTROL(itmRec).sCTLLEFT Then
                            bAll = -999
                        End If
                    End If

                End If
                myRect = Nothing
            End If
        Next
        frmDialog.singlePointTop = bArr
        frmDialog.singlePointLeft = bAll

        If frmDialog.ShowDialog(Me) = DialogResult.OK Then

            For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
                If TypeOf (itmShp) Is RectangleShape Then
                    Dim myRect As RectangleShape = DirectCast(itmShp, RectangleShape)
                    If myRect.BorderColor = BasConst.PD_TARGETCOLOR Then
                        itmRec = CInt(myRect.Tag.ToString)
                        ' The record keeps the dialog value, and the shape gets that value
                        ' converted to pixels by dividing by the axis factor.
                        If frmDialog.singlePointTop <> -999 Then
                            PD_CARD_CONTROL(itmRec).sCTLTOP = frmDialog.singlePointTop
                            myRect.Top = CInt(frmDialog.singlePointTop / PD_PIXELSMM_Y)
                        End If
                        If frmDialog.singlePointLeft <> -999 Then
                            PD_CARD_CONTROL(itmRec).sCTLLEFT = frmDialog.singlePointLeft
                            myRect.Left = CInt(frmDialog.singlePointLeft / PD_PIXELSMM_X)
                        End If
                        ' The Move box follows the shape, one pixel inside its corner, even when
                        ' neither coordinate changed.
                        S_PICT.Controls("Move" & myRect.Name).Left = myRect.Left + 1
                        S_PICT.Controls("Move" & myRect.Name).Top = myRect.Top + 1
                    End If
                    myRect = Nothing
                End If
            Next

            'A4横での表示サイズ
            S_RET_PICPRINT()

            S_CHANGE = True
        End If

    End Sub
End Class
