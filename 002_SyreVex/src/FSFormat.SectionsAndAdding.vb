' Opens the layout editor's settings dialogs and adds drawn graphics, with S_DATATABLE_FORMAT as
' the shared record of every placed control. The dialog methods follow one pattern: copy form
' state into a modal dialog, show it, and on OK write results back, redraw and set S_EDITCHECK.
' SretGraphic builds a fully defaulted row and a borderless PictureBox below the lowest selected
' item, storing geometry both in pixels and in units scaled by S_RATE and PD_PIXELSMM_X/Y. It then
' wires the mouse and key handlers to that box. CSFormatPictureBox_MouseDown drives selection: it
' keeps or clears the other selections depending on Ctrl and the clicked row's state, then marks
' the clicked row and adds its markers.
Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    '●自動用変数

    '●リスト項目
    Private Sub SretListSection()

        ' The dialog gets a copy of all 15 height values and 5 each of the group, page and total
        ' values, plus the table and picture box it may act on directly.
        Dim objSection As New dSListSection
        objSection.Text = Me.Text
        objSection.customFormNo = Me.CS_FormNo
        objSection.csOForm = Me
        objSection.csMarginLeft = Me.S_PAPERMARGIN_LEFT_P
        objSection.csMarginTop = Me.S_PAPERMARGIN_TOP_P
        objSection.customHEIGHT0 = Me.S_LISTSECTION_HEIGHT(0)
        objSection.customHEIGHT1 = Me.S_LISTSECTION_HEIGHT(1)
        objSection.customHEIGHT2 = Me.S_LISTSECTION_HEIGHT(2)
        objSection.customHEIGHT3 = Me.S_LISTSECTION_HEIGHT(3)
        objSection.customHEIGHT4 = Me.S_LISTSECTION_HEIGHT(4)
        objSection.customHEIGHT5 = Me.S_LISTSECTION_HEIGHT(5)
        objSection.customHEIGHT6 = Me.S_LISTSECTION_HEIGHT(6)
        objSection.customHEIGHT7 = Me.S_LISTSECTION_HEIGHT(7)
        objSection.customHEIGHT8 = Me.S_LISTSECTION_HEIGHT(8)
        objSection.customHEIGHT9 = Me.S_LISTSECTION_HEIGHT(9)
        objSection.customHEIGHT10 = Me.S_LISTSECTION_HEIGHT(10)
        objSection.customHEIGHT11 = Me.S_LISTSECTION_HEIGHT(11)
        objSection.customHEIGHT12 = Me.S_LISTSECTION_HEIGHT(12)
        objSection.customHEIGHT13 = Me.S_LISTSECTION_HEIGHT(13)
        objSection.customHEIGHT14 = Me.S_LISTSECTION_HEIGHT(14)
        objSection.customGROUP0 = Me.S_LISTSECTION_GROUP(0)
        objSection.customGROUP1 = Me.S_LISTSECTION_GROUP(1)
        objSection.customGROUP2 = Me.S_LISTSECTION_GROUP(2)
        objSection.customGROUP3 = Me.S_LISTSECTION_GROUP(3)
        objSection.customGROUP4 = Me.S_LISTSECTION_GROUP(4)
        objSection.customPAGE0 = Me.S_LISTSECTION_PAGE(0)
        objSection.customPAGE1 = Me.S_LISTSECTION_PAGE(1)
        objSection.customPAGE2 = Me.S_LISTSECTION_PAGE(2)
        objSection.customPAGE3 = Me.S_LISTSECTION_PAGE(3)
        objSection.customPAGE4 = Me.S_LISTSECTION_PAGE(4)
        objSection.customTOTAL0 = Me.S_LISTSECTION_TOTAL(0)
        objSection.customTOTAL1 = Me.S_LISTSECTION_TOTAL(1)
        objSection.customTOTAL2 = Me.S_LISTSECTION_TOTAL(2)
        objSection.customTOTAL3 = Me.S_LISTSECTION_TOTAL(3)
        objSection.customTOTAL4 = Me.S_LISTSECTION_TOTAL(4)
        objSection.csDATATABLE_ADDITEM = Me.S_DATATABLE_FORMAT
        objSection.Custom_PictureBox = Me.S_MAINPICTUREBOX

        ' Values are copied back only on OK. SrecUndoRedo runs before any S_LISTSECTION value is
        ' overwritten.
        If Windows.Forms.DialogResult.OK = objSection.ShowDialog(Me) Then
            SrecUndoRedo()
            With objSection
                Me.S_LISTSECTION_HEIGHT(0) = .customHEIGHT0
                Me.S_LISTSECTION_HEIGHT(1) = .customHEIGHT1
                Me.S_LISTSECTION_HEIGHT(2) = .customHEIGHT2
                Me.S_LISTSECTION_HEIGHT(3) = .customHEIGHT3
                Me.S_LISTSECTION_HEIGHT(4) = .customHEIGHT4
                Me.S_LISTSECTION_HEIGHT(5) = .customHEIGHT5
                Me.S_LISTSECTION_HEIGHT(6) = .customHEIGHT6
                Me.S_LISTSECTION_HEIGHT(7) = .customHEIGHT7
                Me.S_LISTSECTION_HEIGHT(8) = .customHEIGHT8
                Me.S_LISTSECTION_HEIGHT(9) = .customHEIGHT9
                Me.S_LISTSECTION_HEIGHT(10) = .customHEIGHT10
                Me.S_LISTSECTION_HEIGHT(11) = .customHEIGHT11
                Me.S_LISTSECTION_HEIGHT(12) = .customHEIGHT12
                Me.S_LISTSECTION_HEIGHT(13) = .customHEIGHT13
                Me.S_LISTSECTION_HEIGHT(14) = .customHEIGHT14

                Me.S_LISTSECTION_GROUP(0) = .customGROUP0
                Me.S_LISTSECTION_GROUP(1) = .customGROUP1
                Me.S_LISTSECTION_GROUP(2) = .customGROUP2
                Me.S_LISTSECTION_GROUP(3) = .customGROUP3
                Me.S_LISTSECTION_GROUP(4) = .customGROUP4
                Me.S_LISTSECTION_PAGE(0) = .customPAGE0
                Me.S_LISTSECTION_PAGE(1) = .customPAGE1
                Me.S_LISTSECTION_PAGE(2) = .customPAGE2
                Me.S_LISTSECTION_PAGE(3) = .customPAGE3
                Me.S_LISTSECTION_PAGE(4) = .customPAGE4
                Me.S_LISTSECTION_TOTAL(0) = .customTOTAL0
                Me.S_LISTSECTION_TOTAL(1) = .customTOTAL1
                Me.S_LISTSECTION_TOTAL(2) = .customTOTAL2
                Me.S_LISTSECTION_TOTAL(3) = .customTOTAL3
                Me.S_LISTSECTION_TOTAL(4) = .customTOTAL4
            End With
            ' Marks the layout as edited, then SPaperDisplay redraws the paper with the new
            ' section settings.
            Me.S_EDITCHECK = True

            SPaperDisplay()
        End If
        ' The dialog is disposed only after every value has been read back from it.
        objSection.Dispose()

        Dim WSi As Integer = 0
        Dim WsToolButtonText() As String = New String(0) {}
        Dim WiToolButtonTag() As Integer = New Integer(0) {}
        Dim WsItemString As String = Nothing
        Dim iDELETEstartAREA As Integer = 0
        Dim iDELETEendAREA As Integer = 0

        Dim DELETEdr() As DataRow = Nothing

        ' This cleanup runs whether or not the dialog returned OK. Section n covers ImgDataNo from
        ' (n+1)*1000+1 to (n+1)*1000+999; for example, iSection 2 covers 3001 to 3999.
        For iSection As Integer = 0 To 4
            ReDim WsToolButtonText(1), WiToolButtonTag(1) : WsToolButtonText(0) = Nothing : WiToolButtonTag(0) = 0

            Select Case iSection
                Case 0
                    iDELETEstartAREA = 1001
                    iDELETEendAREA = 1999
                Case 1
                    iDELETEstartAREA = 2001
                    iDELETEendAREA = 2999
                Case 2
                    iDELETEstartAREA = 3001
                    iDELETEendAREA = 3999
                Case 3
                    iDELETEstartAREA = 4001
                    iDELETEendAREA = 4999
                Case 4
                    iDELETEstartAREA = 5001
                    iDELETEendAREA = 5999
            End Select
            ' When a section's total is below 1 (zero or negative), the type 8 rows in its range
            ' are soft-deleted. They are flagged CtlDelete, unselected and unlocked, and their
            ' control is hidden, but the rows stay in the table. Rows already deleted are excluded
            ' by the filter, so repeated runs change nothing.
            If 1 > S_LISTSECTION_TOTAL(iSection) Then
                'マーカーピクチャーボックスの削除
                DELETEdr = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgType = 8 And ImgDataNo >= " & iDELETEstartAREA & " And ImgDataNo <= " & iDELETEendAREA)
                If 0 < DELETEdr.Length Then
                    For Each DeleteDataRow As DataRow In DELETEdr
                        DeleteDataRow.Item("ctlSelect") = False
                        DeleteDataRow.Item("CtlDelete") = True
                        DeleteDataRow.Item("ImgLock") = False
                        CType(DeleteDataRow.Item(PD_IMAGEDATAwCtlObj), PictureBox).Visible = False
                    Next
                End If
            End If
        Next
    End Sub
    '●よく使用する項目
    Private Sub SretItemadd()
        ' The dialog gets the form, both picture surfaces and the format table. On OK this method
        ' only re-renders text through SpictureString and sets the edit flag.
        Dim objOther As New dSFieldAdd
        objOther.Custom_FORM = Me
        objOther.Custom_PictureBox = Me.S_MAINPICTUREBOX
        objOther.Custom_PANL = Me.picBox
        objOther.Text = Me.Text
        objOther.csMarginLeft = Me.S_PAPERMARGIN_LEFT_P
        objOther.csMarginTop = Me.S_PAPERMARGIN_TOP_P
        objOther.csDATATABLE_ADDITEM = Me.S_DATATABLE_FORMAT
        With objOther
            .ShowDialog(Me)
            If .DialogResult = Windows.Forms.DialogResult.OK Then
                SpictureString()
                Me.S_EDITCHECK = True
            End If
        End With
    End Sub
    '●外部項目
    Private Sub SretOutside()
        Dim objOther As New dSPrintOutSideField

        objOther.csOwForm = Me

        ' S_EDITCHECK below is set on every return path, whatever the dialog result.
        If Windows.Forms.DialogResult.OK = objOther.ShowDialog(Me) Then
            '終了
        End If
        Me.S_EDITCHECK = True

    End Sub
    '●罫線・四角・楕円
    Private Sub SretGraphic(ByVal strGraphic As String)
        ' These stay 0 when nothing is selected, which makes the placement test below fall back to
        ' the paper margins.
        Dim iLeft_FL As Single = 0
        Dim iTop_FL As Single = 0
        Dim iRightTop_FL As Single = 0

        Dim objForm As New Form
        Dim objBox As New PictureBox
        Dim objFont As Font = PD_FONT_PRINT
        Dim objPen As New Pen(Color.Black, 1)
        Dim objOBox As New PictureBox
        Dim ObjPoint As Point
        Dim ObjSize As New Size(4, 4)
        Dim objColor As Color = Color.Red

        Dim dr As DataRow
        Dim dv() As DataRow

        '操作記録
        SrecUndoRedo()

        dr = S_DATATABLE_FORMAT.NewRow
        Dim ColumnType As String

        ' Gives every Single, String, Byte, Boolean and Int32 column a zero, empty or False value
        ' so the new row holds no DBNull in those columns. Columns of other types keep DBNull
        ' until they are set explicitly below.
        For P_i = 0 To dr.Table.Columns.Count - 1

            ColumnType = dr.Table.Columns(P_i).DataType.ToString

            Select Case ColumnType
                Case "System.Single"
                    dr(dr.Table.Columns(P_i).ColumnName.ToString) = 0.0F
                Case "System.String"
                    dr(dr.Table.Columns(P_i).ColumnName.ToString) = ""
                Case "System.Byte"
                    dr(dr.Table.Columns(P_i).ColumnName.ToString) = 0
                Case "System.Boolean"
                    dr(dr.Table.Columns(P_i).ColumnName.ToString) = False
                Case "System.Int32"
                    dr(dr.Table.Columns(P_i).ColumnName.ToString) = 0&
            End Select
        Next

        ' Finds the selected, non-deleted item whose bottom (top plus height) is lowest on the
        ' page; the new graphic goes at that item's left and bottom. For example, items with top
        ' 10/height 5 and top 20/height 3 give bottoms 15 and 23, so the second one wins. The
        ' strict comparison means that on a tie the first row found is kept.
        dv = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlSelect = True")
        Dim iBottom_FL As Single
        If 0 < dv.Length Then
            For Each objDataRow As DataRow In dv
                iBottom_FL = CSng(objDataRow(PD_IMAGEDATA_TOP)) + CSng(objDataRow(PD_IMAGEDATA_HEIGHT))
                If iTop_FL < iBottom_FL Then
                    iLeft_FL = CSng(objDataRow(PD_IMAGEDATA_LEFT))
                    iTop_FL = iBottom_FL
                End If
            Next
        End If

        ' The index is the row count before this row is added. It feeds both the control name and
        ' its Tag.
        Dim iINDEX As Integer = S_DATATABLE_FORMAT.Rows.Count
        dr.Item(PD_IMAGEDATA_TYPE) = 7
        dr.Item("ImgDataNo") = 0
        objOBox.Name = "picImg" & iINDEX.ToString
        dr.Item("CtlName") = objOBox.Name
        objOBox.Tag = iINDEX
        dr.Item(PD_IMAGEDATAwCtlTag) = iINDEX
        objOBox.Parent = S_MAINPICTUREBOX
        objOBox.BorderStyle = BorderStyle.None
        objOBox.BackColor = Color.Transparent
        dr("CtlObj") = objOBox


        ' A selected item whose left and bottom are both 0 also lands on the margins. Otherwise
        ' stored units become pixels as value * S_RATE / PD_PIXELSMM; for example, top 23 with
        ' S_RATE 2 and PD_PIXELSMM_Y 0.5 gives 92 pixels.
        If 0 = iLeft_FL AndAlso 0 = iTop_FL Then
            ObjPoint = New Point(Me.S_PAPERMARGIN_LEFT_P, Me.S_PAPERMARGIN_TOP_P)
        Else
            ObjPoint = New Point(CInt(iLeft_FL * Me.S_RATE / PD_PIXELSMM_X), CInt(iTop_FL * Me.S_RATE / PD_PIXELSMM_Y))
        End If


        ' "Line" gives graphic type 0, "Circle" gives type 2, and any other string gives type 1.
        Select Case strGraphic
            Case "Line"
                With objOBox
                    .Location = ObjPoint
                    ' The box is 1 pixel high so it can be seen and clicked, while ImgHeight is
                    ' stored as 0. Each Img value converts pixels back with the inverse of the
                    ' placement formula, so stored width comes out near 30 / S_RATE after
                    ' rounding.
                    .Size = New Size(CInt(30 / PD_PIXELSMM_X), 1)

                    dr.Item("ImgGraphicType") = 0
                    dr.Item("ImgGraphicSlope") = 2
                    dr.Item("ImgTop") = .Top * PD_PIXELSMM_Y / Me.S_RATE
                    dr.Item("ImgHeight") = 0
                    dr.Item("ImgLeft") = .Left * PD_PIXELSMM_X / Me.S_RATE
                    dr.Item("ImgWidth") = .Width * PD_PIXELSMM_X / Me.S_RATE

                End With

            Case "Circle"
                With objOBox
                    .Location = ObjPoint
                    .Size = New Size(CInt(30 / PD_PIXELSMM_X), CInt(30 / PD_PIXELSMM_Y))

                    dr.Item("ImgGraphicType") = 2
                    dr.Item("ImgTop") = .Top * PD_PIXELSMM_Y / Me.S_RATE
                    dr.Item("ImgHeight") = .Height * PD_PIXELSMM_Y / Me.S_RATE
                    dr.Item("ImgLeft") = .Left * PD_PIXELSMM_X / Me.S_RATE
                    dr.Item("ImgWidth") = .Width * PD_PIXELSMM_X / Me.S_RATE

                End With
            Case Else
                With objOBox
                    .Location = ObjPoint
                    .Size = New Size(CInt(30 / PD_PIXELSMM_X), CInt(30 / PD_PIXELSMM_Y))

                    dr.Item("ImgGraphicType") = 1
                    dr.Item("ImgTop") = .Top * PD_PIXELSMM_Y / Me.S_RATE
                    dr.Item("ImgHeight") = .Height * PD_PIXELSMM_Y / Me.S_RATE
                    dr.Item("ImgLeft") = .Left * PD_PIXELSMM_X / Me.S_RATE
                    dr.Item("ImgWidth") = .Width * PD_PIXELSMM_X / Me.S_RATE

                End With
        End Select

        ' Only the pen's colour is used: black stored as an ARGB integer, with line weight 0.2 and
        ' fill 0. The pen is disposed once its colour has been read.
        dr.Item("ImgGraphicColor") = objPen.Color.ToArgb
        dr.Item("FontColor") = objPen.Color
        dr.Item("ImgGraphicLine") = 0.2
        dr.Item("ImgGraphicFill") = 0
        objPen.Dispose()

        '初期フォント
        dr.Item("Font") = Me.Font

        'デフォルト項目
        dr.Item("CtlLeft") = objOBox.Left
        ' The Ctl columns keep the raw pixel geometry beside the scaled Img values.
        dr.Item("CtlTop") = objOBox.Top
        dr.Item("CtlWidth") = objOBox.Width
        dr.Item("CtlHeight") = objOBox.Height

        ' The row joins the table before STagetResize receives it and before SpictureString runs.
        S_DATATABLE_FORMAT.Rows.Add(dr)

        STagetResize(dr)
        '文字列
        SpictureString()

        With objOBox
            ' Handlers are attached only after the row exists. MouseDown looks the row up by
            ' CtlName and reads the first match without a length check.
            AddHandler .MouseDown, AddressOf CSFormatPictureBox_MouseDown
            AddHandler .MouseUp, AddressOf CSFormatPictureBox_MouseUp

            '上下左右キー
            AddHandler .PreviewKeyDown, AddressOf PspreviewKeydown
            AddHandler .KeyUp, AddressOf PsKeyup
        End With
        S_EDITCHECK = True
    End Sub
    Private Sub CSFormatPictureBox_MouseDown(sender As Object, e As MouseEventArgs)

        ' Only the left button starts selection or dragging.
        If e.Button <> MouseButtons.Left Then
            Exit Sub
        End If

        Dim msControlFirstMarker As Boolean = False

        Dim picControl As PictureBox
        Dim objPoint As Point

        picControl = CType(sender, PictureBox)
        objPoint = Cursor.Position
        ' The screen cursor position at press time is kept as the reference point for the drag.
        S_ORIGINALPOINT = Cursor.Position

        Console.WriteLine("S_ORIGNAMLPOINT(X=" & Me.S_ORIGINALPOINT.X & "/Y=" & Me.S_ORIGINALPOINT.Y & ")")

        Dim msDELETEdr() As DataRow = Nothing

        msDELETEdr = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlName = '" & picControl.Name.ToString & "'")
        ' If the clicked row is already selected, the existing selection is kept as it is and no
        ' new markers are added.
        If CBool(msDELETEdr(0)(PD_IMAGEDATAwCtlSelect)) Then
            msControlFirstMarker = True
        End If

        ' Removing before adding leaves exactly one MouseMove subscription, however many times the
        ' box is clicked.
        RemoveHandler picControl.MouseMove, AddressOf CSFormatPictureBox_MouseMove
        AddHandler picControl.MouseMove, AddressOf CSFormatPictureBox_MouseMove

        Dim i As Integer = 0

        Dim sCtlNameSTR As String
        Dim sCtlNameEND As String
        Dim sCtlNameMID As String

        sCtlNameSTR = Nothing
        sCtlNameEND = Nothing
        sCtlNameMID = Nothing
        ' S_MOUSEDOWN holds the clicked control's name for the filters below.
        S_MOUSEDOWN = picControl.Name


        If msControlFirstMarker = False Then

            ' Unless Ctrl is held on its own (Ctrl with another modifier fails this equality),
            ' every other unlocked selected row is deselected. That row's MouseMove handler is
            ' detached and its markers are removed. Locked rows keep their selection.
            If Not (Control.ModifierKeys = Keys.Control) Then

                msDELETEdr = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True And CtlName <> '" & S_MOUSEDOWN & "'")
                If 0 < msDELETEdr.Length Then
                    For Each DeleteDataRow As DataRow In msDELETEdr
                        With CType(DeleteDataRow.Item(PD_IMAGEDATAwCtlObj), PictureBox)
                            RemoveHandler .MouseMove, AddressOf CSFormatPictureBox_MouseMove
                        End With
                        DeleteDataRow.Item(PD_IMAGEDATAwCtlSelect) = False
                        CSMarkerPictureBox_Delete(DeleteDataRow)
                    Next
                End If
            End If

        End If

        ' This lookup does not filter on CtlDelete, and only the first matching row is processed
        ' because every path exits the loop.
        msDELETEdr = S_DATATABLE_FORMAT.Select("CtlName = '" & S_MOUSEDOWN & "'")
        If msDELETEdr.Length = 0 Then Exit Sub

        For Each DeleteDataRow As DataRow In msDELETEdr
            DeleteDataRow.Item("CtlSelect") = True
            ' A locked row is marked selected and gets markers, but it is not brought to front and
            ' the drag origin values are not set, so it cannot be moved from here.
            If CBool(DeleteDataRow.Item("ImgLock")) = True Then

                '罫線ロックのため、マーカーの追加を行う
                If Not msControlFirstMarker Then
                    CSMarkerPictureBox_AddNew(DeleteDataRow)
                End If
                Exit Sub
            End If
            Dim objPictureBox As PictureBox
            With DeleteDataRow
                objPictureBox = CType(.Item(PD_IMAGEDATAwCtlObj), PictureBox)
                objPictureBox.BringToFront()
                Me.S_ORIGINALNAME = objPictureBox.Name
                ' S_ORIGINALSIZE receives the click offset inside the box, not the box's
                ' dimensions.
                Me.S_ORIGINALSIZE = New Size(e.X, e.Y)

            End With

            If Not msControlFirstMarker Then
                CSMarkerPictureBox_AddNew(DeleteDataRow)
            End If

            ' Leaves after the first row, so duplicate names beyond the first are never touched.
            Exit Sub
        Next

    End Sub

End Class
