' Sets up and drives an editing surface for layout items held as rows of S_DATATABLE_FORMAT, where
' each row carries a PictureBox plus CtlDelete, ImgLock and CtlSelect flags. Load reads the
' caption and menus from the run message XML, sizes the picture boxes and attaches the mouse and
' key handlers. Arrow keys add to the shared offsets S_SNGMOVEX/S_SNGMOVEY and draw a dashed
' reversible frame around the selected rows. A left drag draws a rubber-band frame and marks the
' rows it touches as selected. Every menu click, from the strip or the popup, goes to
' fncMenu_Click, which passes the item's Tag to S_FUNCTION_RET to run one S_RET_* routine.
Imports System.ComponentModel

Partial Public Class dRSectionWarifuFormat
	Inherits Form

	Private Sub dRSectionWarifuFormat_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		' The caption comes from the DspMessage node for this form's Name, under its Form/Text
		' entry.
		Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText

		'ウィンドウのフォントを変更する
		Me.Font = PD_FONT_POPUP

		' With KeyPreview off, the form does not see keys before its controls, so arrow keys reach
		' PS_PreviewKeyDown only through the handlers added below.
		Me.DoubleBuffered = True
		Me.KeyPreview = False

		'フォント一覧取得
		S_FONTLIST()

		PD_FONTNOTHING = ""

		Dim II_Loop1 As Integer = 0
		Dim II_Loop2 As Integer = 0
		Dim II_Loop3 As Integer = 0
		Dim IG_MENUITEM As ToolStripMenuItem
		Dim IG_SUBMENUITEM As ToolStripMenuItem
		Dim IG_MENUSEPARATOR As ToolStripSeparator
		Dim IS_MENUINDEX As String = ""

		'*************************************************
		' Mainのピクチャーボックス枠を押し広げる目的で設定
		'----------------------------------------
		picBox.Top = fncMenu.Height

		S_PAPERSIZE_WIDTH = 55
		S_PAPERSIZE_HEIGHT = 100

		S_PAPERMARGIN_LEFT = 0
		S_PAPERMARGIN_LEFT_P = 0
		S_PAPERMARGIN_TOP = 0
		S_PAPERMARGIN_TOP_P = 0

		' From here on, the rest of the code reaches picCps through S_MAINPICTUREBOX.
		S_MAINPICTUREBOX = picCps
		S_MAINPICTUREBOX.BackgroundImageLayout = ImageLayout.None
		' The size is 500 divided by the X and Y factors, rounded by CInt; with a factor of 0.25
		' the side would be 2000 pixels.
		S_MAINPICTUREBOX.SetBounds(0, 0, CInt(500 / PD_PIXELSMM_X), CInt(500 / PD_PIXELSMM_Y))
		' マウスのイベントが発生した時の処理を設定する
		AddHandler S_MAINPICTUREBOX.MouseDown, AddressOf MainPictureBox_MouseDown
		AddHandler S_MAINPICTUREBOX.MouseMove, AddressOf MainPictureBox_MouseMove
		AddHandler S_MAINPICTUREBOX.MouseUp, AddressOf MainPictureBox_MouseUp

		' The same handlers go on both picture boxes and, at the end of Load, on the form, so the
		' arrow-key code runs whichever of them has focus.
		AddHandler S_MAINPICTUREBOX.PreviewKeyDown, AddressOf PS_PreviewKeyDown
		AddHandler S_MAINPICTUREBOX.KeyUp, AddressOf PS_KeyUp
		AddHandler picBox.PreviewKeyDown, AddressOf PS_PreviewKeyDown
		AddHandler picBox.KeyUp, AddressOf PS_KeyUp

		With picBox
			' picBox sits below the menu, so it is 18 pixels narrower than the client area and
			' also loses the menu height: a 800x600 client with a 24-pixel menu gives 782x558.
			.Width = ClientSize.Width - 18
			.Height = ClientSize.Height - 18 - fncMenu.Height
		End With

		S_PAPERSIZE_WIDTH = 55
		S_PAPERSIZE_HEIGHT = 100

		S_PAPERMARGIN_LEFT = 0
		S_PAPERMARGIN_LEFT_P = 0
		S_PAPERMARGIN_TOP = 0
		S_PAPERMARGIN_TOP_P = 0

		S_PAPERDISPLAY()

		' イベントを処理する
		Me.Refresh()

		' メニュー設定　タグ指定の場合下記のように中間で設定可能、Form読み込み時に
		' Funcもしくは、フォームから指定する フォームからのFuncを表示
		PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", fncMenu)
		With fncMenu
			' Only top-level items and their direct drop-down items get the click handler, and
			' every top-level item must be a ToolStripMenuItem for the cast to succeed.
			For II_Loop1 = 0 To .Items.Count - 1
				AddHandler .Items(II_Loop1).Click, AddressOf fncMenu_Click
				For II_Loop2 = 0 To CType(.Items(II_Loop1), ToolStripMenuItem).DropDownItems.Count - 1
					AddHandler CType(.Items(II_Loop1), ToolStripMenuItem).DropDownItems(II_Loop2).Click, AddressOf fncMenu_Click
				Next
			Next
		End With

		' ポップアップメニュー設定
		popMenu.Items.Clear()
		' The popup is rebuilt from the PopMenu/Item nodes for this form; if there are none it
		' stays empty.
		With PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "PopMenu", "Item")
			If .Count > 0 Then
				Dim IOxElementNode As Xml.XmlElement
				For II_Loop1 = 0 To .Count - 1
					IOxElementNode = CType(.Item(II_Loop1), Xml.XmlElement)
					IS_MENUINDEX = IOxElementNode.GetAttribute("Index")
					' An Index that begins with "Separator", such as "Separator1", makes a
					' separator; any other Index makes a menu item whose Tag is the name
					' S_FUNCTION_RET dispatches on.
					If Strings.Left(IS_MENUINDEX, 9) = "Separator" Then
						IG_MENUSEPARATOR = New ToolStripSeparator
						IG_MENUSEPARATOR.Tag = IS_MENUINDEX
						IG_MENUSEPARATOR.Name = IS_MENUINDEX
						IG_MENUSEPARATOR.ForeColor = SystemColors.ControlDark
						IG_MENUSEPARATOR.Height = 4
						popMenu.Items.Add(IG_MENUSEPARATOR)
					Else
						IG_MENUITEM = New ToolStripMenuItem
						IG_MENUITEM.Tag = IS_MENUINDEX
						IG_MENUITEM.Name = IS_MENUINDEX
						With .Item(II_Loop1)
							For II_Loop2 = 0 To .ChildNodes.Count - 1
								' Name children are ignored; KeyCode must be an integer string, or
								' CInt throws; each DropDownItem adds one submenu, one level deep.
								Select Case .ChildNodes(II_Loop2).Name
									Case "Name"
									Case "Text"
										IG_MENUITEM.Text = .ChildNodes(II_Loop2).InnerText
									Case "KeyCode"
										IG_MENUITEM.ShortcutKeys = CType(CInt(.ChildNodes(II_Loop2).InnerText), Keys)

									Case "ToolTip"
										IG_MENUITEM.ToolTipText = .ChildNodes(II_Loop2).InnerText
									Case "DropDownItem"
										IG_SUBMENUITEM = New ToolStripMenuItem
										' The element variable is reused here for the child node;
										' only its Index attribute and its Text and ToolTip
										' children are read.
										IOxElementNode = CType(.ChildNodes(II_Loop2), Xml.XmlElement)
										IG_SUBMENUITEM.Name = IOxElementNode.GetAttribute("Index")
										IG_SUBMENUITEM.Tag = IG_SUBMENUITEM.Name
										For II_Loop3 = 0 To .ChildNodes(II_Loop2).ChildNodes.Count - 1
											Select Case .ChildNodes(II_Loop2).ChildNodes(II_Loop3).Name
												Case "Text"
													IG_SUBMENUITEM.Text = .ChildNodes(II_Loop2).ChildNodes(II_Loop3).InnerText
												Case "ToolTip"
													IG_SUBMENUITEM.ToolTipText = .ChildNodes(II_Loop2).ChildNodes(II_Loop3).InnerText
											End Select
										Next
										IG_MENUITEM.DropDownItems.Add(IG_SUBMENUITEM)
								End Select
							Next
						End With
						popMenu.Items.Add(IG_MENUITEM)
					End If
				Next
				With popMenu
					For II_Loop1 = 0 To .Items.Count - 1
						' The type check skips separators, so only menu items and their submenus
						' are routed to fncMenu_Click.
						If TypeOf .Items(II_Loop1) Is ToolStripMenuItem Then
							AddHandler .Items(II_Loop1).Click, AddressOf fncMenu_Click
							For II_Loop2 = 0 To CType(popMenu.Items(II_Loop1), ToolStripMenuItem).DropDownItems.Count - 1
								AddHandler CType(popMenu.Items(II_Loop1), ToolStripMenuItem).DropDownItems(II_Loop2).Click, AddressOf fncMenu_Click
							Next
						End If
					Next
				End With

				' 明示的にメニューを仮面に持ってくる
				fncMenu.SendToBack()

			End If

		End With

		AddHandler Me.PreviewKeyDown, AddressOf PS_PreviewKeyDown
		AddHandler Me.KeyUp, AddressOf PS_KeyUp

	End Sub

	Private Sub PS_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)

		Dim II_MOVEPOINT As Single = 0 ' 移動ポイント数
		' These factors turn item units into screen pixels: 1 divided by the pixel factor, times
		' the current S_RATE.
		Dim SNG_XMOVERASTER As Single = 1 / PD_PIXELSMM_X * S_RATE
		Dim SNG_YMOVERASTER As Single = 1 / PD_PIXELSMM_Y * S_RATE

		Dim II_TOP As Integer = 0

		' Modifiers must match exactly, so Shift+Ctrl falls to the default step of 1.
		Select Case e.Modifiers
			Case Keys.Shift
				II_MOVEPOINT = 0.1
			Case Keys.Control
				II_MOVEPOINT = 10
			Case Else
				II_MOVEPOINT = 1
		End Select

		Select Case e.KeyCode
			Case Keys.Left, Keys.Right, Keys.Up, Keys.Down

				' This counter persists across presses; its parity later decides whether the
				' surface is repainted.
				S_KEYDOWNCOUNT += 1

				' Start begins at 500 and end at 0, so the loop below takes the smallest top/left
				' and the largest bottom/right over the selected rows.
				Dim SNG_SELECTRECTANGLESTARTY As Single = 500
				Dim SNG_SELECTRECTANGLESTARTX As Single = 500
				Dim SNG_SELECTRECTANGLEENDY As Single = 0
				Dim SNG_SELECTRECTANGLEENDX As Single = 0

				Dim POI_O_BASE As Point
				POI_O_BASE = S_MAINPICTUREBOX.PointToScreen(S_MAINPICTUREBOX.ClientRectangle.Location)

				Dim SNG_LEFT As Single = 0
				Dim SNG_TOP As Single = 0
				Dim SNG_WIDTH As Single = 0
				Dim SNG_HEIGHT As Single = 0

				' The offsets add up across presses, three Ctrl+Right presses give S_SNGMOVEX =
				' 30; the rows themselves are not written here.
				Select Case e.KeyCode
					Case Keys.Left
						S_SNGMOVEX -= II_MOVEPOINT
					Case Keys.Right
						S_SNGMOVEX += II_MOVEPOINT
					Case Keys.Up
						S_SNGMOVEY -= II_MOVEPOINT
					Case Keys.Down
						S_SNGMOVEY += II_MOVEPOINT
				End Select

				'***************************************
				With S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
					' With no movable selected row the key is still taken as input, but nothing is
					' drawn and the offsets keep their new values.
					If .Length = 0 Then
						e.IsInputKey = True
						Exit Sub
					End If

					For Each II_ROW As DataRow In .AsEnumerable

						' DirectCast needs these columns to hold Single values; a boxed value of
						' any other type throws.
						SNG_LEFT = DirectCast(II_ROW(PD_IMAGEDATA_LEFT), Single) + S_SNGMOVEX
						SNG_TOP = DirectCast(II_ROW(PD_IMAGEDATA_TOP), Single) + S_SNGMOVEY
						SNG_WIDTH = DirectCast(II_ROW(PD_IMAGEDATA_WIDTH), Single)
						SNG_HEIGHT = DirectCast(II_ROW(PD_IMAGEDATA_HEIGHT), Single)
						If SNG_LEFT < 0 Then SNG_LEFT = 0
						If SNG_TOP < 0 Then SNG_TOP = 0
						' Types 11 and 12 use the raw position, and the rest add the paper
						' margins; with the zero margins set in Load both give the same bounds.
						' Example: rows at (10,20) size 30x5 and (50,8) size 10x10 give a start of
						' (10,8) and an end of (60,25).
						If DirectCast(II_ROW(PD_IMAGEDATA_TYPE), Integer) = 11 OrElse DirectCast(II_ROW(PD_IMAGEDATA_TYPE), Integer) = 12 Then ' 帳票の場合縦方向の移動の制限をしない
							' 縦横がマージン内に収まって移動できるか
							If SNG_SELECTRECTANGLESTARTY > SNG_TOP Then SNG_SELECTRECTANGLESTARTY = SNG_TOP
							If SNG_SELECTRECTANGLESTARTX > SNG_LEFT Then SNG_SELECTRECTANGLESTARTX = SNG_LEFT
							If SNG_SELECTRECTANGLEENDY < SNG_HEIGHT + SNG_TOP Then SNG_SELECTRECTANGLEENDY = SNG_HEIGHT + SNG_TOP
							If SNG_SELECTRECTANGLEENDX < SNG_WIDTH + SNG_LEFT Then SNG_SELECTRECTANGLEENDX = SNG_WIDTH + SNG_LEFT
						Else

							If SNG_SELECTRECTANGLESTARTY > SNG_TOP + S_PAPERMARGIN_TOP Then SNG_SELECTRECTANGLESTARTY = SNG_TOP + S_PAPERMARGIN_TOP
							If SNG_SELECTRECTANGLESTARTX > SNG_LEFT + S_PAPERMARGIN_LEFT Then SNG_SELECTRECTANGLESTARTX = SNG_LEFT + S_PAPERMARGIN_LEFT
							If SNG_SELECTRECTANGLEENDY < SNG_HEIGHT + SNG_TOP + S_PAPERMARGIN_TOP Then SNG_SELECTRECTANGLEENDY = SNG_HEIGHT + SNG_TOP + S_PAPERMARGIN_TOP
							If SNG_SELECTRECTANGLEENDX < SNG_WIDTH + SNG_LEFT + S_PAPERMARGIN_LEFT Then SNG_SELECTRECTANGLEENDX = SNG_WIDTH + SNG_LEFT + S_PAPERMARGIN_LEFT
						End If
					Next

				End With

				' Start values still at 500 mean no row pulled them lower, so the method returns
				' without drawing or marking the key as input.
				If SNG_SELECTRECTANGLESTARTY = 500 Then Exit Sub
				If SNG_SELECTRECTANGLESTARTX = 500 Then Exit Sub

				' 一旦全部消してから
				Dim LNG_REMAINDER As Long = 1
				' The surface is repainted only on even-numbered presses; on odd ones the new
				' frame is drawn over what is already there.
				Math.DivRem(S_KEYDOWNCOUNT, 2, LNG_REMAINDER)
				If LNG_REMAINDER = 0 Then S_MAINPICTUREBOX.Refresh()

				Dim OBJ_RECT As Rectangle
				OBJ_RECT = Nothing

				' The frame is in screen coordinates: item units times the factor, plus the
				' picture box's screen origin. A start X of 10 with a factor of 2 lands 20 pixels
				' right of the origin.
				OBJ_RECT.X = CInt(SNG_SELECTRECTANGLESTARTX * SNG_XMOVERASTER) + POI_O_BASE.X
				OBJ_RECT.Y = CInt(SNG_SELECTRECTANGLESTARTY * SNG_YMOVERASTER) + POI_O_BASE.Y
				OBJ_RECT.Width = (SNG_SELECTRECTANGLEENDX - SNG_SELECTRECTANGLESTARTX) * SNG_XMOVERASTER
				OBJ_RECT.Height = (SNG_SELECTRECTANGLEENDY - SNG_SELECTRECTANGLESTARTY) * SNG_YMOVERASTER

				Dim RECT_MOVE_LIMLIT As Rectangle
				RECT_MOVE_LIMLIT = Me.ClientRectangle
				ControlPaint.DrawReversibleFrame(OBJ_RECT, Color.Transparent, FrameStyle.Dashed)
				' This flags that the layout has been edited.
				S_EDITCHECK = True

				' Marking the key as input keeps the arrow from being used for focus navigation.
				e.IsInputKey = True

		End Select

	End Sub

	Private Sub MainPictureBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

		Dim II_TAG As Integer = 0
		Dim II_MOVE_POINT As Integer = 0

		Dim POI_O_MOUSEPOINT As Point
		POI_O_MOUSEPOINT = New Point

		Select Case e.Button

			Case MouseButtons.Left  '--- マウス（左ボタン）クリック処理

				' Start and end both get the cursor point in picture-box client coordinates, so a
				' drag begins as a zero-size rectangle.
				S_ORIGINALSIZE = New Size(e.X, e.Y) '初期座標取得

				POI_O_MOUSEPOINT = Cursor.Position

				With S_MAINPICTUREBOX
					S_MAINPANELSTART = New Point(.PointToClient(POI_O_MOUSEPOINT).X, .PointToClient(POI_O_MOUSEPOINT).Y)
					S_MAINPANELEND = New Point(.PointToClient(POI_O_MOUSEPOINT).X, .PointToClient(POI_O_MOUSEPOINT).Y)
				End With

				' Holding exactly Ctrl keeps the current selection, so a drag adds to it; any
				' other state clears the selection first.
				If Control.ModifierKeys <> Keys.Control Then

					Dim IS_METAFILE_FILE_PATH As String = Nothing

					Dim DRA_FIND_ROWS() As DataRow

					'***************************************************
					'           すべてのコントロールの選択状態を解除
					DRA_FIND_ROWS = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlSelect = True")
					For Each II_ROW As DataRow In DRA_FIND_ROWS
						II_ROW("CtlSelect") = False
						' The stored control loses its MouseMove handler and its markers, so a
						' deselected item no longer reacts to dragging.
						With CType(II_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox)
							RemoveHandler .MouseMove, AddressOf CSFormatPictureBox_MouseMove
						End With
						CSMarkerPictureBox_Delete(II_ROW)
					Next
					Cursor.Clip = Nothing

					S_PICTURE_STRING()

				End If

			Case Else

		End Select

	End Sub

	Private Sub MainPictureBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

		Dim II_TAG As Integer = 0
		Dim II_MOVE_POINT As Integer = 0

		Dim II_X As Integer = 0
		Dim II_W As Integer = 0
		Dim II_Y As Integer = 0
		Dim II_H As Integer = 0

		Dim POI_O_MOUSEPOINT As Point
		POI_O_MOUSEPOINT = New Point

		Dim POI_O_MARKERSIZE As Size = New Size(4, 4)

		Dim OCL_NEW_COLOR As Color = Color.Red

		Dim IPB_ITEMADD As PictureBox = Nothing

		Select Case e.Button

			Case MouseButtons.Left

				Dim OBJ_G_PIC As Graphics = S_MAINPICTUREBOX.CreateGraphics
				' ペンオブジェクト
				Dim OBJ_PEN As System.Drawing.Pen = New System.Drawing.Pen(Color.Blue, 0.2F)
				OBJ_PEN.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

				POI_O_MOUSEPOINT = Cursor.Position

				With S_MAINPICTUREBOX
					S_MAINPANELEND = New Point(.PointToClient(POI_O_MOUSEPOINT).X, .PointToClient(POI_O_MOUSEPOINT).Y)
				End With

				' This turns the two drag corners into a positive rectangle: start (100,40) and
				' end (60,90) give X 60, W 40, Y 40, H 50.
				If S_MAINPANELSTART.X < S_MAINPANELEND.X Then
					II_X = S_MAINPANELSTART.X
					II_W = S_MAINPANELEND.X - S_MAINPANELSTART.X
				Else
					II_X = S_MAINPANELEND.X
					II_W = S_MAINPANELSTART.X - S_MAINPANELEND.X
				End If

				If S_MAINPANELSTART.Y < S_MAINPANELEND.Y Then
					II_Y = S_MAINPANELSTART.Y
					II_H = S_MAINPANELEND.Y - S_MAINPANELSTART.Y
				Else
					II_Y = S_MAINPANELEND.Y
					II_H = S_MAINPANELSTART.Y - S_MAINPANELEND.Y
				End If

				'***************************************

				Dim II_ZAHYOX1 As Integer = 0
				Dim II_ZAHYOY1 As Integer = 0
				Dim II_ZAHYOX2 As Integer = 0
				Dim II_ZAHYOY2 As Integer = 0
				Dim II_X1 As Integer = 0
				Dim IS_HENSU() As String = New String(0) {}
				Dim IL_TEST() As Integer = New Integer(0) {}
				Dim II_COUNT As Integer = 0
				Dim IPB_SELECTED As PictureBox = Nothing
				Dim IS_HOZON As String = Nothing

				' Ctl位置座標取得
				Dim DRA_FIND_ROWS() As DataRow
				' Only unselected rows are tested, so rows picked earlier in the drag stay
				' selected even if the rectangle later shrinks away from them.
				DRA_FIND_ROWS = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = False")
				For Each II_ROW As DataRow In DRA_FIND_ROWS
					Dim IPB_TEMP As PictureBox = CType(II_ROW(PD_IMAGEDATAwCtlObj), PictureBox)
					II_ZAHYOY1 = IPB_TEMP.Top
					II_ZAHYOY2 = IPB_TEMP.Top + IPB_TEMP.Height
					II_ZAHYOX1 = IPB_TEMP.Left
					II_ZAHYOX2 = IPB_TEMP.Left + IPB_TEMP.Width
					' Each test passes when the control's near edge is at or before the larger
					' drag coordinate and its far edge at or after the smaller one, so touching
					' counts. Example: with the drag above, a control at Left 80, Top 85, size
					' 50x20 is selected.
					If II_ZAHYOY1 <= S_MAINPANELEND.Y OrElse II_ZAHYOY1 <= S_MAINPANELSTART.Y Then '--- 横（上）のサイズにかかっているorかかっている場合　上y1が上矩形の下y2より下であれば
						If II_ZAHYOY2 >= S_MAINPANELEND.Y OrElse II_ZAHYOY2 >= S_MAINPANELSTART.Y Then '--- 横（下）のサイズにかかっている場合　下y2が上矩形の下y1より上	
							If II_ZAHYOX1 <= S_MAINPANELEND.X OrElse II_ZAHYOX1 <= S_MAINPANELSTART.X Then '--- 縦（左）のサイズにかかっているorかかっている場合
								If II_ZAHYOX2 >= S_MAINPANELEND.X OrElse Not II_ZAHYOX2 < S_MAINPANELSTART.X Then '--- 縦（右）のサイズにかかっている場合
									' The item comes to the front, is flagged selected and gets
									' markers; the next move skips it because of the CtlSelect =
									' False filter.
									IPB_TEMP.BringToFront()
									II_ROW("CtlSelect") = True
									CSMarkerPictureBox_AddNew(II_ROW)
								End If
							End If
						End If
					End If
					IPB_TEMP = Nothing
				Next

				' The repaint erases the previous reversible frame before the new one is drawn.
				S_MAINPICTUREBOX.Refresh()

				' ３）「ClientRectangle」をSCreenRectangleプロパティから取得する座標系に変換
				Dim POI_O_BASE As Point
				POI_O_BASE = S_MAINPICTUREBOX.PointToScreen(S_MAINPICTUREBOX.ClientRectangle.Location)

				' The frame is clipped to picBox's visible area. With Bounds.X = -50, X = 20 and W
				' = 100, W becomes 70 and X becomes 50, so the frame starts at 0.
				If 0 > II_X + S_MAINPICTUREBOX.Bounds.X Then
					II_W = II_W + II_X + S_MAINPICTUREBOX.Bounds.X
					II_X = (S_MAINPICTUREBOX.Bounds.X * -1)
				End If
				If picBox.ClientSize.Width < II_X + II_W + S_MAINPICTUREBOX.Bounds.X Then
					II_W = picBox.ClientSize.Width - II_X - S_MAINPICTUREBOX.Bounds.X
				End If

				If 0 > II_Y + S_MAINPICTUREBOX.Bounds.Y Then
					II_H = II_H + II_Y + S_MAINPICTUREBOX.Bounds.Y
					II_Y = (S_MAINPICTUREBOX.Bounds.Y * -1)
				End If
				If picBox.ClientSize.Height < II_Y + II_H + S_MAINPICTUREBOX.Bounds.Y Then
					II_H = picBox.ClientSize.Height - II_Y - S_MAINPICTUREBOX.Bounds.Y
				End If

				ControlPaint.DrawReversibleFrame(New Rectangle(II_X + POI_O_BASE.X, II_Y + POI_O_BASE.Y, II_W, II_H), Color.Transparent, FrameStyle.Dashed)

				OBJ_PEN.Dispose()
				OBJ_G_PIC.Dispose()

			Case Else

		End Select

	End Sub

	Private Sub MainPictureBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		'*****************************************************************************
		'# 關數名称: MainPictureBox_MouseUp() 
		'# 機能概要: マウスのボタンが上った時の処理
		'# 戻り値:
		'# 備  考: "MouseEventArgs"の"Button"でどのボタンを押したか取得すること"CursorPosition"で座標を調べられる
		'*****************************************************************************

		Select Case e.Button
			' Releasing the left button repaints away the rubber-band or arrow frame and frees any
			' cursor clip.
			Case MouseButtons.Left

				S_MAINPICTUREBOX.Refresh()
				Cursor.Clip = Nothing

			Case MouseButtons.Right
				popMenu.Show(Cursor.Position)
		End Select

	End Sub

	'------------------------------------------------------------
	' サブ名       : fncMenu_Click
	' 機能         : メニューボタンクリック時にメニュー情報から実行処理に飛ばす
	' 返り値       :
	' 機能説明     :　.Tag=<Message.xml>内に設定してある機能名を取得して引き渡す
	' 備考         : 
	'------------------------------------------------------------
	Public Sub fncMenu_Click(ByVal Sender As Object, ByVal eventArgs As EventArgs)
		' The Tag holds the Index name read from the message XML, which picks the routine in
		' S_FUNCTION_RET.
		S_FUNCTION_RET(CType(Sender, ToolStripMenuItem).Tag.ToString)
	End Sub

	Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)

		' Any error raised inside a dispatched routine shows a message with this form's name and
		' the error text, then the method returns.
		On Error GoTo Exception

		' A name that matches no case, including the default Nothing, does nothing.
		Select Case strRetSyori
			Case "ItemAdd" : S_RET_ITEMADD()

			Case "Font" : S_RET_FONT() '--- フォント設定
			Case "FontWidth" : S_RET_FONTWIDTH()

			Case "Positioning"
				S_RET_POSITIONING()

			Case "AlignTop" : S_RET_ALIGNTOP()
			Case "AlignBottom" : S_RET_ALIGNBOTTOM()
			Case "AlignUpDown" : S_RET_ALIGNUPDOWN()
			Case "AlignLeft" : S_RET_ALIGNLEFT()
			Case "AlignRight" : S_RET_ALIGNRIGHT()
			Case "AlignLeftRight" : S_RET_ALIGNLEFTRIGHT()

			Case "Rear" : S_RET_REAR() '--- 後面へ
			Case "Delete" : S_RET_DELETE() '--- 削除
			Case "LabelEdit" : S_RET_LABELEDIT() ' -ラベル編集

			Case "ImageAdd" : S_RET_IMAGEADD()
			Case "ImageSetting" : S_RET_IMAGESETTING()

			Case "Save" : S_RET_SAVE()

			Case "Copy" : S_RET_COPY()
			Case "Pasting" : S_RET_PASTING()
			Case "Cut" : S_RET_CUT()

			Case "Expansion" : S_RET_EXPANSION()
			Case "Shrinking" : S_RET_SHRINKING()

			Case "Close"
				' After closing, the form is also disposed through the base class.
				Me.Close()
				MyBase.Dispose()
		End Select

		Exit Sub
Exception:
		MsgBox(Me.Name & "/S_FUNCTION_RET" & vbCrLf & Err.Description)

	End Sub

End Class
