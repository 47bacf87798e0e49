' Keeps the resize handles of a selected layout item lined up with it and starts a drag when an
' item is pressed. CSMarkerPictureBox_Move reads an item's PictureBox and its DataRow settings. It
' then moves the matching marker PictureBoxes, looked up by a prefix plus CtlName inside
' S_MAINPICTUREBOX, to its edges, corners or midpoints. CSMarkerPictureBox_MouseDown handles only
' the left button. It attaches the MouseMove handler, records the pressed control and the press
' offsets in shared S_ fields for that handler, and confines the cursor to the form's working
' area.
Imports SyreVex.COMMON
Imports SyreVex.FSCOMMON
Imports SyreVex.FSFORMATFUNC
Imports SyreVex.FSFORMATPRT

Partial Public Class FSFormat
	Inherits System.Windows.Forms.Form

#Region "メンバー変数"

#End Region

#Region "BarCode Mouse Down Moveイベント"

    ''' <summary>
    ''' Places the marker handles for one item row. The set and count of handles depend on the item
    ''' type, so only the markers created for that type are looked up.
    ''' </summary>
    Private Sub CSMarkerPictureBox_Move(ByVal row As DataRow)

		Dim UniqueCtlName As String = ""   'UniqueCtlName
		Dim CtlName As String = ""   'コントロール名
		Dim PicLeft As Integer = 0   'ピクチャーコントロール位置
		Dim PicTop As Integer = 0   'ピクチャーコントロール位置
		Dim PicHeight As Integer   '高さ
		Dim PicWidth As Integer = 0   '幅
		Dim JoTopX As Integer = 0
		Dim JoLeftY As Integer = 0

		CtlName = row("CtlName").ToString

		' This cast sits outside the Try, so a row without a PictureBox in this column throws to
		' the caller. Subtracting the half-size constants shifts every marker so that its own
		' location sits back by that amount from the item's edge.
		With DirectCast(row(PD_IMAGEDATAwCtlObj), PictureBox)
			PicLeft = .Left - C_MARKHALFWIDTH
			PicTop = .Top - C_MARKHALFHEIGHT
			PicHeight = .Height
			PicWidth = .Width
		End With

		' If a marker named for this CtlName is missing, Controls returns Nothing and setting its
		' Location throws. The empty Catch swallows that, and any markers after the failing one in
		' the same branch stay where they were.
		Try

			Select Case DirectCast(row(PD_IMAGEDATA_TYPE), Integer)
				Case 0 To 5, 21 To 29
					' Types 0–5 and 21–29 show only two handles when ImgBarType is 0 and the align
					' value is below 4. In every other case they show eight PtBc handles.
					If DirectCast(row("ImgBarType"), Byte) = 0 AndAlso DirectCast(row(PD_IMAGEDATA_ALIGN), Byte) < 4 Then
						' At 90 or 270 degrees the two handles go at the top and bottom centre. At
						' any other angle they go at the left and right middle.
						Select Case DirectCast(row(PD_IMAGEDATA_KAKUDO), Integer)
							'回転90・270は横並び
							Case 90, 270
								' Integer division truncates, for example PicLeft 100 and width 81
								' give 100 + 40 = 140.
								JoTopX = PicLeft + PicWidth \ 2
								With DirectCast(S_MAINPICTUREBOX.Controls("PtStTC" & CtlName), PictureBox)
									.Location = New Point(JoTopX, PicTop)
									.BringToFront()
								End With
								With DirectCast(S_MAINPICTUREBOX.Controls("PtStBC" & CtlName), PictureBox)
									.Location = New Point(JoTopX, PicTop + PicHeight)
									.BringToFront()
								End With
							Case Else
								JoLeftY = PicTop + PicHeight \ 2
								With DirectCast(S_MAINPICTUREBOX.Controls("PtStCL" & CtlName), PictureBox)
									.Location = New Point(PicLeft, JoLeftY)
									.BringToFront()
								End With
								With DirectCast(S_MAINPICTUREBOX.Controls("PtStCR" & CtlName), PictureBox)
									.Location = New Point(PicLeft + PicWidth, JoLeftY)
									.BringToFront()
								End With
						End Select
					Else
						' JoTopX and JoLeftY are the horizontal and vertical midpoints used by the
						' centre handles. For example PicTop 50 and height 31 give JoLeftY 50 + 15
						' = 65.
						JoTopX = PicLeft + PicWidth \ 2
						JoLeftY = PicTop + PicHeight \ 2
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBcTL" & CtlName), PictureBox)
							.Location = New Point(PicLeft, PicTop)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBcTC" & CtlName), PictureBox)
							.Location = New Point(JoTopX, PicTop)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBcTR" & CtlName), PictureBox)
							.Location = New Point(PicLeft + PicWidth, PicTop)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBcCL" & CtlName), PictureBox)
							.Location = New Point(PicLeft, JoLeftY)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBcCR" & CtlName), PictureBox)
							.Location = New Point(PicLeft + PicWidth, JoLeftY)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBcBL" & CtlName), PictureBox)
							.Location = New Point(PicLeft, PicTop + PicHeight)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBcBC" & CtlName), PictureBox)
							.Location = New Point(JoTopX, PicTop + PicHeight)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBcBR" & CtlName), PictureBox)
							.Location = New Point(PicLeft + PicWidth, PicTop + PicHeight)
							.BringToFront()
						End With
					End If
				' Graphic items use the PtLn handle set when the graphic type is 0 and the PtBx
				' set otherwise. Both sets place the same eight positions.
				Case VP.CtlID.Graphic
					Dim pictureStatusType As Byte = DirectCast(row(PD_IMAGEDATA_GRAPHICTYPE), Byte)
					If (pictureStatusType = 0) Then
						JoTopX = PicLeft + PicWidth \ 2
						JoLeftY = PicTop + PicHeight \ 2
						With DirectCast(S_MAINPICTUREBOX.Controls("PtLnTL" & CtlName), PictureBox)
							.Location = New Point(PicLeft, PicTop)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtLnTC" & CtlName), PictureBox)
							.Location = New Point(JoTopX, PicTop)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtLnTR" & CtlName), PictureBox)
							.Location = New Point(PicLeft + PicWidth, PicTop)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtLnCL" & CtlName), PictureBox)
							.Location = New Point(PicLeft, JoLeftY)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtLnCR" & CtlName), PictureBox)
							.Location = New Point(PicLeft + PicWidth, JoLeftY)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtLnBL" & CtlName), PictureBox)
							.Location = New Point(PicLeft, PicTop + PicHeight)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtLnBC" & CtlName), PictureBox)
							.Location = New Point(JoTopX, PicTop + PicHeight)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtLnBR" & CtlName), PictureBox)
							.Location = New Point(PicLeft + PicWidth, PicTop + PicHeight)
							.BringToFront()
						End With
					Else
						' Same eight positions as the other branches, only under the PtBx prefix.
						JoTopX = PicLeft + PicWidth \ 2
						JoLeftY = PicTop + PicHeight \ 2
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBxTL" & CtlName), PictureBox)
							.Location = New Point(PicLeft, PicTop)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBxTC" & CtlName), PictureBox)
							.Location = New Point(JoTopX, PicTop)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBxTR" & CtlName), PictureBox)
							.Location = New Point(PicLeft + PicWidth, PicTop)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBxCL" & CtlName), PictureBox)
							.Location = New Point(PicLeft, JoLeftY)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBxCR" & CtlName), PictureBox)
							.Location = New Point(PicLeft + PicWidth, JoLeftY)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBxBL" & CtlName), PictureBox)
							.Location = New Point(PicLeft, PicTop + PicHeight)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBxBC" & CtlName), PictureBox)
							.Location = New Point(JoTopX, PicTop + PicHeight)
							.BringToFront()
						End With
						With DirectCast(S_MAINPICTUREBOX.Controls("PtBxBR" & CtlName), PictureBox)
							.Location = New Point(PicLeft + PicWidth, PicTop + PicHeight)
							.BringToFront()
						End With
					End If
				' Image and free-name items share the PtBx handle names. An item of either type
				' with the same CtlName as a graphic item would look up the same controls.
				Case VP.CtlID.Image, VP.CtlID.Freename
					JoTopX = PicLeft + PicWidth \ 2
					JoLeftY = PicTop + PicHeight \ 2
					With DirectCast(S_MAINPICTUREBOX.Controls("PtBxTL" & CtlName), PictureBox)
						.Location = New Point(PicLeft, PicTop)
						.BringToFront()
					End With
					With DirectCast(S_MAINPICTUREBOX.Controls("PtBxTC" & CtlName), PictureBox)
						.Location = New Point(JoTopX, PicTop)
						.BringToFront()
					End With
					With DirectCast(S_MAINPICTUREBOX.Controls("PtBxTR" & CtlName), PictureBox)
						.Location = New Point(PicLeft + PicWidth, PicTop)
						.BringToFront()
					End With
					With DirectCast(S_MAINPICTUREBOX.Controls("PtBxCL" & CtlName), PictureBox)
						.Location = New Point(PicLeft, JoLeftY)
						.BringToFront()
					End With
					With DirectCast(S_MAINPICTUREBOX.Controls("PtBxCR" & CtlName), PictureBox)
						.Location = New Point(PicLeft + PicWidth, JoLeftY)
						.BringToFront()
					End With
					With DirectCast(S_MAINPICTUREBOX.Controls("PtBxBL" & CtlName), PictureBox)
						.Location = New Point(PicLeft, PicTop + PicHeight)
						.BringToFront()
					End With
					With DirectCast(S_MAINPICTUREBOX.Controls("PtBxBC" & CtlName), PictureBox)
						.Location = New Point(JoTopX, PicTop + PicHeight)
						.BringToFront()
					End With
					With DirectCast(S_MAINPICTUREBOX.Controls("PtBxBR" & CtlName), PictureBox)
						.Location = New Point(PicLeft + PicWidth, PicTop + PicHeight)
						.BringToFront()
					End With
			End Select
		Catch ex As Exception
			'nop
		End Try
	End Sub

	''' <summary>
	''' 登録されているコントロールのマウスダウン処理
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub CSMarkerPictureBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

		'左クリック以外は処理をしない
		If e.Button <> Windows.Forms.MouseButtons.Left Then
			' Right and middle presses return here before any shared state or cursor clipping is
			' changed.
			Exit Sub
		End If

		With DirectCast(sender, PictureBox)
			' Removing before adding keeps exactly one MouseMove subscription, even when the same
			' box is pressed repeatedly. Without it, each press would add another handler call per
			' move.
			RemoveHandler .MouseMove, AddressOf CSMarkerPictureBox_MouseMove
			AddHandler .MouseMove, AddressOf CSMarkerPictureBox_MouseMove

			' The pressed control's name identifies which item or marker the following MouseMove
			' events act on.
			S_MOUSEDOWN = .Name
			.BringToFront()
		End With

		' e.X/e.Y are relative to the pressed PictureBox, so both fields hold where inside it the
		' press landed, not the control's size.
		S_PICIMGSIZE = New Size(e.X, e.Y)           '画像の相対座標()
		S_PICIMGPOINT = New Point(e.X, e.Y)         '画像の相対座標()

		'パネルの座標
		With S_MAINPICTUREBOX
			' The press point is also kept in S_MAINPICTUREBOX client coordinates, giving a start
			' point for measuring drag distance across the panel.
			S_MAINPANELSTART = New Point(.PointToClient(Cursor.Position).X, .PointToClient(Cursor.Position).Y)
		End With

		' Confines the cursor to the client area, skipping an 18-pixel margin at the left and top,
		' the menu height, and the scroll bars. For example, a client area of 800×600 with menu 20
		' and scroll bars 17 gives Rectangle(18, 38, 765, 545), converted to screen coordinates.
		' This method does not release the clip.
		Cursor.Clip = RectangleToScreen(New Rectangle(18, 18 + SystemInformation.MenuHeight,
											  ClientSize.Width - 18 - SystemInformation.VerticalScrollBarWidth,
											  ClientSize.Height - 18 - SystemInformation.MenuHeight - SystemInformation.HorizontalScrollBarHeight))
	End Sub
#End Region

End Class
