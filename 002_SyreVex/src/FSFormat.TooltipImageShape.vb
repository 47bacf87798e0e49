' Builds hover text for layout items and draws image and shape items onto a Graphics surface.
' FgetTooltip reads a row's control tag and turns it into a label, taking field names from
' PD_DATATABLE_MASKALL and, for linked items, names from PD_DATATABLE_OUTSIDE and a database
' query. SpictureImage and SpictureGraphic read position and size from a row and scale them by
' S_RATE before drawing. Both then reset the Graphics transform, so the next drawing on that
' Graphics starts untransformed.
Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    Private Function FgetTooltip(ByVal row As DataRow) As String
        Dim text As String = Nothing
        Dim FieldNo As String = Nothing

        Select Case DirectCast(row(PD_IMAGEDATAwCtlTag), Integer)
            Case 0  'テキスト
                text = "ラベル"
            Case 1, 2, 3, 6    '基本&複行&荷主&コピー
                ' DATANO holds a 1-based field number, and j is the zero-based row index. The name
                ' is used only when row j's F_No matches. For example, i=3 reads Rows(2) and takes
                ' its name only if its F_No is "3"; otherwise text stays Nothing.
                Dim i As Integer = DirectCast(row(PD_IMAGEDATA_DATANO), Integer)
                Dim j As Integer = i - 1
                Select Case i
                    Case 0
                        text = "登録番号"
                    Case 501, 999
                        text = "作業連番"
                    Case Else
                        ' Numbers past the table's row count give no name, so Rows(j) is never
                        ' indexed out of range from above.
                        If i > PD_DATATABLE_MASKALL.Rows.Count Then
                            text = Nothing
                        ElseIf PD_DATATABLE_MASKALL.Rows(j)("F_No").ToString = i.ToString Then
                            text = PD_DATATABLE_MASKALL.Rows(j)("F_Name").ToString
                        End If
                End Select
                ' The field name is prefixed by item kind. Multi-line items (tag 2) also append
                ' the line number from PD_IMAGEDATA_LINENO.
                Select Case DirectCast(row(PD_IMAGEDATAwCtlTag), Integer)
                    Case 1, 6
                        text = "基本項目:" & text
                    Case 2
                        text = "複行項目:" & text & "/ " & DirectCast(row(PD_IMAGEDATA_LINENO), Integer).ToString & "行目"
                    Case 3
                        text = "荷主項目:" & text
                End Select
            Case 4    '印刷メモリ
                text = "印刷メモリ:" & ((DirectCast(row(PD_IMAGEDATA_DATANO), Integer)).ToString)
            Case 5    '定数(メッセージ)
                Dim i As Integer = DirectCast(row(PD_IMAGEDATA_DATANO), Integer)
                ' The label for constant i is read from the display-message XML. Its item key is
                ' built from the index formatted by PF_XMLSTRING_INDEX.
                text = basXML.PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sDspMessageXML,
                    "DspMessage", "dSFieldAdd", "ListView", "Item" & basXML.PF_XMLSTRING_INDEX(i.ToString), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                text = "定数:" & text
            Case 7    '図形
                text = "図形"
            Case 11, 12    'イメージ
                text = "イメージ"
            Case 21, 22, 23, 24, 25, 26, 27, 28, 29    '外部リンク
                ' DATANO packs two numbers here. The thousands part is the mask field number, and
                ' the remainder (used further down) is the field inside the linked source. For
                ' example, 3012 gives field 3 and linked field 12.
                Dim i As Integer = DirectCast(row(PD_IMAGEDATA_DATANO), Integer) \ 1000
                Dim j As Integer = i - 1
                Select Case i
                    Case 0
                        text = "登録番号"
                    ' Only 501 maps to the sequence label here, unlike the 501/999 pair above.
                    Case 501
                        text = "作業連番"
                    Case Else
                        If i > PD_DATATABLE_MASKALL.Rows.Count Then
                            text = Nothing
                        ElseIf PD_DATATABLE_MASKALL.Rows(j)("F_No").ToString = i.ToString Then
                            text = PD_DATATABLE_MASKALL.Rows(j)("F_Name").ToString
                            ' F_Setting holds a comma-separated list of link ids. It is read only
                            ' when the field name matched, so the link detail is appended only in
                            ' that case.
                            FieldNo = PD_DATATABLE_MASKALL.Rows(j)("F_Setting").ToString
                        End If
                End Select
                text = "外部リンク(設定項目:" & text & ") "
                If Nothing <> FieldNo Then
                    Dim SpFields As String() = FieldNo.Split(","c)
                    ' Tags 21–29 give p from 1 to 9, which selects the p-th link id. For example,
                    ' tag 23 gives p=3 and reads SpFields(2).
                    Dim p As Integer = DirectCast(row(PD_IMAGEDATAwCtlTag), Integer) Mod 10
                    If p <= SpFields.Length Then
                        Dim IdOutside As String = SpFields(p - 1)
                        ' Three characters from index 2 of the id are parsed as an integer, so
                        ' leading zeros are dropped before matching the OutsideNo text.
                        Dim OutsideRows As DataRow() = PD_DATATABLE_OUTSIDE.Select("OutsideNo='" & Integer.Parse(IdOutside.Substring(2, 3)).ToString & "'")
                        If OutsideRows.Length <> 0 Then
                            Try
                                i = DirectCast(row(PD_IMAGEDATA_DATANO), Integer) Mod 1000
                                text = text & OutsideRows(0)("OutsideName").ToString & ":"
                                ' getMask holds a query prefix, and the linked field number is
                                ' appended to it. The first result row supplies F_Name. A failed
                                ' query or an empty result clears the whole text to Nothing,
                                ' including the prefix built so far.
                                Dim sql As String = OutsideRows(0)("getMask").ToString
                                sql = sql & i.ToString
                                Dim da As New OleDb.OleDbDataAdapter(sql, PD_connection_DATA)
                                Dim t1 As New DataTable
                                da.Fill(t1)
                                text = text & t1.Rows(0)("F_Name").ToString
                                t1.Dispose()
                                da.Dispose()
                            Catch ex As Exception
                                text = Nothing
                            End Try
                        End If
                    End If
                End If
        End Select
        If Nothing <> row(PD_IMAGEDATA_SIKI).ToString Then
            ' PadRight(7) lets Substring(7) work on short values, which then yield an empty
            ' string. The first seven characters are always dropped; a 10-character value shows
            ' its last 3.
            text = text & vbCrLf & "式設定：" & (row(PD_IMAGEDATA_SIKI).ToString).PadRight(7).Substring(7)
        End If

        Return text
    End Function
    Private Sub SpictureImage(ByVal grpwrk As Graphics, ByVal row As DataRow)
        Dim fbit As Bitmap
        Dim rate As Single = 0.0
        ' A missing file falls back to a placeholder image from resources, so something is still
        ' drawn.
        If PF_FILEEXISTS(row(PD_IMAGEDATA_BITMAPFILE).ToString) = False Then
            fbit = New Bitmap(My.Resources.ImageFileNothing)
        Else
            fbit = New Bitmap(row(PD_IMAGEDATA_BITMAPFILE).ToString)
        End If

        '編集開始点座標
        Dim iLeft As Single = 0.0
        Dim iTop As Single = 0.0
        ' Type 4 positions are offset by the paper margins. The other types use the stored
        ' position as it stands.
        If DirectCast(row(PD_IMAGEDATA_TYPE), Integer) = 4 Then  '印刷メモリーの場合
            iLeft = (S_PAPERMARGIN_LEFT + DirectCast(row(PD_IMAGEDATA_LEFT), Single)) * S_RATE
            iTop = (S_PAPERMARGIN_TOP + DirectCast(row(PD_IMAGEDATA_TOP), Single)) * S_RATE
        Else
            iLeft = DirectCast(row(PD_IMAGEDATA_LEFT), Single) * S_RATE
            iTop = DirectCast(row(PD_IMAGEDATA_TOP), Single) * S_RATE

        End If
        Dim iWidth As Single = DirectCast(row(PD_IMAGEDATA_WIDTH), Single) * S_RATE
        Dim iHeight As Single = DirectCast(row(PD_IMAGEDATA_HEIGHT), Single) * S_RATE
        Dim iAngle As Single = DirectCast(row(PD_IMAGEDATA_KAKUDO), Integer)

        ' The origin moves to the box corner that becomes the image's top-left after rotation, so
        ' the rotated image lands inside the item box. At 90°, the origin sits at the top-right;
        ' the image's x-axis then points down and its y-axis points left. Any other angle pivots
        ' at the top-left corner.
        Select Case iAngle
            Case 90
                grpwrk.TranslateTransform(iLeft + iWidth, iTop)
            Case 180
                grpwrk.TranslateTransform(iLeft + iWidth, iTop + iHeight)
            Case 270
                grpwrk.TranslateTransform(iLeft, iTop + iHeight)
            Case Else
                grpwrk.TranslateTransform(iLeft, iTop)
        End Select

        If 1 = DirectCast(row(PD_IMAGEDATA_AUTOSET), Byte) Then
            '白色を透過させる
            fbit.MakeTransparent(Color.White)

        End If
        ' Rotation is applied after the translation, so it turns about the moved origin.
        grpwrk.RotateTransform(iAngle)
        Select Case DirectCast(row(PD_IMAGEDATA_ALIGN), Byte)
            Case 4, 6   '左上詰め&拡大
                Select Case iAngle
                    Case 90, 270
                        ' At 90/270 the drawing happens in rotated coordinates, so the box's
                        ' height and width are swapped.
                        grpwrk.DrawImage(fbit, 0, 0, iHeight, iWidth)
                    Case Else
                        grpwrk.DrawImage(fbit, 0, 0, iWidth, iHeight)
                End Select
            ' The smaller of the two scale factors is kept, so the image fits inside the box with
            ' its aspect ratio preserved. For example, a 100×50 box at 0° with a 200×200-pixel
            ' image and pixel factors of 1 gives rate = min(50/200, 100/200) = 0.25. That draws
            ' 50×50 at offset (25, 0).
            Case 5  '中央詰め
                Dim X As Double = 0.0
                Dim Y As Double = 0.0
                Select Case iAngle
                    Case 90, 270
                        X = 1 / (fbit.Width * PD_PIXELSMM_X)
                        Y = 1 / (fbit.Height * PD_PIXELSMM_Y)
                        If ((iHeight * X) <= (iWidth * Y)) Then
                            rate = iHeight * X
                        Else
                            rate = iWidth * Y
                        End If

                    Case Else
                        X = 1 / (fbit.Height * PD_PIXELSMM_X)
                        Y = 1 / (fbit.Width * PD_PIXELSMM_Y)
                        If ((iHeight * X) <= (iWidth * Y)) Then
                            rate = iHeight * X
                        Else
                            rate = iWidth * Y
                        End If

                End Select
                Dim dSizeW As Single = fbit.Width * rate * PD_PIXELSMM_X
                Dim dSizeH As Single = fbit.Height * rate * PD_PIXELSMM_Y
                Select Case iAngle
                    Case 90, 270
                        ' The centering offsets are computed in the rotated frame, so width and
                        ' height swap again for 90/270.
                        grpwrk.TranslateTransform((iHeight - dSizeW) * 0.5, (iWidth - dSizeH) * 0.5)
                    Case Else
                        grpwrk.TranslateTransform((iWidth - dSizeW) * 0.5, (iHeight - dSizeH) * 0.5)
                End Select
                grpwrk.DrawImage(fbit, 0, 0, dSizeW, dSizeH)
        End Select

        ' Alignment values other than 4, 5 and 6 draw nothing, but the bitmap is still disposed
        ' and the transform is still reset.
        fbit.Dispose()
        grpwrk.RotateTransform(0)
        grpwrk.ScaleTransform(1, 1)
        ' ResetTransform returns the Graphics to identity, so the translation and rotation do not
        ' carry over to the next item.
        grpwrk.ResetTransform()
    End Sub
    Private Sub SpictureGraphic(ByVal grpwrk As Graphics, ByVal row As DataRow)
        Dim pline As Single = DirectCast(row(PD_IMAGEDATA_GRAPHICLINE), Single)
        ' The pen colour is an ARGB integer from ImgGraphicColor, and its width is the line width
        ' scaled by S_RATE. The fill brush takes its colour from the font-colour column.
        Dim pen1 As New Pen(Color.FromArgb(DirectCast(row("ImgGraphicColor"), Integer)), pline * S_RATE)
        Dim sb As New SolidBrush(DirectCast(row(PD_IMAGEDATAwFontColor), Color))

        ' Shapes are always offset by the paper margins, unlike images of types other than 4.
        Dim sX As Single = (S_PAPERMARGIN_LEFT + DirectCast(row(PD_IMAGEDATA_LEFT), Single)) * S_RATE
        Dim sY As Single = (S_PAPERMARGIN_TOP + DirectCast(row(PD_IMAGEDATA_TOP), Single)) * S_RATE
        Dim sWidth As Single = DirectCast(row(PD_IMAGEDATA_WIDTH), Single) * S_RATE
        Dim sHeight As Single = DirectCast(row(PD_IMAGEDATA_HEIGHT), Single) * S_RATE
        Dim straight As Single
        Select Case DirectCast(row(PD_IMAGEDATA_GRAPHICTYPE), Byte)
            Case 0  '直線
                ' Slope codes: 2 is horizontal and 3 is vertical. Code 1 rises to the right, and
                ' any other value falls to the right.
                Select Case DirectCast(row(PD_IMAGEDATA_GRAPHICSLOPE), Byte)
                    Case 2  '傾き-横
                        grpwrk.DrawLine(pen1, sX, sY, sX + sWidth, sY)
                    Case 3  '傾き-縦
                        grpwrk.DrawLine(pen1, sX, sY, sX, sY + sHeight)
                    Case Else
                        If DirectCast(row(PD_IMAGEDATA_GRAPHICSLOPE), Byte) = 1 Then  '傾き-右上がり
                            grpwrk.DrawLine(pen1, sX, sY + sHeight, sX + sWidth, sY)
                        Else    '傾き-右下がり
                            grpwrk.DrawLine(pen1, sX, sY, sX + sWidth, sY + sHeight)
                        End If

                End Select
            Case 1  '四角
                grpwrk.DrawRectangle(pen1, sX, sY, sWidth, sHeight)
                ' The pen is drawn centred on the outline, so the fill is inset by half the line
                ' width on each side. For example, a scaled width of 2 starts the fill 1 unit
                ' inside and makes it 2 units narrower and shorter.
                If 1 = DirectCast(row("ImgGraphicFill"), Byte) Then
                    straight = DirectCast(row(PD_IMAGEDATA_GRAPHICLINE), Single) * S_RATE
                    grpwrk.FillRectangle(sb, sX + straight * 0.5F, sY + straight * 0.5F, sWidth - straight, sHeight - straight)
                End If
            Case 2   '丸
                grpwrk.DrawEllipse(pen1, sX, sY, sWidth, sHeight)
                If 1 = DirectCast(row("ImgGraphicFill"), Byte) Then
                    straight = DirectCast(row(PD_IMAGEDATA_GRAPHICLINE), Single) * S_RATE
                    grpwrk.FillEllipse(sb, sX + straight * 0.5F, sY + straight * 0.5F, sWidth - straight, sHeight - straight)
                End If
        End Select

        pen1.Dispose()
        sb.Dispose()
        grpwrk.RotateTransform(0)
        grpwrk.ScaleTransform(1, 1)
        ' The transform is reset here just as at the end of SpictureImage.
        grpwrk.ResetTransform()
    End Sub
End Class
