' Draws the on-screen preview of the form's paper: millimetre rulers along the top and left, a
' background bitmap showing the non-printable area, the paper inside its margins, and either
' list-section bands or a label imposition layout, with a grid over it. SPaperDisplay builds all
' of this from the shared print document, the paper size and margin fields, and the zoom factor
' S_RATE. It reads the imposition and grid settings from the PPPrinter or PLPrinter row marked
' DefaultCheck for CS_FormNo. The Resize handler resizes only the viewport and redraws the rulers,
' shifted by picCps's position, then calls SGetArea. It uses the ruler boxes laid out by
' SPaperDisplay and does nothing until S_PRINTDOC exists.
Imports System.Data.OleDb

Partial Public Class FSFormat
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rebuilds the rulers and the preview background from scratch; each Graphics, brush, pen and
	''' font it creates is disposed before it returns.
	''' </summary>
	Private Sub SPaperDisplay()
		Dim GR As S_PAGEGRAPHICS = Nothing
		Dim myDrawing As Pen
		Dim myDrawing1 As Pen
		Dim BrushRed As SolidBrush
		Dim BrushWhite As SolidBrush
		Dim FontPaper As New System.Drawing.Font("メイリオ", 7)
		Dim SF As StringFormat = New StringFormat
		Dim RectF As RectangleF = Nothing
		Dim PUL_X, PUL_Y As Single
		Dim PMARGIN_TOP, PMARGIN_LEFT As Single
		Dim CS_SECTIONNAME As String
		Dim I_IMP_ROW As Integer
		Dim I_IMP_COL As Integer
		Dim I_IMP_COURSE As Integer
		Dim S_IMP_HEIGHT As Single
		Dim S_IMP_WIDTH As Single
		Dim S_IMP_PITCH_T As Single
		Dim S_IMP_PITCH_Y As Single
		Dim I_LOOP1 As Integer
		Dim CS_GRIDSPACEING As Single

		'基本印字位置取得
		With S_PRINTDOC.DefaultPageSettings.PrintableArea
			' PrintableArea is in hundredths of an inch, so multiplying by 0.254 gives
			' millimetres; a width of 827 becomes about 210.06 mm.
			PUL_X = .Width * 0.254
			PUL_Y = .Height * 0.254
			' In landscape the printable width and height are swapped, so the preview is drawn
			' sideways.
			If S_PRINTDOC.DefaultPageSettings.Landscape Then
				PUL_X = .Height * 0.254
				PUL_Y = .Width * 0.254
			End If
		End With
		' Mono leaves PrintableArea empty: the paper of the form's printer setting is taken.
		If PUL_X = 0 Then PUL_X = S_PAPERSIZE_WIDTH : PUL_Y = S_PAPERSIZE_HEIGHT

		'用紙余白値設定
		PMARGIN_LEFT = S_PAPERMARGIN_LEFT
		PMARGIN_TOP = S_PAPERMARGIN_TOP

		' The printer resolution is stored in shared fields here, as a side effect of drawing the
		' preview.
		S_PRINTERDPIX = S_PRINTDOC.PrinterSettings.DefaultPageSettings.PrinterResolution.X
		S_PRINTERDPIY = S_PRINTDOC.PrinterSettings.DefaultPageSettings.PrinterResolution.Y

		' The vertical ruler is 18 px wide and starts below the menu and the 18 px horizontal
		' ruler, so the two rulers meet at a blank corner.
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
		' The preview box is placed just inside both rulers; its size is set in the Resize
		' handler.
		With picBox
			.Left = 18
			.Top = fncMenu.Height + 18
		End With

		'------------------------------------
		'水平方向ガイドライン印字
		'------------------------------------
		FontPaper.Dispose()
		FontPaper = New System.Drawing.Font("メイリオ", 8)
		With picGuideX
			.Image = New Bitmap(.Width, .Height)
			GR = Graphics.FromImage(.Image)
		End With
		GR.PageUnit = GraphicsUnit.Millimeter
		GR.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
		' Labels 1 to 50 mark every 10 mm of paper at the current zoom. Two-digit labels are moved
		' 2 mm left instead of 1 mm to allow for their wider text; with S_RATE = 1, label 12 is
		' drawn at 118 mm.
		For I_LOOP1 = 1 To 50
			If I_LOOP1 < 10 Then
				GR.DrawString(I_LOOP1.ToString, FontPaper, Brushes.Black, (I_LOOP1 * 10) * S_RATE - 1, 0)
			Else
				GR.DrawString(I_LOOP1.ToString, FontPaper, Brushes.Black, (I_LOOP1 * 10) * S_RATE - 2, 0)
			End If
		Next I_LOOP1
		GR.Dispose()

		'------------------------------------
		'垂直方向ガイドライン印字
		'------------------------------------
		With picGuideY
			.Image = New Bitmap(.Width, .Height)
			GR = Graphics.FromImage(.Image)
		End With
		GR.PageUnit = GraphicsUnit.Millimeter
		GR.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
		For I_LOOP1 = 1 To 50
			If I_LOOP1 < 10 Then
				' The vertical ruler uses the same spacing; single digits are indented by 1 mm so
				' that they line up on their right edge with two-digit labels.
				GR.DrawString(I_LOOP1.ToString, FontPaper, Brushes.Black, 1, I_LOOP1 * 10.0F * S_RATE - 1.5)
			Else
				GR.DrawString(I_LOOP1.ToString, FontPaper, Brushes.Black, 0, I_LOOP1 * 10.0F * S_RATE - 1.5)
			End If
		Next I_LOOP1
		GR.Dispose()

		CS_SECTIONNAME = ""

		With S_MAINPICTUREBOX
			Dim OldImage As Image = .BackgroundImage
			' The bitmap converts the page size plus 50 mm of slack into pixels by dividing by the
			' millimetre-per-pixel constants and scaling by S_RATE. The old background is disposed
			' only after the new one is assigned.
			.BackgroundImage = New Bitmap(CInt(((PUL_X + 50) / BasConst.PD_PIXELSMM_X) * S_RATE), CInt(((PUL_Y + 50) / BasConst.PD_PIXELSMM_Y) * S_RATE))
			If Not OldImage Is Nothing Then OldImage.Dispose()
		End With

		GR = Graphics.FromImage(S_MAINPICTUREBOX.BackgroundImage)
		GR.PageUnit = GraphicsUnit.Millimeter

		BrushRed = New System.Drawing.SolidBrush(BasConst.PD_PRINTIMAGE_COLOR_NOPRINT)
		' The whole sheet is first filled with the no-print colour. The printable area inside the
		' margins is then painted over it in the paper colour.
		GR.FillRectangle(BrushRed, 0, 0, S_PAPERSIZE_WIDTH * S_RATE, S_PAPERSIZE_HEIGHT * S_RATE)
		BrushRed.Dispose()

		BrushWhite = New System.Drawing.SolidBrush(BasConst.PD_PRINTIMAGE_COLOR_PAPER)
		GR.FillRectangle(BrushWhite, PMARGIN_LEFT * S_RATE, PMARGIN_TOP * S_RATE, (PUL_X - PMARGIN_LEFT) * S_RATE, (PUL_Y - PMARGIN_TOP) * S_RATE)
		BrushWhite.Dispose()

		' In list mode, each of the 15 sections with a nonzero height gets a 3 mm band drawn at
		' the running top position. The section name is written at its left, centre and right, and
		' the top then moves down by the section's height, so zero-height sections take no space.
		If S_LISTSETTING Then
			For I_LOOP1 = 0 To 14
				Select Case I_LOOP1
					Case 0
						CS_SECTIONNAME = "ヘッダー"
					Case 1
						CS_SECTIONNAME = "ページヘッダー"
					Case 2
						CS_SECTIONNAME = "グループ１ヘッダー"
					Case 3
						CS_SECTIONNAME = "グループ２ヘッダー"
					Case 4
						CS_SECTIONNAME = "グループ３ヘッダー"
					Case 5
						CS_SECTIONNAME = "グループ４ヘッダー"
					Case 6
						CS_SECTIONNAME = "グループ５ヘッダー"
					Case 7
						CS_SECTIONNAME = "詳細"
					Case 8
						CS_SECTIONNAME = "グループ５フッター"
					Case 9
						CS_SECTIONNAME = "グループ４フッター"
					Case 10
						CS_SECTIONNAME = "グループ３フッター"
					Case 11
						CS_SECTIONNAME = "グループ２フッター"
					Case 12
						CS_SECTIONNAME = "グループ１フッター"
					Case 13
						CS_SECTIONNAME = "ページフッター"
					Case 14
						CS_SECTIONNAME = "フッター"
				End Select

				If S_LISTSECTION_HEIGHT(I_LOOP1) <> 0 Then
					BrushRed = New System.Drawing.SolidBrush(BasConst.PD_PRINTIMAGE_COLOR_SECTION)
					GR.FillRectangle(BrushRed, 0, PMARGIN_TOP * S_RATE, S_PAPERSIZE_WIDTH * S_RATE, 3)
					BrushRed.Dispose()
					SF.Alignment = StringAlignment.Near
					RectF = New RectangleF(0, PMARGIN_TOP * S_RATE, S_PAPERSIZE_WIDTH * S_RATE, 3)
					GR.DrawString(CS_SECTIONNAME, FontPaper, Brushes.Black, RectF, SF)
					SF.Alignment = StringAlignment.Center
					GR.DrawString(CS_SECTIONNAME, FontPaper, Brushes.Black, RectF, SF)
					SF.Alignment = StringAlignment.Far
					GR.DrawString(CS_SECTIONNAME, FontPaper, Brushes.Black, RectF, SF)
					' Section heights are added unscaled, unlike the margin they are added to.
					PMARGIN_TOP += S_LISTSECTION_HEIGHT(I_LOOP1)
				End If
			Next I_LOOP1

		Else
			FontPaper.Dispose()
			FontPaper = New Font("メイリオ", 20)
			BasConst.PD_SQLWORK = "Select * From PPPrinter Where PFormNo=" & CS_FormNo & " And DefaultCheck=True"
			Dim DtaAdapter As New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
			Dim DtaTable As New DataTable
			DtaAdapter.Fill(DtaTable)
			If DtaTable.Rows.Count > 0 Then
				With DtaTable
					' The imposition is drawn only when the default printer row has more than one
					' label vertically or horizontally; a single-label layout shows only the plain
					' paper.
					If CInt(.Rows(0)("ImpositionVartical")) > 1 OrElse CInt(.Rows(0)("ImpositionHorizontal")) > 1 Then
						I_IMP_ROW = CInt(.Rows(0)("ImpositionVartical"))
						I_IMP_COL = CInt(.Rows(0)("ImpositionHorizontal"))
						I_IMP_COURSE = CInt(.Rows(0)("ImpositionCourse"))
						S_IMP_HEIGHT = CSng(.Rows(0)("LabelSizeHeight")) * S_RATE
						S_IMP_WIDTH = CSng(.Rows(0)("LabelSizeWidth")) * S_RATE
						S_IMP_PITCH_T = CSng(.Rows(0)("SpacingVartical")) * S_RATE
						S_IMP_PITCH_Y = CSng(.Rows(0)("SpacingHorizontal")) * S_RATE
						PMARGIN_TOP = CSng(.Rows(0)("MarginTop")) * S_RATE
						PMARGIN_LEFT = CSng(.Rows(0)("MarginLeft")) * S_RATE

						For i As Integer = 1 To (I_IMP_ROW * I_IMP_COL)
							' The first label is only outlined. Every later label is filled in the
							' position colour and marked with its number followed by 面.
							If i > 1 Then
								BrushRed = New System.Drawing.SolidBrush(BasConst.PD_PRINTIMAGE_COLOR_POSITION)
								GR.FillRectangle(BrushRed, PMARGIN_LEFT, PMARGIN_TOP, S_IMP_WIDTH, S_IMP_HEIGHT)
								BrushRed.Dispose()

								SF.Alignment = StringAlignment.Center
								SF.LineAlignment = StringAlignment.Center

								RectF = New RectangleF(PMARGIN_LEFT, PMARGIN_TOP, S_IMP_WIDTH, S_IMP_HEIGHT)
								GR.DrawString(i & "面", FontPaper, Brushes.Black, RectF, SF)
							End If

							myDrawing1 = New System.Drawing.Pen(BasConst.PD_PRINTIMAGE_COLOR_POSITIONGAID, 0.01)
							GR.DrawRectangle(myDrawing1, PMARGIN_LEFT, PMARGIN_TOP, S_IMP_WIDTH, S_IMP_HEIGHT)
							myDrawing1.Dispose()

							' Course 0 places labels row by row and any other course places them
							' column by column. With 2 rows and 3 columns, course 0 moves right
							' for labels 1 and 2, then at label 3 (3 Mod 3 = 0) returns to the
							' left margin and moves down one vertical pitch.
							If I_IMP_COURSE = 0 Then
								If (i Mod I_IMP_COL) = 0 Then
									' The start margin is read again from the row because
									' PMARGIN_LEFT has been overwritten while stepping across.
									PMARGIN_LEFT = CSng(.Rows(0)("MarginLeft")) * S_RATE
									PMARGIN_TOP += S_IMP_PITCH_T
								Else
									PMARGIN_LEFT += S_IMP_PITCH_Y
								End If
							Else
								If (i Mod I_IMP_ROW) = 0 Then
									PMARGIN_TOP = CSng(.Rows(0)("MarginTop")) * S_RATE
									PMARGIN_LEFT += S_IMP_PITCH_Y
								Else
									PMARGIN_TOP += S_IMP_PITCH_T
								End If
							End If
						Next i
					End If
				End With
			End If
			DtaTable.Dispose()
			DtaAdapter.Dispose()
		End If

		myDrawing = New System.Drawing.Pen(BasConst.PD_PRINTIMAGE_COLOR_GRID, 0.01)
		' The grid spacing is 10 mm unless the default printer row gives a nonzero GridLine. A
		' failed query also falls back to 10; the result is then scaled, so GridLine 5 at S_RATE 2
		' gives lines every 10 mm.
		CS_GRIDSPACEING = 10
		If S_LISTSETTING Then
			BasConst.PD_SQLWORK = "Select GridLine From PLPrinter Where PFormNo=" & CS_FormNo & " And DefaultCheck=true"
		Else
			BasConst.PD_SQLWORK = "Select GridLine From PPPrinter Where PFormNo=" & CS_FormNo & " And DefaultCheck=true"
		End If
		Try
			CS_GRIDSPACEING = basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 0, False)
		Catch ex As Exception
			CS_GRIDSPACEING = 10
		End Try
		If CS_GRIDSPACEING = 0 Then CS_GRIDSPACEING = 10
		CS_GRIDSPACEING = CS_GRIDSPACEING * S_RATE

		' Lines start one spacing in from the edge, so no line is drawn on the paper's top or left
		' border.
		For S_LINE As Single = CS_GRIDSPACEING To (S_PAPERSIZE_WIDTH * S_RATE) Step CS_GRIDSPACEING
			GR.DrawLine(myDrawing, S_LINE, 0, S_LINE, S_PAPERSIZE_HEIGHT * S_RATE)
		Next
		For S_LINE As Single = CS_GRIDSPACEING To S_PAPERSIZE_HEIGHT * S_RATE Step CS_GRIDSPACEING
			GR.DrawLine(myDrawing, 0, S_LINE, S_PAPERSIZE_WIDTH * S_RATE, S_LINE)
		Next
		GR.Dispose()
		myDrawing.Dispose()
		FontPaper.Dispose()

		' The preview box is sent behind the other controls so that items drawn on the form stay
		' visible above the paper.
		S_MAINPICTUREBOX.SendToBack()

	End Sub

	''' <summary>
	''' Redraws the rulers to fit the new size, skipping all work while either this form or the main
	''' form is minimised.
	''' </summary>
	Private Sub FSFormat_Resize(sender As Object, e As EventArgs) Handles Me.Resize
		If S_PRINTDOC Is Nothing Then Exit Sub
		If FMMain.WindowState = FormWindowState.Minimized Then Exit Sub
		If WindowState = FormWindowState.Minimized Then Exit Sub

		Dim GR As S_PAGEGRAPHICS = Nothing
		Dim FontPaper As New System.Drawing.Font("メイリオ", 7)
		Dim PSIZE_X, PSIZE_Y As Single
		Dim PMARGIN_TOP, PMARGIN_LEFT As Single

		'基本印字位置取得
		With S_PRINTDOC.PrinterSettings.DefaultPageSettings.PrintableArea
			' Unlike SPaperDisplay, this reads the area from PrinterSettings and includes the
			' printable area's left and top offsets before removing the margins.
			PMARGIN_LEFT = S_PAPERMARGIN_LEFT
			PMARGIN_TOP = S_PAPERMARGIN_TOP
			PSIZE_X = (.Width + .Left) * 0.254 - S_PAPERMARGIN_LEFT
			PSIZE_Y = (.Height + .Top) * 0.254 - S_PAPERMARGIN_TOP
			If S_PRINTDOC.PrinterSettings.DefaultPageSettings.Landscape Then
				PSIZE_X = .Height * 0.254
				PSIZE_Y = .Width * 0.254
			End If
		End With

		' The viewport fills the client area apart from the 18 px rulers and the menu.
		picBox.Width = ClientSize.Width - 18
		picBox.Height = ClientSize.Height - 18 - fncMenu.Height

		'------------------------------------
		'水平方向ガイドライン印字
		'------------------------------------
		FontPaper = New System.Drawing.Font("メイリオ", 8)
		With picGuideX
			.Image = New Bitmap(.Width, .Height)
			GR = Graphics.FromImage(.Image)
		End With
		GR.PageUnit = GraphicsUnit.Millimeter
		GR.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

		Dim CS_OSA As Single
		' picCps's pixel position is converted to millimetres so the ruler numbers shift with it
		' and stay lined up with the drawing.
		CS_OSA = picCps.Left * PD_PIXELSMM_X
		For I_LOOP1 As Integer = 1 To 50
			If I_LOOP1 < 10 Then
				GR.DrawString(I_LOOP1.ToString, FontPaper, Brushes.Black, (I_LOOP1 * 10) * S_RATE - 1 + CS_OSA, 0)
			Else
				GR.DrawString(I_LOOP1.ToString, FontPaper, Brushes.Black, (I_LOOP1 * 10) * S_RATE - 2 + CS_OSA, 0)
			End If
		Next I_LOOP1
		GR.Dispose()

		'------------------------------------
		'垂直方向ガイドライン印字
		'------------------------------------
		With picGuideY
			.Image = New Bitmap(.Width, .Height)
			GR = Graphics.FromImage(.Image)
		End With
		GR.PageUnit = GraphicsUnit.Millimeter
		GR.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

		CS_OSA = picCps.Top * PD_PIXELSMM_Y
		For I_LOOP1 As Integer = 1 To 50
			If I_LOOP1 < 10 Then
				GR.DrawString(I_LOOP1.ToString, FontPaper, Brushes.Black, 1, (I_LOOP1 * 10) * S_RATE - 1.5 + CS_OSA)
			Else
				GR.DrawString(I_LOOP1.ToString, FontPaper, Brushes.Black, 0, (I_LOOP1 * 10) * S_RATE - 1.5 + CS_OSA)
			End If
		Next I_LOOP1
		GR.Dispose()

		FontPaper.Dispose()

		' The printable area is recalculated only after the viewport and rulers have been updated
		' for the new size.
		SGetArea()
	End Sub

End Class
