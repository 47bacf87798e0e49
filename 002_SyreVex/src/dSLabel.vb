' Edits a label string and then either hands it back to the caller or places it as a new label
' object on a layout surface. When customOwner is unset, OK copies the text into strLabelText and
' closes the form. With an owner, OK builds the label in one of two ways: as a CSFormatPictureBox
' inside customPictureBox with a prepared DataTable row, or as a RectangleShape in customConte
' with a print-context record. Both ways publish their result through shared globals. The caller
' sets strLabelText and the custom* properties before the form loads or OK is pressed, and Enter
' moves focus like Tab.
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.PowerPacks

Public Class dSLabel
    ''' <summary>
    ''' Only tested for Nothing: when unset, the form acts as a plain text-entry dialog and the
    ''' placement paths are skipped.
    ''' </summary>
    Public Property customOwner As Form = Nothing
    Public Property customConte As ShapeContainer = Nothing
    Public Property customPanel As Panel = Nothing
    Public Property customPictureBox As PictureBox = Nothing
    ''' <summary>
    ''' Pixel offsets used for the new label when no selected or earlier object gives a position to
    ''' place it under.
    ''' </summary>
    Public Property csMarginLeft As Integer = 0
    Public Property csMarginTop As Integer = 0
    ''' <summary>
    ''' Rows need boolean CtlDelete, ImgLock and CtlSelect columns and a control in
    ''' PD_IMAGEDATAwCtlObj that is cast to PictureBox; the row count also numbers the new label.
    ''' </summary>
    Public Property csDATATABLE_ADDITEM As DataTable = Nothing

    ''' <summary>
    ''' In the shape path, a solid border marks a selected shape and a dotted one marks an
    ''' unselected shape.
    ''' </summary>
    Const C_OBJ_NONSELECT As DashStyle = DashStyle.Dot
    Const C_OBJ_RETSELECT As DashStyle = DashStyle.Solid

    Dim sMsg As PD_XML_MSGBOX_TYPE = Nothing

    <System.Security.Permissions.UIPermission(Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' エンターキーが押された時の処理
        If (TypeOf Me.ActiveControl Is Button) Then
            Return MyBase.ProcessDialogKey(keyData)
        ElseIf (keyData And Keys.KeyCode) = Keys.Enter _
                    AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
            ' Tabで次にフォーカスを移す
            Me.ProcessTabKey(((keyData And Keys.Shift) <> Keys.Shift))
            Return True
        Else
            ' 処理を継続する
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Public Property strLabelText As String

    Private Sub dSLabel_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Runs on every activation, so returning to the form always puts the caret back in the
        ' text box.
        Me.textLabelString.Focus()
    End Sub

    Private Sub dSLabel_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Call PS_SETSTATUS(0, "")
    End Sub

    Private Sub dSLabel_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.KeyPreview = True

        ' The caption is looked up in the DspMessage XML by this form's Name.
        Me.Text = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text")

        Me.Font = PD_FONT_POPUP

        Try

            ' A False result shows an error box from the ErrMessage XML, and an exception shows
            ' Err.Description; in both cases loading goes on and the text box is still filled.
            If Not PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) Then
                sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
                MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        ' Seeds the editor with the text the caller put in strLabelText.
        textLabelString.Text = strLabelText
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        ' When the box has no text, a message is shown and the form stays open.
        If Nothing = textLabelString.Text Then
            ' 編集文字無しの場合は終了
            Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonOK"), "MsgBox" & PF_XMLSTRING_INDEX("NullString"))
        Else
            If customOwner Is Nothing Then

                strLabelText = textLabelString.Text

                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()

            Else
                ' Which surface was supplied chooses the path: a picture box uses the DataTable
                ' model, otherwise the shape container is used.
                If customPictureBox Is Nothing Then
                    Call S_RET_LABELADD_OLD()
                Else
                    Call S_RET_LABELADD()
                End If
            End If
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub S_RET_LABELADD()
        Dim nMaxPos As Integer = 0
        ' Starts at the margins and is moved down below the lowest selected object, if there is
        ' one.
        Dim iPosX As Integer = csMarginLeft
        Dim iPosY As Integer = csMarginTop

        Dim strLabelString As String = Nothing
        Dim iLength As Integer = 0

        Dim iFILDSSU As Integer = -1

        Dim ctlLABEL As New CSFormatPictureBox
        Dim DrawFONT As Font = PD_FONT_PRINT
        Dim DrawFORMAT As New StringFormat()

        'FormatFlagsプロパティに、StringFormatFlags列挙体の値を設定する
        DrawFORMAT.FormatFlags = StringFormatFlags.FitBlackBox

        ' 文字列の表示座標（一番大きいNo.の座標とする）
        nMaxPos = csDATATABLE_ADDITEM.Rows.Count

        ' Only live, unlocked, selected objects are used to find the position.
        Dim ArrRow() As DataRow = csDATATABLE_ADDITEM.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")

        If ArrRow.Length > 0 Then
            For Each r As DataRow In ArrRow
                Dim pImage As PictureBox = CType(r(PD_IMAGEDATAwCtlObj), PictureBox)

                ' Keeps the object with the greatest bottom edge, e.g. selected bottoms of 40 and
                ' 90 give Y 90 with that object's Left as X.
                If iPosY < pImage.Bottom Then
                    iPosX = pImage.Left
                    iPosY = pImage.Bottom
                End If

                pImage = Nothing
            Next
        End If

        iFILDSSU = 0

        ' 文字数チェック
        strLabelString = textLabelString.Text
        ' The length is a byte count from P_SJis, not a character count, and it fills both digit
        ' columns.
        iLength = P_SJis.GetByteCount(strLabelString)

        Dim RowADDITEM As DataRow = csDATATABLE_ADDITEM.NewRow

        RowADDITEM(PD_IMAGEDATA_TYPE) = 0
        RowADDITEM(PD_IMAGEDATA_DATANO) = iFILDSSU

        RowADDITEM(PD_IMAGEDATA_TEXT) = strLabelString
        RowADDITEM(PD_IMAGEDATAwDigit) = iLength
        RowADDITEM(PD_IMAGEDATAwFieldDigit) = iLength
        RowADDITEM(PD_IMAGEDATAwFont) = DrawFONT
        ' VB converts the string to Integer before calling Color.FromArgb.
        RowADDITEM(PD_IMAGEDATAwFontColor) = Color.FromArgb("-16777216")
        RowADDITEM(PD_IMAGEDATA_ALIGN) = 0
        RowADDITEM(PD_IMAGEDATA_SCALING) = 100

        ' The current row count is the suffix and tag, e.g. 3 rows give "picImg3" with tag 3.
        ctlLABEL.Name = "picImg" & nMaxPos
        RowADDITEM(PD_IMAGEDATAwCtlName) = ctlLABEL.Name

        ctlLABEL.Tag = nMaxPos
        RowADDITEM(PD_IMAGEDATAwCtlTag) = nMaxPos

        ctlLABEL.Location = New Drawing.Point(iPosX, iPosY)
        RowADDITEM(PD_IMAGEDATAwCtlTop) = ctlLABEL.Top
        RowADDITEM(PD_IMAGEDATAwCtlLeft) = ctlLABEL.Left

        ctlLABEL.Size = PF_PRINTOBJSIZE(DrawFONT, 0, strLabelString)
        RowADDITEM(PD_IMAGEDATAwCtlHeight) = ctlLABEL.Height
        RowADDITEM(PD_IMAGEDATAwCtlWidth) = ctlLABEL.Width

        ctlLABEL.BackColor = Color.Transparent
        ctlLABEL.BorderLineStyle = DashStyle.Solid
        ctlLABEL.BorderLineColor = PD_PRINTIMAGE_COLOR_LABEL

        ' The wCtl columns keep raw pixels, while these columns hold the same values scaled by
        ' PD_PIXELSMM_X and PD_PIXELSMM_Y.
        RowADDITEM(PD_IMAGEDATA_TOP) = ctlLABEL.Top * PD_PIXELSMM_Y
        RowADDITEM(PD_IMAGEDATA_LEFT) = ctlLABEL.Left * PD_PIXELSMM_X
        RowADDITEM(PD_IMAGEDATA_HEIGHT) = ctlLABEL.Height * PD_PIXELSMM_Y
        RowADDITEM(PD_IMAGEDATA_WIDTH) = ctlLABEL.Width * PD_PIXELSMM_X

        RowADDITEM(PD_IMAGEDATAwCtlObj) = ctlLABEL

        ' Setting Parent puts the control in customPictureBox's Controls, so it becomes visible
        ' there.
        ctlLABEL.Parent = customPictureBox

        ctlLABEL.BringToFront()

        ' The new row is handed over through PD_ROWFORMAT rather than added to csDATATABLE_ADDITEM
        ' here.
        PD_ROWFORMAT = RowADDITEM

        Dim dmyPic As New TextBox
        dmyPic.Name = "DmyPic" & nMaxPos
        ' Adding and at once removing a named TextBox raises the panel's ControlAdded and
        ' ControlRemoved events without leaving a child behind.
        customPanel.Controls.Add(dmyPic)
        customPanel.Controls.Remove(dmyPic)

        ' DialogResult is set to OK, but Close is not called on this path.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub S_RET_LABELADD_OLD()
        Dim nMaxCntNo As Integer = 0
        Dim iPosX As Integer = 0
        Dim iPosY As Integer = 0

        Dim i As Integer = 0
        Dim x As Integer = 0

        Dim bFirstflg As Boolean = False


        Dim strLabelString As String = Nothing
        Dim iLength As Integer = 0

        Dim iFILDSSU_VAL As Integer = -1

        Dim ctlLABEL As Form = New Form
        Dim picLABEL As New PictureBox
        Dim rectLABEL As New RectangleShape()
        Dim DrawFONT As Font = PD_FONT_PRINT
        Dim PrintImageLog As PC_PRINTIMAGE_CONTEXT = Nothing
        Dim bSolidBrush As Brush
        Dim DrawFORMAT As New StringFormat()

        'FormatFlagsプロパティに、StringFormatFlags列挙体の値を設定する
        DrawFORMAT.FormatFlags = StringFormatFlags.FitBlackBox

        ' コンテキストに文字列の情報を保存
        iFILDSSU_VAL = 0

        strLabelString = textLabelString.Text
        iLength = P_SJis.GetByteCount(strLabelString)

        ' Fills the print-context record with the same text, length, font and alignment data that
        ' the DataTable path writes into its row.
        PrintImageLog.sDATATYPE = 0
        PrintImageLog.sFILDSNO = iFILDSSU_VAL
        PrintImageLog.sTEXT = strLabelString
        PrintImageLog.sLENG = iLength
        PrintImageLog.sFONT = DrawFONT
        PrintImageLog.sFONTCOLOR = Color.FromArgb("-16777216")
        PrintImageLog.sALIGNMENT = 0
        PrintImageLog.sSCALING = 100

        bSolidBrush = New SolidBrush(PrintImageLog.sFONTCOLOR)

        ' 文字列の表示座標（一番大きいNo.の座標とする）
        For i = 0 To customConte.Shapes.Count - 1
            If TypeOf customConte.Shapes.Item(i) Is RectangleShape Then
                Dim rectLST As RectangleShape = customConte.Shapes.Item(i)
                ' PadRight(6) stops Substring from throwing on names shorter than six characters.
                If rectLST.Name.PadRight(6).Substring(0, 6) = "picImg" Then
                    ' The tag must convert to Integer, or CInt throws; this finds the highest
                    ' number and the bottom-left of that shape.
                    If CInt(rectLST.Tag) > nMaxCntNo Then
                        nMaxCntNo = CInt(rectLST.Tag)
                        iPosX = rectLST.Left
                        iPosY = rectLST.Top + rectLST.Height
                    End If
                End If
                rectLST = Nothing
            End If
        Next

        ' The new shape joins customConte before the selection scan, so that scan also sees it.
        rectLABEL.Parent = customConte

        ' 選択中のShapeをチェックする
        For i = 0 To customConte.Shapes.Count - 1
            If TypeOf customConte.Shapes.Item(i) Is RectangleShape Then
                Dim rectLST As RectangleShape = customConte.Shapes.Item(i)

                If rectLST.Name.PadRight(6).Substring(0, 6) = "picImg" Then
                    ' Each selected label shape is deselected, and its bottom-left may replace the
                    ' position from the highest-numbered shape.
                    If rectLST.BorderStyle = C_OBJ_RETSELECT Then
                        ' 選択解除
                        rectLST.BorderStyle = C_OBJ_NONSELECT
                        ' 手書き伝票内の印影移動時に位置をもとに戻せるように
                        If bFirstflg = False Then
                            ' The first selected shape sets the position; later ones replace it
                            ' only when their bottom edge is lower.
                            iPosX = rectLST.Left
                            iPosY = rectLST.Top + rectLST.Height
                            bFirstflg = True
                        Else
                            If iPosY < rectLST.Top + rectLST.Height Then
                                iPosX = rectLST.Left
                                iPosY = rectLST.Top + rectLST.Height
                            End If
                        End If
                    End If
                End If
                rectLST = Nothing
            End If
        Next
        ' & binds looser than +, so a highest tag of 4 gives the name "picImg5" and tag 5.
        rectLABEL.Name = "picImg" & nMaxCntNo + 1
        rectLABEL.Tag = nMaxCntNo + 1
        ' When no numbered shape was found, the margins are used even if a selected shape set
        ' iPosX and iPosY.
        If nMaxCntNo = 0 Then
            rectLABEL.Location = New Drawing.Point(csMarginLeft, csMarginTop)
        Else
            rectLABEL.Location = New Drawing.Point(iPosX, iPosY)
        End If

        rectLABEL.Size = New Drawing.Size(100, 25)
        rectLABEL.Size = PF_STRINGSIZE(rectLABEL, DrawFONT, 0, strLabelString)
        rectLABEL.BackColor = Color.Transparent
        ' A dashed border marks the new shape apart from selected (solid) and unselected (dotted)
        ' ones.
        rectLABEL.BorderStyle = DashStyle.Dash
        rectLABEL.BorderColor = PD_PRINTIMAGE_COLOR_LABEL

        rectLABEL.SelectionColor = Color.Transparent
        rectLABEL.FillStyle = FillStyle.Transparent


        rectLABEL.BringToFront()

        ' コンテキストに画像の位置情報を保存
        PrintImageLog.sRECTTOP = rectLABEL.Top * PD_PIXELSMM_Y
        PrintImageLog.sRECTLEFT = rectLABEL.Left * PD_PIXELSMM_X
        PrintImageLog.sRECTHEIGHT = rectLABEL.Height * PD_PIXELSMM_Y
        PrintImageLog.sRECTWIDTH = rectLABEL.Width * PD_PIXELSMM_X

        ' The finished record is handed to the caller through PD_PRINTIMAGE_SET.
        PD_PRINTIMAGE_SET = PrintImageLog

        bSolidBrush.Dispose()

        Dim dmyPic As New TextBox
        dmyPic.Name = "DmyPic" & nMaxCntNo + 1
        customPanel.Controls.Add(dmyPic)
        customPanel.Controls.Remove(dmyPic)

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
