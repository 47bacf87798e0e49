' Shows and removes the small red PictureBox handles drawn around a selected layout item on
' S_MAINPICTUREBOX. CSMarkerPictureBox_AddNew reads the item's control and kind from its DataRow,
' places either two handles or an eight-handle frame on its edges and corners, and wires the new
' handles to the marker mouse handlers. CSMarkerPictureBox_Delete disposes those handles again. A
' handle is found only by its name, which is a four-letter set prefix, a two-letter position code
' and the item's control name, so both methods must pick the prefix from the same row fields in
' the same order.
Imports System.Drawing.Drawing2D
Imports VB = Microsoft.VisualBasic

Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

#Region "選択項目のマーカーPictureBox"
    ''' <summary>選択項目のマーカーを表示</summary>
    ''' <param name="row">マーカー表示する項目のdataRow</param>
    Private Sub CSMarkerPictureBox_AddNew(ByVal row As DataRow)
        ' Each call builds one handle set and collects the new names in strNameChain, separated by
        ' semicolons. Properties shared by every handle (tag, color, border, mouse handlers,
        ' z-order) are set afterwards in one pass over those names. Positions come from the item's
        ' bounds at this moment, so the handles do not follow later moves or resizes of the item
        ' unless they are built again.
        Dim objColor As System.Drawing.Color = Color.Red
        ' The row must hold the item's PictureBox in this column; the cast fails for any other
        ' kind of control.
        Dim objCtlObj As PictureBox = row.Item(BasConst.PD_IMAGEDATAwCtlObj)
        Dim strCtlName As String = objCtlObj.Name
        ' Tag is read with ToString, so the item control must carry a non-null Tag; the same text
        ' is copied onto every handle below.
        Dim strTag As String = objCtlObj.Tag.ToString
        ' Edges and size are read once here, and every handle rectangle below is derived from
        ' these six values.
        Dim ctlLeft As Integer = objCtlObj.Left
        Dim ctlTop As Integer = objCtlObj.Top
        Dim ctlRight As Integer = objCtlObj.Right
        Dim ctlBottom As Integer = objCtlObj.Bottom
        Dim ctlWidth As Integer = objCtlObj.Width
        Dim ctlHeight As Integer = objCtlObj.Height
        ' x1 and y1 are used only by the two-handle set, and x2 and y2 only by the eight-handle
        ' frames.
        Dim x1 As Integer = 0
        Dim y1 As Integer = 0
        Dim x2 As Integer = 0
        Dim y2 As Integer = 0
        Dim objCtls As PictureBox = Nothing
        Dim strNameChain As String = ""
        ' Case order matters: a type value that matches the first list never reaches the Graphic
        ' case. Delete repeats this dispatch exactly so that it searches for the same prefix.
        Select Case CType(row.Item(BasConst.PD_IMAGEDATA_TYPE), Integer)
            Case 0, 1, 2, 3, 4, 5, 8, 21 To 29
                ' Only when ImgBarType is 0 and the align value is 0 to 3 does the item get the
                ' reduced PtSt set of two handles on opposite sides; any other combination gets
                ' the full eight-handle PtBc frame.
                If CType(row.Item("ImgBarType"), Byte) = 0 AndAlso 4 > CType(row.Item(BasConst.PD_IMAGEDATA_ALIGN), Byte) Then
                    ' An angle of 90 or 270 places the pair above and below the item with vertical
                    ' resize cursors; any other angle, including 0 and 180, places it left and
                    ' right with horizontal cursors.
                    Select Case CType(row.Item(BasConst.PD_IMAGEDATA_KAKUDO), Integer)
                        Case 90, 270
                            ' x1 centers the handle horizontally. For Left 100, Width 40 and a
                            ' mark width of 6, x1 = 100 + 34 \ 2 = 117, so the handle spans 117 to
                            ' 123 around the center 120. Integer division drops the half pixel
                            ' when the difference is odd.
                            x1 = ctlLeft + (ctlWidth - C_MARKWIDTH) \ 2
                            objCtls = New PictureBox
                            ' Setting Parent adds the handle to S_MAINPICTUREBOX.Controls, which
                            ' is where the name lookups at the end of this method and in Delete
                            ' find it.
                            objCtls.Parent = S_MAINPICTUREBOX
                            objCtls.Name = "PtStTC" & strCtlName
                            ' Subtracting C_MARKHALFHEIGHT from Top shifts the handle up so that
                            ' it sits over the item's top edge instead of below it.
                            objCtls.Bounds = New Rectangle(x1, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                            objCtls.Cursor = Cursors.SizeNS
                            ' The name goes into the chain so the final loop can find this handle
                            ' again after objCtls has been reused for the next one.
                            strNameChain &= objCtls.Name & ";"
                            objCtls = New PictureBox
                            objCtls.Parent = S_MAINPICTUREBOX
                            objCtls.Name = "PtStBC" & strCtlName
                            objCtls.Bounds = New Rectangle(x1, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                            objCtls.Cursor = Cursors.SizeNS
                            strNameChain &= objCtls.Name & ";"
                        Case Else
                            ' y1 centers the pair vertically, in the same way that x1 does for the
                            ' 90 and 270 case.
                            y1 = ctlTop + (ctlHeight - C_MARKHEIGHT) \ 2
                            objCtls = New PictureBox
                            objCtls.Parent = S_MAINPICTUREBOX
                            objCtls.Name = "PtStCL" & strCtlName
                            objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, y1, C_MARKWIDTH, C_MARKHEIGHT)
                            objCtls.Cursor = Cursors.SizeWE
                            strNameChain &= objCtls.Name & ";"
                            objCtls = New PictureBox
                            objCtls.Parent = S_MAINPICTUREBOX
                            objCtls.Name = "PtStCR" & strCtlName
                            objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, y1, C_MARKWIDTH, C_MARKHEIGHT)
                            objCtls.Cursor = Cursors.SizeWE
                            strNameChain &= objCtls.Name & ";"
                    End Select
                Else
                    ' x2 and y2 are the centered positions for the middle handle on each edge; the
                    ' corner handles use the item's own edges shifted by the half sizes.
                    x2 = ctlLeft + (ctlWidth - C_MARKWIDTH) \ 2
                    y2 = ctlTop + (ctlHeight - C_MARKHEIGHT) \ 2
                    objCtls = New PictureBox
                    objCtls.Parent = S_MAINPICTUREBOX
                    objCtls.Name = "PtBcTL" & strCtlName
                    objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                    ' Corner cursors follow the diagonal through the corner: top-left and
                    ' bottom-right use NWSE, while top-right and bottom-left use NESW.
                    objCtls.Cursor = Cursors.SizeNWSE
                    strNameChain &= objCtls.Name & ";"
                    objCtls = New PictureBox
                    objCtls.Parent = S_MAINPICTUREBOX
                    objCtls.Name = "PtBcTC" & strCtlName
                    objCtls.Tag = strTag
                    objCtls.Bounds = New Rectangle(x2, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                    objCtls.Cursor = Cursors.SizeNS
                    strNameChain &= objCtls.Name & ";"
                    objCtls = New PictureBox
                    objCtls.Parent = S_MAINPICTUREBOX
                    objCtls.Name = "PtBcTR" & strCtlName
                    objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                    objCtls.Cursor = Cursors.SizeNESW
                    strNameChain &= objCtls.Name & ";"
                    objCtls = New PictureBox
                    objCtls.Parent = S_MAINPICTUREBOX
                    objCtls.Name = "PtBcCL" & strCtlName
                    objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, y2, C_MARKWIDTH, C_MARKHEIGHT)
                    objCtls.Cursor = Cursors.SizeWE
                    strNameChain &= objCtls.Name & ";"
                    objCtls = New PictureBox
                    objCtls.Parent = S_MAINPICTUREBOX
                    objCtls.Name = "PtBcCR" & strCtlName
                    objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, y2, C_MARKWIDTH, C_MARKHEIGHT)
                    objCtls.Cursor = Cursors.SizeWE
                    strNameChain &= objCtls.Name & ";"
                    objCtls = New PictureBox
                    objCtls.Parent = S_MAINPICTUREBOX
                    objCtls.Name = "PtBcBL" & strCtlName
                    objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                    objCtls.Cursor = Cursors.SizeNESW
                    strNameChain &= objCtls.Name & ";"
                    objCtls = New PictureBox
                    objCtls.Parent = S_MAINPICTUREBOX
                    objCtls.Name = "PtBcBC" & strCtlName
                    objCtls.Bounds = New Rectangle(x2, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                    objCtls.Cursor = Cursors.SizeNS
                    strNameChain &= objCtls.Name & ";"
                    objCtls = New PictureBox
                    objCtls.Parent = S_MAINPICTUREBOX
                    objCtls.Name = "PtBcBR" & strCtlName
                    objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                    objCtls.Cursor = Cursors.SizeNWSE
                    strNameChain &= objCtls.Name & ";"
                End If
            Case VP.CtlID.Graphic
                ' Graphic type 0 gets an eight-handle frame with the PtLn prefix; every other
                ' graphic type gets the same layout with the PtBx prefix.
                Select Case CType(row.Item(BasConst.PD_IMAGEDATA_GRAPHICTYPE), Byte)
                    Case 0
                        ' Positions and cursors match the PtBc frame. Only the prefix differs, and
                        ' Delete relies on that prefix to rebuild the matching names.
                        x2 = ctlLeft + (ctlWidth - C_MARKWIDTH) \ 2
                        y2 = ctlTop + (ctlHeight - C_MARKHEIGHT) \ 2
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtLnTL" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNWSE
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtLnTC" & strCtlName
                        objCtls.Bounds = New Rectangle(x2, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNS
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtLnTR" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNESW
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtLnCL" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, y2, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeWE
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtLnCR" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, y2, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeWE
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtLnBL" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNESW
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtLnBC" & strCtlName
                        objCtls.Bounds = New Rectangle(x2, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNS
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtLnBR" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNWSE
                        strNameChain &= objCtls.Name & ";"

                    ' A non-zero graphic type uses the PtBx prefix, the same one that types 11 and
                    ' 12 use below, so Delete treats the two kinds alike.
                    Case Else
                        x2 = ctlLeft + (ctlWidth - C_MARKWIDTH) \ 2
                        y2 = ctlTop + (ctlHeight - C_MARKHEIGHT) \ 2
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtBxTL" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNWSE
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtBxTC" & strCtlName
                        objCtls.Bounds = New Rectangle(x2, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNS
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtBxTR" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNESW
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtBxCL" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, y2, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeWE
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtBxCR" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, y2, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeWE
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtBxBL" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNESW
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtBxBC" & strCtlName
                        objCtls.Bounds = New Rectangle(x2, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNS
                        strNameChain &= objCtls.Name & ";"
                        objCtls = New PictureBox
                        objCtls.Parent = S_MAINPICTUREBOX
                        objCtls.Name = "PtBxBR" & strCtlName
                        objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                        objCtls.Cursor = Cursors.SizeNWSE
                        strNameChain &= objCtls.Name & ";"
                End Select

            ' Types 11 and 12 get the eight-handle PtBx frame, identical in names and positions to
            ' a non-zero graphic type.
            Case 11, 12
                x2 = ctlLeft + (ctlWidth - C_MARKWIDTH) \ 2
                y2 = ctlTop + (ctlHeight - C_MARKHEIGHT) \ 2
                objCtls = New PictureBox
                objCtls.Parent = S_MAINPICTUREBOX
                objCtls.Name = "PtBxTL" & strCtlName
                objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                objCtls.Cursor = Cursors.SizeNWSE
                strNameChain &= objCtls.Name & ";"
                objCtls = New PictureBox
                objCtls.Parent = S_MAINPICTUREBOX
                objCtls.Name = "PtBxTC" & strCtlName
                objCtls.Bounds = New Rectangle(x2, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                objCtls.Cursor = Cursors.SizeNS
                strNameChain &= objCtls.Name & ";"
                objCtls = New PictureBox
                objCtls.Parent = S_MAINPICTUREBOX
                objCtls.Name = "PtBxTR" & strCtlName
                objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, ctlTop - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                objCtls.Cursor = Cursors.SizeNESW
                strNameChain &= objCtls.Name & ";"
                objCtls = New PictureBox
                objCtls.Parent = S_MAINPICTUREBOX
                objCtls.Name = "PtBxCL" & strCtlName
                objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, y2, C_MARKWIDTH, C_MARKHEIGHT)
                objCtls.Cursor = Cursors.SizeWE
                strNameChain &= objCtls.Name & ";"
                objCtls = New PictureBox
                objCtls.Parent = S_MAINPICTUREBOX
                objCtls.Name = "PtBxCR" & strCtlName
                objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, y2, C_MARKWIDTH, C_MARKHEIGHT)
                objCtls.Cursor = Cursors.SizeWE
                strNameChain &= objCtls.Name & ";"
                objCtls = New PictureBox
                objCtls.Parent = S_MAINPICTUREBOX
                objCtls.Name = "PtBxBL" & strCtlName
                objCtls.Bounds = New Rectangle(ctlLeft - C_MARKHALFWIDTH, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                objCtls.Cursor = Cursors.SizeNESW
                strNameChain &= objCtls.Name & ";"
                objCtls = New PictureBox
                objCtls.Parent = S_MAINPICTUREBOX
                objCtls.Name = "PtBxBC" & strCtlName
                objCtls.Bounds = New Rectangle(x2, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                objCtls.Cursor = Cursors.SizeNS
                strNameChain &= objCtls.Name & ";"
                objCtls = New PictureBox
                objCtls.Parent = S_MAINPICTUREBOX
                objCtls.Name = "PtBxBR" & strCtlName
                objCtls.Bounds = New Rectangle(ctlRight - C_MARKHALFWIDTH, ctlBottom - C_MARKHALFHEIGHT, C_MARKWIDTH, C_MARKHEIGHT)
                objCtls.Cursor = Cursors.SizeNWSE
                strNameChain &= objCtls.Name & ";"

            ' Any other type adds no handle. Instead it removes every handle of every item from
            ' S_MAINPICTUREBOX, so strNameChain stays empty and the final loop is skipped.
            Case Else
                ' Names are gathered into a comma-joined string first and disposed only after the
                ' For Each ends, because disposing a control removes it from the Controls
                ' collection being enumerated.
                Dim strDeleteCtlName As String = Nothing
                For Each mctl As Control In S_MAINPICTUREBOX.Controls
                    If mctl.Name Is Nothing Then Continue For
                    ' In VB, comparing with Nothing is also true for an empty string, so unnamed
                    ' controls are skipped here.
                    If mctl.Name.ToString() = Nothing Then Continue For
                    ' PadRight(4) keeps Substring from throwing on names shorter than four
                    ' characters; such padded names never equal a prefix.
                    Select Case mctl.Name.PadRight(4).Substring(0, 4)
                        Case "PtSt", "PtLn", "PtBx", "PtBc"
                            ' Each match is appended with a leading comma, so the string starts
                            ' with one comma that Substring(1) removes below; with no match the
                            ' string stays Nothing.
                            strDeleteCtlName &= "," & mctl.Name.ToString()
                    End Select
                Next
                ' <> Nothing is false for both Nothing and an empty string, so disposal runs only
                ' when at least one handle was found.
                If strDeleteCtlName <> Nothing Then
                    strDeleteCtlName = strDeleteCtlName.Substring(1)
                    Dim CtlNames() As String = strDeleteCtlName.Split(CChar(","))
                    For i As Integer = 0 To CtlNames.Length - 1
                        ' Disposing a control removes it from S_MAINPICTUREBOX, and each name here
                        ' came from a live child, so the lookup finds it.
                        Me.S_MAINPICTUREBOX.Controls.Item(CtlNames(i)).Dispose()
                    Next
                End If
        End Select

        ' An empty chain means no handle was created, which happens only in the Case Else branch
        ' above.
        If "" <> strNameChain Then
            ' The trailing semicolon is cut before Split so that no empty name is looked up; the
            ' chain "PtStCLImg1;PtStCRImg1;" becomes the two names PtStCLImg1 and PtStCRImg1.
            Dim CtlNames() As String = strNameChain.Substring(0, strNameChain.Length - 1).Split(";"c)
            For i As Integer = 0 To CtlNames.Length - 1
                ' Handles are looked up by name, and Item returns the first child with a matching
                ' key, so a handle name must be unique among the children of S_MAINPICTUREBOX for
                ' the new handle to receive these settings.
                With CType(Me.S_MAINPICTUREBOX.Controls.Item(CtlNames(i)), PictureBox)
                    .Tag = strTag
                    ' objColor is fixed to red above, so every handle is drawn as a solid red
                    ' block with no border.
                    .BackColor = objColor
                    .BorderStyle = BorderStyle.None
                    ' All handles share these two handlers, which receive the pressed handle as
                    ' sender; the handle carries the item's Tag text.
                    AddHandler .MouseDown, AddressOf CSMarkerPictureBox_MouseDown
                    AddHandler .MouseUp, AddressOf CSMarkerPictureBox_MouseUp
                    ' BringToFront keeps the handle above the item control, whose edges its
                    ' rectangle overlaps.
                    .BringToFront()
                End With
            Next
        End If
    End Sub

    ''' <summary>選択項目のマーカーを非表示</summary>
    ''' <param name="row">マーカー表示を消す項目のdataRow</param>
    Private Sub CSMarkerPictureBox_Delete(ByVal row As DataRow)
        ' The item name comes from the row's CtlName column rather than from the control, so it
        ' must equal the Name that AddNew used when it built the handle names.
        Dim strCtlName As String = row.Item("CtlName").ToString
        Dim strNameChain As String = ""
        ' This dispatch mirrors AddNew case by case. If the row's type, bar type, align or graphic
        ' type has changed since the handles were built, a different prefix is searched and the
        ' old handles remain.
        Select Case CType(row.Item(BasConst.PD_IMAGEDATA_TYPE), Integer)
            Case 0, 1, 2, 3, 4, 5, 8, 21 To 29
                If CType(row.Item("ImgBarType"), Byte) = 0 AndAlso 4 > CType(row.Item(BasConst.PD_IMAGEDATA_ALIGN), Byte) Then
                    ' All four PtSt positions are tried because AddNew creates either the
                    ' top/bottom pair or the left/right pair depending on the angle, which may
                    ' have changed since; ContainsKey skips the pair that was not built.
                    For i As Integer = 0 To 4 - 1
                        Select Case i
                            Case 0
                                strNameChain = "PtStTC" & strCtlName
                            Case 1
                                strNameChain = "PtStBC" & strCtlName
                            Case 2
                                strNameChain = "PtStCL" & strCtlName
                            Case 3
                                strNameChain = "PtStCR" & strCtlName
                        End Select
                        ' ContainsKey prevents a Dispose call on Nothing when this handle was
                        ' never created or has already been removed.
                        If Me.S_MAINPICTUREBOX.Controls.ContainsKey(strNameChain) Then
                            Me.S_MAINPICTUREBOX.Controls.Item(strNameChain).Dispose()
                        End If
                    Next
                Else
                    ' The eight names cover the PtBc frame from top-left to bottom-right, in the
                    ' same order in which AddNew creates them.
                    For i As Integer = 0 To 8 - 1
                        Select Case i
                            Case 0
                                strNameChain = "PtBcTL" & strCtlName
                            Case 1
                                strNameChain = "PtBcTC" & strCtlName
                            Case 2
                                strNameChain = "PtBcTR" & strCtlName
                            Case 3
                                strNameChain = "PtBcCL" & strCtlName
                            Case 4
                                strNameChain = "PtBcCR" & strCtlName
                            Case 5
                                strNameChain = "PtBcBL" & strCtlName
                            Case 6
                                strNameChain = "PtBcBC" & strCtlName
                            Case 7
                                strNameChain = "PtBcBR" & strCtlName
                        End Select
                        If Me.S_MAINPICTUREBOX.Controls.ContainsKey(strNameChain) Then
                            Me.S_MAINPICTUREBOX.Controls.Item(strNameChain).Dispose()
                        End If
                    Next
                End If
            Case VP.CtlID.Graphic
                ' Graphic type 0 uses the PtLn names and any other graphic type uses the PtBx
                ' names, matching AddNew.
                Select Case CType(row.Item(BasConst.PD_IMAGEDATA_GRAPHICTYPE), Byte)
                    Case 0
                        For i As Integer = 0 To 8 - 1
                            Select Case i
                                Case 0
                                    strNameChain = "PtLnTL" & strCtlName
                                Case 1
                                    strNameChain = "PtLnTC" & strCtlName
                                Case 2
                                    strNameChain = "PtLnTR" & strCtlName
                                Case 3
                                    strNameChain = "PtLnCL" & strCtlName
                                Case 4
                                    strNameChain = "PtLnCR" & strCtlName
                                Case 5
                                    strNameChain = "PtLnBL" & strCtlName
                                Case 6
                                    strNameChain = "PtLnBC" & strCtlName
                                Case 7
                                    strNameChain = "PtLnBR" & strCtlName
                            End Select
                            If Me.S_MAINPICTUREBOX.Controls.ContainsKey(strNameChain) Then
                                Me.S_MAINPICTUREBOX.Controls.Item(strNameChain).Dispose()
                            End If
                        Next
                    Case Else
                        For i As Integer = 0 To 8 - 1
                            Select Case i
                                Case 0
                                    strNameChain = "PtBxTL" & strCtlName
                                Case 1
                                    strNameChain = "PtBxTC" & strCtlName
                                Case 2
                                    strNameChain = "PtBxTR" & strCtlName
                                Case 3
                                    strNameChain = "PtBxCL" & strCtlName
                                Case 4
                                    strNameChain = "PtBxCR" & strCtlName
                                Case 5
                                    strNameChain = "PtBxBL" & strCtlName
                                Case 6
                                    strNameChain = "PtBxBC" & strCtlName
                                Case 7
                                    strNameChain = "PtBxBR" & strCtlName
                            End Select
                            If Me.S_MAINPICTUREBOX.Controls.ContainsKey(strNameChain) Then
                                Me.S_MAINPICTUREBOX.Controls.Item(strNameChain).Dispose()
                            End If
                        Next
                End Select
            ' Types 11 and 12 share the PtBx names with non-zero graphic types.
            Case 11, 12
                For i As Integer = 0 To 8 - 1
                    Select Case i
                        Case 0
                            strNameChain = "PtBxTL" & strCtlName
                        Case 1
                            strNameChain = "PtBxTC" & strCtlName
                        Case 2
                            strNameChain = "PtBxTR" & strCtlName
                        Case 3
                            strNameChain = "PtBxCL" & strCtlName
                        Case 4
                            strNameChain = "PtBxCR" & strCtlName
                        Case 5
                            strNameChain = "PtBxBL" & strCtlName
                        Case 6
                            strNameChain = "PtBxBC" & strCtlName
                        Case 7
                            strNameChain = "PtBxBR" & strCtlName
                    End Select
                    If Me.S_MAINPICTUREBOX.Controls.ContainsKey(strNameChain) Then
                        Me.S_MAINPICTUREBOX.Controls.Item(strNameChain).Dispose()
                    End If
                Next
            ' Removes every control named as a handle of this item (prefix, position, item name),
            ' except the item's own control, which the next check skips.
            Case Else
                Dim strDeleteCtlName As String = Nothing
                ' Matches are collected first and disposed after the loop, for the same reason as
                ' in AddNew.
                For Each mctl As Control In S_MAINPICTUREBOX.Controls
                    If mctl.Name Is Nothing Then Continue For
                    If mctl.Name.ToString() = strCtlName Then Continue For
                    ' The length must be the item name plus six characters: four for the prefix
                    ' and two for the position. For item Img1, PtBxTLImg1 matches, PtBxTLImg12
                    ' fails the length test and ImgX1Img1 fails the prefix test. Checking the
                    ' length first also keeps Substring(6) from throwing. Unlike the Case Else in
                    ' AddNew, handles of other items are left in place.
                    If mctl.Name.Length = strCtlName.Length + 6 AndAlso mctl.Name.Substring(6) = strCtlName AndAlso Array.IndexOf(New String() {"PtSt", "PtLn", "PtBx", "PtBc"}, mctl.Name.Substring(0, 4)) >= 0 Then
                        strDeleteCtlName &= "," & mctl.Name.ToString()
                    End If
                Next
                ' Nothing here means that no handle of this item was found, and so nothing is
                ' disposed.
                If strDeleteCtlName <> Nothing Then
                    strDeleteCtlName = strDeleteCtlName.Substring(1)
                    Dim CtlNames() As String = strDeleteCtlName.Split(CChar(","))
                    For i As Integer = 0 To CtlNames.Length - 1
                        ' Each name came from a live child in the loop above, so Item finds it
                        ' without a ContainsKey check.
                        Me.S_MAINPICTUREBOX.Controls.Item(CtlNames(i)).Dispose()
                    Next
                End If
        End Select

    End Sub
#End Region

End Class
