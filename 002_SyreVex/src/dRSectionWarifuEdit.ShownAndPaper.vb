' Builds the layout editor's shapes and paper backdrop, and draws a drag outline while items are
' moved. On Shown, each print item is loaded into the shared S_PRINTIMAGE array, from the
' WarifuImage table when it has rows or otherwise from the form's entries in the message XML. A
' dotted RectangleShape is placed on S_SHAPECONTAINER for each item, with the same index in its
' Tag. S_PAPERDISPLAY sizes the rulers and the picture box and paints the paper, its margins and
' grid, and Resize repaints only the ruler numbers. The mouse-move routine draws a dashed
' rectangle around the solid-bordered shapes, offset by how far the cursor has moved from
' S_ORIGINALPOINT.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports Microsoft.VisualBasic.PowerPacks
Partial Public Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads item settings into S_PRINTIMAGE by index, then creates one shape per item and wires
    ''' the mouse and key handlers. The table path returns early, so the XML path runs only when the
    ''' table is missing or has no rows. S_RET_PICPRINT runs last in either path, after every shape
    ''' is placed.
    ''' </summary>
    Private Sub dRSectionWarifuEdit_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If PF_TABLEEXISTS("WarifuImage", 2, Nothing, False) Then  'テーブル が存在している
            PD_SQLWORK = "Select * From WarifuImage"
            Dim da As New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
            Dim dataTable1 As New DataTable
            da.Fill(dataTable1)                                                         'テーブルの取得
            ' An empty table is disposed here and control drops to the XML defaults after the
            ' outer If.
            If dataTable1.Rows.Count = 0 Then                                           'データがない
                '縮小イメージから読み込む
                dataTable1.Dispose()
                da.Dispose()
            Else
                ' The image columns are checked once, on the first row, because every row of one
                ' table has the same columns. Without ImgBmpFile the four image fields are left as
                ' they were.
                Dim IMGFILEFLG As Boolean = PF_FIELDEXISTS(dataTable1.Rows(0), "ImgBmpFile")
                Dim wFontName As String = Nothing
                Dim dt As DataTable = dataTable1               'データテーブル
                Dim i As Integer
                For i = 0 To dataTable1.Rows.Count - 1
                    '印刷項目を設定
                    Dim newItem As New RectangleShape

                    ' Tag holds the integer index i, the same index as the S_PRINTIMAGE slot.
                    ' ctl_MouseMove only counts shapes whose Tag is numeric.
                    newItem.Name = "picImg" & i
                    newItem.BorderStyle = Drawing2D.DashStyle.Dot

                    newItem.BackStyle = BackStyle.Transparent    '背景透過
                    newItem.SelectionColor = Color.Transparent     '選択時の色がわからないように透過
                    newItem.Tag = i
                    ' Each value goes through ToString before conversion, so a DBNull becomes an
                    ' empty string and CSng, CInt or CByte will throw. These columns must hold
                    ' values.
                    S_PRINTIMAGE(i).sRECTTOP = CSng(dt.Rows(i).Item("ImgTop").ToString)
                    S_PRINTIMAGE(i).sRECTLEFT = CSng(dt.Rows(i).Item("ImgLeft").ToString)
                    S_PRINTIMAGE(i).sRECTHEIGHT = CSng(dt.Rows(i).Item("ImgHeight").ToString)
                    S_PRINTIMAGE(i).sRECTWIDTH = CSng(dt.Rows(i).Item("ImgWidth").ToString)
                    S_PRINTIMAGE(i).sDATATYPE = CByte(dt.Rows(i).Item("ImgType").ToString)
                    S_PRINTIMAGE(i).sFILDSNO = CInt(dt.Rows(i).Item("ImgDataNo").ToString)
                    S_PRINTIMAGE(i).sALIGNMENT = CByte(dt.Rows(i).Item("ImgAlign").ToString)
                    S_PRINTIMAGE(i).sSCALING = CInt(dt.Rows(i).Item("ImgHenpei").ToString)
                    wFontName = dt.Rows(i).Item("ImgFontName").ToString
                    ' In VB an empty string equals Nothing, so an empty or null ImgFontName falls
                    ' back to PD_FONT_PRINT and ImgFontSize is not read.
                    If wFontName = Nothing Then
                        S_PRINTIMAGE(i).sFONT = PD_FONT_PRINT
                    Else
                        S_PRINTIMAGE(i).sFONT = New Font(wFontName, CSng(dt.Rows(i).Item("ImgFontSize").ToString))
                    End If
                    ' Each flag compares against the literal text "True" and ORs one more style
                    ' onto the current font. For example, Bold and Italic both "True" give Bold Or
                    ' Italic.
                    If dt.Rows(i).Item("ImgBold").ToString = "True" Then S_PRINTIMAGE(i).sFONT = New Font(S_PRINTIMAGE(i).sFONT, S_PRINTIMAGE(i).sFONT.Style Or FontStyle.Bold)
                    If dt.Rows(i).Item("ImgItalic").ToString = "True" Then S_PRINTIMAGE(i).sFONT = New Font(S_PRINTIMAGE(i).sFONT, S_PRINTIMAGE(i).sFONT.Style Or FontStyle.Italic)
                    If dt.Rows(i).Item("ImgUnderL").ToString = "True" Then S_PRINTIMAGE(i).sFONT = New Font(S_PRINTIMAGE(i).sFONT, S_PRINTIMAGE(i).sFONT.Style Or FontStyle.Underline)
                    If dt.Rows(i).Item("ImgStrike").ToString = "True" Then S_PRINTIMAGE(i).sFONT = New Font(S_PRINTIMAGE(i).sFONT, S_PRINTIMAGE(i).sFONT.Style Or FontStyle.Strikeout)
                    ' The empty check comes first, so Substring(0, 1) always has a character. An
                    ' "@" name is rebuilt after the style flags, prefixing "@" to the current font
                    ' name and keeping its size and style.
                    If wFontName <> Nothing Then
                        If wFontName.Substring(0, 1) = "@" Then
                            S_PRINTIMAGE(i).sFONT = New Font("@" + S_PRINTIMAGE(i).sFONT.Name, S_PRINTIMAGE(i).sFONT.Size, S_PRINTIMAGE(i).sFONT.Style)
                        End If
                    End If

                    ' ImgColor is a packed 32-bit ARGB integer. For example -16777216 is opaque
                    ' black.
                    S_PRINTIMAGE(i).sFONTCOLOR = Color.FromArgb(CInt(dt.Rows(i).Item("ImgColor").ToString))

                    S_PRINTIMAGE(i).sLENG = CInt(dt.Rows(i).Item("Lengs").ToString)
                    S_PRINTIMAGE(i).sTEXT = dt.Rows(i).Item("ImgText").ToString

                    If IMGFILEFLG = True Then
                        S_PRINTIMAGE(i).sIMAGEFILE = dt.Rows(i).Item("ImgBmpFile").ToString
                        S_PRINTIMAGE(i).sAUTOSET = CByte(dt.Rows(i).Item("ImgAutoSet").ToString)
                        S_PRINTIMAGE(i).sIMAGEHEIGHT = CSng(dt.Rows(i).Item("ImgBmpHeight").ToString)
                        S_PRINTIMAGE(i).sIMAGEWIDTH = CSng(dt.Rows(i).Item("ImgBmpWidth").ToString)
                    End If
                    ' In this path types 0, 11 and 12 get the label border colour. The XML path
                    ' below gives it only to type 0.
                    Select Case S_PRINTIMAGE(i).sDATATYPE
                        Case 0, 11, 12   '初期設定
                            newItem.BorderColor = PD_PRINTIMAGE_COLOR_LABEL
                        Case Else                              '基本情報
                            newItem.BorderColor = PD_PRINTIMAGE_COLOR_KIHON
                    End Select

                    ' Stored rectangles are offset by the paper margins and divided by the
                    ' PD_PIXELSMM factors to get shape coordinates. For example, left 20, margin
                    ' 10 and factor 0.25 give Left = 30 / 0.25 = 120.
                    newItem.Left = (S_PRINTIMAGE(i).sRECTLEFT + S_PAPERMARGIN_LEFT) / PD_PIXELSMM_X
                    newItem.Top = (S_PRINTIMAGE(i).sRECTTOP + S_PAPERMARGIN_TOP) / PD_PIXELSMM_Y
                    newItem.Width = S_PRINTIMAGE(i).sRECTWIDTH / PD_PIXELSMM_X
                    newItem.Height = S_PRINTIMAGE(i).sRECTHEIGHT / PD_PIXELSMM_Y


                    ' Shapes must be parented to S_SHAPECONTAINER to be shown. BringToFront keeps
                    ' each new shape above those already added.
                    newItem.Parent = S_SHAPECONTAINER
                    newItem.BringToFront()
                    AddHandler newItem.MouseDown, AddressOf picImg_MouseDown
                    AddHandler newItem.MouseUp, AddressOf picImg_MouseUp
                    AddHandler newItem.PreviewKeyDown, AddressOf picImg_PreviewKeyDown
                    AddHandler newItem.KeyUp, AddressOf picImg_KeyUp
                Next
                S_RET_PICPRINT()

                'データテーブルの消去
                Call dt.Dispose()
                da.Dispose()
                Exit Sub
            End If
        End If
        ' Fallback: one XML node per item, selected by this form's name. The node's index becomes
        ' both the S_PRINTIMAGE slot and the shape Tag.
        Dim xList As XmlNodeList = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim xElement As XmlElement
        ' This bitmap exists only to supply a Graphics for MeasureString. It is disposed after the
        ' loop.
        Dim p As New Bitmap(S_MAINPICTUREBOX.Width * 2, S_MAINPICTUREBOX.Height * 2)
        Dim g As Graphics = Graphics.FromImage(p)
        Dim prnTextArea As SizeF                        '各項目の長さ
        ' Millimetre page units make MeasureString return widths in millimetres.
        g.PageUnit = GraphicsUnit.Millimeter
        For i As Integer = 0 To xList.Count - 1
            xElement = xList(i)

            Dim newItem As New RectangleShape

            newItem.Name = "picImg" & i.ToString
            newItem.BorderStyle = Drawing2D.DashStyle.Dot
            newItem.BackStyle = BackStyle.Transparent    '背景透過
            newItem.SelectionColor = Color.Transparent   '選択時の色がわからないように透過
            newItem.Tag = i.ToString

            ' The XML has no colour or scaling entries, so these defaults are set. Any field
            ' without a matching child element keeps whatever the slot already held.
            S_PRINTIMAGE(i).sFONTCOLOR = Color.Black
            S_PRINTIMAGE(i).sSCALING = 100

            ' Child elements are matched by name in any order, and unknown names are ignored. Size
            ' creates an MS Gothic font at that point size.
            With xList.Item(i)
                For ii As Integer = 0 To .ChildNodes.Count - 1
                    Select Case .ChildNodes(ii).Name
                        Case "ID"
                            S_PRINTIMAGE(i).sFILDSNO = CInt(.ChildNodes(ii).InnerText)
                        Case "Text"
                            S_PRINTIMAGE(i).sTEXT = .ChildNodes(ii).InnerText
                        Case "Type"
                            S_PRINTIMAGE(i).sDATATYPE = CByte(.ChildNodes(ii).InnerText)
                        Case "Digit"
                            S_PRINTIMAGE(i).sLENG = CInt(.ChildNodes(ii).InnerText)
                        Case "Left"
                            S_PRINTIMAGE(i).sRECTLEFT = CSng(.ChildNodes(ii).InnerText)
                        Case "Height"
                            S_PRINTIMAGE(i).sRECTHEIGHT = CSng(.ChildNodes(ii).InnerText)
                        Case "Width"
                            S_PRINTIMAGE(i).sRECTWIDTH = CSng(.ChildNodes(ii).InnerText)
                        Case "Top"
                            S_PRINTIMAGE(i).sRECTTOP = CSng(.ChildNodes(ii).InnerText)
                        Case "Size"
                            S_PRINTIMAGE(i).sFONT = New Font("ＭＳ ゴシック", CSng(.ChildNodes(ii).InnerText))
                        Case "Alignment"
                            S_PRINTIMAGE(i).sALIGNMENT = CByte(.ChildNodes(ii).InnerText)
                        Case "Image"
                            S_PRINTIMAGE(i).sIMAGEFILE = .ChildNodes(ii).InnerText
                    End Select
                Next
            End With
            Select Case S_PRINTIMAGE(i).sDATATYPE
                Case 0   '初期設定
                    newItem.BorderColor = PD_PRINTIMAGE_COLOR_LABEL          '紫
                Case Else                              '基本情報
                    newItem.BorderColor = PD_PRINTIMAGE_COLOR_KIHON
            End Select

            ' Type 11 keeps the XML width and height. Every other type is resized to fit sLENG
            ' nines in its font. For example, Digit 6 measures "999999" with a 5000 mm wrap limit.
            If S_PRINTIMAGE(i).sDATATYPE <> 11 Then
                prnTextArea = g.MeasureString(StrDup(S_PRINTIMAGE(i).sLENG, "9"c), S_PRINTIMAGE(i).sFONT, 5000)       '最大幅(例:デフォルト 5000)
                ' Font.Height is multiplied by the same factor the shape height is divided by
                ' below, so the shape ends up one font line tall.
                S_PRINTIMAGE(i).sRECTHEIGHT = S_PRINTIMAGE(i).sFONT.Height * PD_PIXELSMM_Y
                S_PRINTIMAGE(i).sRECTWIDTH = prnTextArea.Width
            End If
            newItem.Left = (S_PRINTIMAGE(i).sRECTLEFT + S_PAPERMARGIN_LEFT) / PD_PIXELSMM_X
            newItem.Top = (S_PRINTIMAGE(i).sRECTTOP + S_PAPERMARGIN_TOP) / PD_PIXELSMM_Y
            newItem.Width = S_PRINTIMAGE(i).sRECTWIDTH / PD_PIXELSMM_X
            newItem.Height = S_PRINTIMAGE(i).sRECTHEIGHT / PD_PIXELSMM_Y

            newItem.Parent = S_SHAPECONTAINER
            newItem.BringToFront()
            AddHandler newItem.MouseDown, AddressOf picImg_MouseDown
            AddHandler newItem.MouseUp, AddressOf picImg_MouseUp
            AddHandler newItem.PreviewKeyDown, AddressOf picImg_PreviewKeyDown
            AddHandler newItem.KeyUp, AddressOf picImg_KeyUp
        Next
        g.Dispose()
        p.Dispose()
        S_RET_PICPRINT()
    End Sub

    ''' <summary>
    ''' While the left button is held over a PictureBox, this shows where the solid-bordered shapes
    ''' would move. It draws their combined bounds shifted by the cursor's offset from
    ''' S_ORIGINALPOINT.
    ''' </summary>
    Private Sub ctl_MouseMove(sender As Object, e As MouseEventArgs)
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        If TypeOf sender Is PictureBox = False Then Exit Sub
        Dim mTmp As System.Drawing.Point = Windows.Forms.Cursor.Position
        With S_MAINPICTUREBOX
            ' Nothing is drawn until the cursor has moved from the starting point.
            If .PointToClient(mTmp).X = S_ORIGINALPOINT.X AndAlso .PointToClient(mTmp).Y = S_ORIGINALPOINT.Y Then Exit Sub

            Dim pt As New Point
            Dim myPen As New Pen(Brushes.Black, 0.5F)
            myPen.DashStyle = Drawing2D.DashStyle.Dash

            ' These sentinels start the bounding-box search; the first matching shape replaces
            ' them.
            Dim iUpside As Integer = 2147483646
            Dim iLeftside As Integer = 2147483646
            Dim iBottomSide As Integer = 0
            Dim iRightSide As Integer = 0
            Dim g As Graphics
            Dim rectArea As New Rectangle
            ' Refresh erases the outline drawn on the previous move. The new outline goes straight
            ' onto the control and lasts only until the next repaint.
            .Refresh()

            For Each S As Microsoft.VisualBasic.PowerPacks.Shape In S_SHAPECONTAINER.Shapes
                If TypeOf S Is Microsoft.VisualBasic.PowerPacks.RectangleShape Then
                    With CType(S, Microsoft.VisualBasic.PowerPacks.RectangleShape)
                        ' This skips shapes with no or non-numeric Tag, and any border that is not
                        ' solid, such as the dotted borders created on Shown. Both the integer Tag
                        ' and the string Tag pass IsNumeric.
                        If .Tag Is Nothing Then Continue For        'フレームイメージを除く
                        If IsNumeric(.Tag.ToString) = False Then Continue For           'フレームイメージを除く
                        If .BorderStyle <> Drawing2D.DashStyle.Solid Then Continue For 'msgも除く
                        If iUpside > .Top Then iUpside = .Top       'もっと上に選択項目がある場合は書換
                        If iLeftside > .Left Then iLeftside = .Left
                        If iBottomSide < .Bottom Then iBottomSide = .Bottom
                        If iRightSide < .Right Then iRightSide = .Right
                    End With
                End If
            Next
            ' If no shape qualified, the sentinels are unchanged and nothing is drawn.
            If iUpside = 2147483646 OrElse iLeftside = 2147483646 Then myPen.Dispose() : Exit Sub
            ' The box keeps its size and moves by the drag delta. For example, bounds left 100,
            ' top 50, origin (200,120) and cursor (230,110) give a corner at (130,40).
            pt = New Point(iLeftside + .PointToClient(mTmp).X - S_ORIGINALPOINT.X, iUpside + .PointToClient(mTmp).Y - S_ORIGINALPOINT.Y)
            rectArea = New Rectangle()
            rectArea.X = pt.X
            rectArea.Y = pt.Y
            rectArea.Width = iRightSide - iLeftside
            rectArea.Height = iBottomSide - iUpside

            g = .CreateGraphics
            '拡大後の描画
            g.DrawRectangle(myPen, rectArea)
            g.Dispose()
            myPen.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Lays out the two 18-pixel rulers and the picture box under fncMenu. It then draws ruler
    ''' numbers and paints the paper image with its margins and grid into
    ''' S_MAINPICTUREBOX.BackgroundImage.
    ''' </summary>
    Private Sub S_PAPERDISPLAY()
        Dim g As System.Drawing.Graphics = Nothing
        Dim fnt As Font = New Font("メイリオ", 7)
        Dim strFmt As New StringFormat      '文字列のフォーマットオプション
        Dim rWork As RectangleF = New RectangleF
        Dim sng_print_Left, sng_Print_Top As Single     '用紙の余白
        Dim sng_print_Width, sng_print_Height As Single     '用紙サイズ
        '用紙の印刷可能範囲を求める
        sng_print_Left = S_PAPERMARGIN_LEFT
        sng_Print_Top = S_PAPERMARGIN_TOP
        sng_print_Width = S_PAPERSIZE_WIDTH                 '用紙の幅
        sng_print_Height = S_PAPERSIZE_HEIGHT               '用紙の高さ

        ' The vertical ruler sits on the left below the menu and the horizontal ruler's height.
        ' picBox fills what the two rulers leave.
        With picGuideY
            .Left = 0
            .Top = fncMenu.Height + 18
            .Width = 18
            .Height = ClientSize.Height - fncMenu.Height - 18
        End With

        With picGuideX
            .Left = 18
            .Top = fncMenu.Height
            .Width = ClientSize.Width - 18
            .Height = 18
        End With
        With picBox
            .Left = 18
            .Top = fncMenu.Height + 18
            .Width = ClientSize.Width - 18
            .Height = ClientSize.Height - fncMenu.Height - 18
        End With
        fnt.Dispose()
        fnt = New Font("メイリオ", 8)                       '70%

        '数字の印刷 横
        With picGuideX
            .Image = New Bitmap(.Width, .Height)
            g = Graphics.FromImage(.Image)
        End With
        g.PageUnit = GraphicsUnit.Millimeter
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        Dim i As Integer

        ' One label is drawn per 10 mm, scaled by S_RATE, covering the paper plus 50 mm. For
        ' example, width 210 gives CInt(26) = 26 labels. Two-digit labels are shifted 2 mm left
        ' instead of 1 so they stay near their tick.
        For i = 1 To CInt((sng_print_Width + 50) * 0.1)
            If i < 10 Then
                g.DrawString(i.ToString, fnt,
                        System.Drawing.Brushes.Black, i * 10 * S_RATE - 1, 0)   '数値編集
            Else
                g.DrawString(i.ToString, fnt,
                        System.Drawing.Brushes.Black, i * 10 * S_RATE - 2, 0)   '数値編集
            End If
        Next
        g.Dispose()

        With picGuideY
            .Image = New Bitmap(.Width, .Height)
            g = Graphics.FromImage(.Image)
        End With

        g.PageUnit = GraphicsUnit.Millimeter
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        '数字の印刷 縦
        For i = 1 To CInt((sng_print_Height + 50) * 0.1)
            If i < 10 Then
                g.DrawString(i.ToString, fnt,
                        System.Drawing.Brushes.Black, 1, i * 10 * S_RATE - 1.5)   '数値編集
            Else
                g.DrawString(i.ToString, fnt,
                        System.Drawing.Brushes.Black, 0, i * 10 * S_RATE - 1.5)   '数値編集
            End If
        Next

        g.Dispose()
        fnt.Dispose()

        'ワークに描き込む
        Dim tmpfile As String = ""
        '用紙イメージを描く
        With S_MAINPICTUREBOX
            ' The bitmap covers the paper plus 50 mm on each axis, scaled by S_RATE, and is
            ' converted with the PD_PIXELSMM factors.
            .BackgroundImage = New Bitmap(CInt((sng_print_Width + 50) / PD_PIXELSMM_X * S_RATE), CInt((sng_print_Height + 50) / PD_PIXELSMM_Y * S_RATE))

            g = Graphics.FromImage(.BackgroundImage)    '用紙イメージに描く
        End With
        Dim cGrid As Single             'グリッド
        g.PageUnit = GraphicsUnit.Millimeter

        Dim b As New SolidBrush(PD_PRINTIMAGE_COLOR_NOPRINT)
        ' The whole sheet is first filled with the no-print colour. The paper colour is then drawn
        ' starting at the margins, so the margin strips keep the no-print colour.
        g.FillRectangle(b, 0, 0, S_PAPERSIZE_WIDTH * S_RATE - 0, S_PAPERSIZE_HEIGHT * S_RATE - 0)
        b.Dispose()
        b = New SolidBrush(PD_PRINTIMAGE_COLOR_PAPER)
        g.FillRectangle(b, sng_print_Left * S_RATE, sng_Print_Top * S_RATE, sng_print_Width * S_RATE, sng_print_Height * S_RATE)        'xls行 -0.2
        Dim P As New Pen(PD_PRINTIMAGE_COLOR_GRID, 0.01)          'グリッド色
        ' Grid lines are spaced 10 mm times S_RATE. CInt rounds the step to a whole millimetre, so
        ' S_RATE 1.5 gives lines every 15 mm.
        cGrid = 10
        cGrid *= S_RATE
        For i = CInt(cGrid) To CInt(S_PAPERSIZE_WIDTH * S_RATE) Step CInt(cGrid)
            g.DrawLine(P, i, 0, i, CInt(S_PAPERSIZE_HEIGHT) * S_RATE)
        Next i
        For i = CInt(cGrid) To CInt(S_PAPERSIZE_HEIGHT * S_RATE) Step CInt(cGrid)
            g.DrawLine(P, 0, i, CInt(S_PAPERSIZE_WIDTH) * S_RATE, i)
        Next i
        g.Dispose()
        b.Dispose()
        P.Dispose()

        ' The paper control goes behind the shapes so they stay visible on top.
        S_MAINPICTUREBOX.SendToBack()

    End Sub

    ''' <summary>
    ''' Only the ruler images are redrawn, using the same label rules as S_PAPERDISPLAY. Layout and
    ''' the paper image are not touched here.
    ''' </summary>
    Private Sub dRSectionWarifuEdit_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim g As System.Drawing.Graphics = Nothing
        Dim fnt As Font = New Font("メイリオ", 7)
        Dim sng_print_Left, sng_Print_Top As Single     '用紙の余白
        Dim sng_print_Width, sng_print_Height As Single     '用紙サイズ

        '用紙の印刷可能範囲を求める

        sng_print_Left = S_PAPERMARGIN_LEFT
        sng_Print_Top = S_PAPERMARGIN_TOP
        sng_print_Width = S_PAPERSIZE_WIDTH                 '用紙の幅
        sng_print_Height = S_PAPERSIZE_HEIGHT               '用紙の高さ

        fnt = New Font("メイリオ", 8)                       '70%

        '数字の印刷 横
        With picGuideX
            ' The old ruler image is disposed once the new bitmap replaces it, so repeated resizes
            ' do not keep old bitmaps alive.
            Dim oldImg As Image = .Image
            .Image = New Bitmap(.Width, .Height)
            If oldImg IsNot Nothing Then oldImg.Dispose()
            g = Graphics.FromImage(.Image)
        End With
        g.PageUnit = GraphicsUnit.Millimeter
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        Dim i As Integer

        For i = 1 To CInt((sng_print_Width + 50) * 0.1)
            If i < 10 Then
                g.DrawString(i.ToString, fnt,
                        System.Drawing.Brushes.Black, i * 10 * S_RATE - 1, 0)   '数値編集
            Else
                g.DrawString(i.ToString, fnt,
                        System.Drawing.Brushes.Black, i * 10 * S_RATE - 2, 0)   '数値編集
            End If
        Next
        g.Dispose()

        With picGuideY
            Dim oldImg As Image = .Image
            .Image = New Bitmap(.Width, .Height)
            If oldImg IsNot Nothing Then oldImg.Dispose()
            g = Graphics.FromImage(.Image)
        End With

        g.PageUnit = GraphicsUnit.Millimeter
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        '数字の印刷 縦
        For i = 1 To CInt((sng_print_Height + 50) * 0.1)
            If i < 10 Then
                g.DrawString(i.ToString, fnt,
                        System.Drawing.Brushes.Black, 1, i * 10 * S_RATE - 1.5)   '数値編集
            Else
                g.DrawString(i.ToString, fnt,
                        System.Drawing.Brushes.Black, 0, i * 10 * S_RATE - 1.5)   '数値編集
            End If
        Next

        g.Dispose()
        fnt.Dispose()

    End Sub

End Class
