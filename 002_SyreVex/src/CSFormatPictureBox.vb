' Custom WinForms controls for the program's forms. Most of them paint extra content by overriding
' WndProc: after the base class handles WM_PAINT, they draw a border or text with a Graphics from
' CreateGraphics. Their property setters call Invalidate or Refresh, so a changed value is
' repainted at once. CS_MaxByteTextBox limits input by Shift_JIS byte count instead of by
' characters, checks typed characters and pastes before the base TextBox sees them, and reformats
' its text on Leave. TabPageManager hides and shows TabControl pages by rebuilding the page
' collection from a list captured at construction.
Imports System.ComponentModel

Public Class CSFormatPictureBox
	Inherits PictureBox
	Private Const WM_PAINT As Integer = 15
	''' <summary>
	''' VB names are case-insensitive, so _borderLineColor, _borderLineStyle and _borderLineWidth in
	''' the properties refer to these three fields.
	''' </summary>
	Private _BorderLineColor As Color = Color.Black
	Private _BorderLineStyle As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
	Private _BorderLineWidth As Single = 0.5F
	Public Property BorderLineColor() As Color
		Get
			Return _borderLineColor
		End Get
		Set(ByVal Value As Color)
			_borderLineColor = Value
			Invalidate()
		End Set
	End Property

	Public Property BorderLineStyle() As Drawing2D.DashStyle
		Get
			Return _borderLineStyle
		End Get
		Set(ByVal Value As Drawing2D.DashStyle)
			_borderLineStyle = Value
			Invalidate()
		End Set
	End Property
	Public Property BorderLineWidth() As Single
		Get
			Return _borderLineWidth
		End Get
		Set(ByVal Value As Single)
			_borderLineWidth = Value
			Invalidate()
		End Set
	End Property
	''' <summary>
	''' WM_PAINT (15) goes to the base first so the picture is drawn, and the border is drawn on top
	''' afterwards; drawing before the base call would be painted over.
	''' </summary>
	Protected Overrides Sub WndProc(ByRef m As Message)
		Select Case m.Msg
			Case WM_PAINT
				MyBase.WndProc(m)
				DrawRectangle()
				Exit Select
			Case Else
				MyBase.WndProc(m)
				Exit Select
		End Select

	End Sub
	''' <summary>
	''' Draws directly on the window, outside any paint event, with the current pen settings; it is
	''' overridable so a subclass can draw a different frame.
	''' </summary>
	Protected Overridable Sub DrawRectangle()
		Dim g As Graphics = Me.CreateGraphics()
		Dim rec As Rectangle = Me.ClientRectangle
		Dim pen As New Pen(BorderLineColor, BorderLineWidth)
		pen.DashStyle = BorderLineStyle
		Try
			' Width and height are reduced by 1 because DrawRectangle covers x through x+width
			' inclusive; a 100x50 client area gets its right edge at pixel 99 and its bottom at
			' 49, the last visible pixels.
			g.DrawRectangle(pen, rec.X, rec.Y, rec.Width - 1, rec.Height - 1)
		Finally
			pen.Dispose()
			g.Dispose()
		End Try
	End Sub


End Class
Public Class CS_IMGPANEL
	Inherits Panel
	Public Property AutoScrollControlIntoView() As Boolean
		Get
			Return mAutoScrollControlIntoView
		End Get
		Set
			If mAutoScrollControlIntoView <> Value Then
				mAutoScrollControlIntoView = Value
			End If
		End Set
	End Property
	Dim mAutoScrollControlIntoView As Boolean

	''' <summary>
	''' Called when a child gets focus; the returned point becomes the new AutoScrollPosition. With
	''' AutoScrollControlIntoView False (the Boolean field's default), the current scroll values are
	''' returned negated, which is the form AutoScrollPosition uses, so focusing a child leaves the
	''' view where it is.
	''' </summary>
	Protected Overrides Function ScrollToControl(ByVal activecontrol As Control) As System.Drawing.Point
		If AutoScrollControlIntoView Then
			Return MyBase.ScrollToControl(activecontrol)
		End If

		' 何もスクロールしない
		Return New System.Drawing.Point(-Me.HorizontalScroll.Value, -Me.VerticalScroll.Value)
	End Function
End Class
''' <summary>
''' TextBox whose length limit counts Shift_JIS bytes, where a full-width character such as あ takes
''' 2 bytes and ASCII takes 1.
''' </summary>
Public Class CS_MaxByteTextBox
	Inherits TextBox
	Private _Format As String      '再フォーマットする書式
	Private _DataType As String

	''' <summary>
	''' 65535 matches the DefaultValue attribute on MaxByteLength, so the designer treats it as the
	''' unchanged value.
	''' </summary>
	Public Sub New()
		Me.MaxByteLength = 65535
	End Sub

	Public Property DataType() As String
		Get
			Return Me._DataType
		End Get
		Set(ByVal value As String)
			Me._DataType = value
		End Set
	End Property

	<DefaultValue(""), Category("追加定義プロパティ"),
		Description("フォーカスを失った際の再フォーマットの書式です。"),
		ParenthesizePropertyName(True)>
	Public Property Format() As String
		Get
			Return Me._Format
		End Get
		Set(ByVal value As String)
			Me._Format = value
		End Set
	End Property

	'EditControlの最大文字バイト数
	Private _maxByteLength As Integer

	<Category("動作"),
	DefaultValue(65535),
	Description("エディット コントロールに入力できる最大文字バイト数を指定します。")>
	Public Overridable Property MaxByteLength() As Integer
		Get
			Return _maxByteLength
		End Get
		Set(ByVal value As Integer)
			If _MaxByteLength <> value Then
				_MaxByteLength = value
			End If
		End Set
	End Property

	''' <summary>
	''' &amp;H102 is WM_CHAR and &amp;H302 is WM_PASTE; both are checked here before the base
	''' TextBox inserts anything, and returning without calling the base discards the message.
	''' </summary>
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		Select Case (m.Msg)
			Case &H102
				Dim kea As New KeyPressEventArgs(ChrW(m.WParam.ToInt32()))
				OnChar(kea)
				If kea.Handled Then
					Return
				End If
			Case &H302
				' A Shift_JIS character takes at most 2 bytes, so when MaxLength*2 is within
				' MaxByteLength the TextBox's own character limit already keeps the bytes in range
				' and the normal paste runs. With the TextBox default MaxLength of 32767 and the
				' default 65535 bytes, 65534 is not greater, so pastes are intercepted only after
				' one of the limits changes.
				If Me.MaxLength * 2 > MaxByteLength Then
					OnPaste(New EventArgs())
					Return
				End If
		End Select
		MyBase.WndProc(m)
	End Sub

	''' <summary>
	''' WM_CHARのときに、最大文字数のチェックを行う
	''' </summary>
	Protected Overridable Sub OnChar(ByVal e As KeyPressEventArgs)
		' Setting Handled cancels the character, and WndProc checks that flag; control characters
		' such as Backspace always pass. With MaxByteLength 10, 9 bytes of text and nothing
		' selected, typing あ gives 9+2-0=11 and is refused, while typing a gives 10 and is
		' allowed. Selected text is subtracted because the typed character replaces it.
		If Char.IsControl(e.KeyChar) Then
			Return
		End If

		'キーが押されてテキストが入力される直前のテキストの長さ
		Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
		Dim len As Integer = enc.GetByteCount(Me.Text)
		'入力されようとしている文字のバイト数
		Dim newLen As Integer = enc.GetByteCount(e.KeyChar.ToString())
		'選択されているテキストのバイト数（選択中のテキストは削除されるため）
		Dim selLen As Integer = enc.GetByteCount(Me.SelectedText)

		'最大入力可能文字数を超えているときは入力をキャンセルする
		If len + newLen - selLen > MaxByteLength Then
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' WM_PASTEのときに、最大文字数のチェックを行う
	''' </summary>
	Protected Overridable Sub OnPaste(ByVal e As EventArgs)
		' When the clipboard holds no text, GetData returns Nothing and the paste is dropped.
		Dim obj As Object = Clipboard.GetDataObject().GetData(DataFormats.Text)
		If obj Is Nothing Then
			Return
		End If
		Dim pastingText As String = obj.ToString()

		'現在入力されているテキストの長さ
		Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
		Dim oldLen As Integer = enc.GetByteCount(Me.Text)
		'ペーストするテキストの長さ
		Dim newLen As Integer = enc.GetByteCount(pastingText)
		'選択されているテキストの長さ（選択中のテキストは削除されるため）
		Dim selectedLen As Integer = enc.GetByteCount(Me.SelectedText)

		'まだ入力できる長さを計算する
		Dim remainLen As Integer = MaxByteLength - (oldLen - selectedLen)
		' With MaxByteLength 10, 8 bytes of text with 2 of them selected leave 10-(8-2)=4 bytes; a
		' zero or negative remainder means the box is full and nothing is pasted.
		If remainLen <= 0 Then
			Return
		End If

		'ペーストするテキストがコントロールに収まりきるか調べ、
		'収まりきらない時は適当に切り取ってペーストする
		If remainLen < newLen Then
			' Too-long text goes to PF_STRINGMID2 from position 1 with remainLen as the length, so
			' a 7-byte paste with 4 bytes remaining is cut before it replaces the selection.
			Me.SelectedText = PF_STRINGMID2(pastingText, 1, remainLen)
		Else
			Me.SelectedText = pastingText
		End If
	End Sub

	''' <summary>
	''' Reformats the text on losing focus according to DataType. In VB, comparing a String with
	''' Nothing is also true for an empty string, so an empty Format or empty text skips
	''' reformatting.
	''' </summary>
	Private Sub CS_MaxByteTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Leave
		If Format = Nothing Then
			Exit Sub
		End If
		If Me.Text = Nothing Then
			Exit Sub
		End If

		Try

			Select Case DataType
				Case "数値"
					' Numeric text is reparsed as Double and rewritten with Format in the current
					' culture; non-numeric text in a numeric box becomes "0" instead of staying as
					' typed.
					If IsNumeric(Me.Text) Then
						Me.Text = CDbl(Me.Text).ToString(Format)
					Else
						Me.Text = "0"
					End If

				' Text that is not a date is left unchanged.
				Case "日付", "日時"
					If IsDate(Me.Text) Then
						Me.Text = CDate(Me.Text).ToString(Format)
					End If

				' Any other DataType, including Nothing, runs the VB Strings.Format function on
				' the text as a string.
				Case Else
					'上記以外の予期せぬ書式が来た場合
					Me.Text = Strings.Format(Me.Text, Format)

			End Select

		Catch ex As Exception
			' Any conversion error is shown with Err.Description, and the text keeps whatever
			' value it had when the error occurred.
			MsgBox("TextBoxFormatErr(Leave)" & Err.Description)
			Exit Sub
		End Try

	End Sub

End Class
''' <summary>
''' PictureBox that can show its Text, optionally split into fixed-width lines, and draw a coloured
''' frame.
''' </summary>
Public Class CS_PICTUREBOX
	Inherits PictureBox

	Private Const WM_PAINT As Integer = &HF

	Public Property CustomMultiDigit() As Integer
		Get
			Return mCustomMultiDigit
		End Get

		Set
			If mCustomMultiDigit <> Value Then
				mCustomMultiDigit = Value
				Me.Refresh()
			End If
		End Set
	End Property
	Dim mCustomMultiDigit As Integer = 0

	Public Property CustomMultiLines() As Integer
		Get
			Return mCustomMultiLines
		End Get

		Set
			If mCustomMultiLines <> Value Then
				mCustomMultiLines = Value
				Me.Refresh()
			End If
		End Set
	End Property
	Dim mCustomMultiLines As Integer = 0


	Public Property CustomBorderColor() As Color
		Get
			Return mCustomBorderColor
		End Get
		Set
			If mCustomBorderColor <> value Then
				mCustomBorderColor = Value
				Me.Refresh()
			End If
		End Set
	End Property
	''' <summary>
	''' Transparent is the "no frame" value: WndProc draws a frame only for any other colour.
	''' </summary>
	Dim mCustomBorderColor As Color = Color.Transparent

	Public Property CustomBorderWidth() As Integer
		Get
			Return mCustomBorderWidth
		End Get
		Set
			If mCustomBorderWidth <> Value Then
				mCustomBorderWidth = Value
				Me.Refresh()
			End If
		End Set
	End Property
	Dim mCustomBorderWidth As Integer = 1

	''' <summary>
	''' The frame is drawn after the base paint, so it lies over whatever OnPaint drew; its pen
	''' width is CustomBorderWidth pixels.
	''' </summary>
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		MyBase.WndProc(m)

		If m.Msg = WM_PAINT Then
			Using g As Graphics = Me.CreateGraphics()

				If mCustomBorderColor <> System.Drawing.Color.Transparent Then
					Dim myPen As System.Drawing.Pen = New System.Drawing.Pen(mCustomBorderColor, mCustomBorderWidth)
					g.DrawRectangle(myPen, 0, 0, Me.Width - 1, Me.Height - 1)
					myPen.Dispose()
				Else

				End If

			End Using

		End If

	End Sub

	''' <summary>
	''' UserPaint is set only while the control is disabled and cleared when it is enabled;
	''' Invalidate repaints under the new style.
	''' </summary>
	Protected Overrides Sub OnEnabledChanged(e As EventArgs)
		MyBase.OnEnabledChanged(e)

		If Me.Enabled Then
			Me.SetStyle(ControlStyles.UserPaint, False)
		Else
			Me.SetStyle(ControlStyles.UserPaint, True)
		End If

		Me.Invalidate()

	End Sub

	''' <summary>
	''' Paints the whole control: the background in BackColor, then Text in ForeColor with
	''' anti-aliasing, starting at x=-1, y=1.
	''' </summary>
	Protected Overrides Sub OnPaint(e As PaintEventArgs)

		Dim tmpstring As String = Me.Text
		Dim tmpLineY As Integer = 1
		Dim sb As SolidBrush = New SolidBrush(Me.BackColor)

		e.Graphics.FillRectangle(sb, 0, 0, Me.Width, Me.Height)
		sb.Dispose()
		sb = New SolidBrush(Me.ForeColor)

		' With more than one line, each pass draws PF_STRINGLEFT(rest, CustomMultiDigit) and then
		' removes from the remaining text as many characters as that chunk has after Trim, so the
		' next line continues from that point.
		If mCustomMultiLines > 1 Then
			Dim i As Integer
			For i = 1 To mCustomMultiLines
				e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
				e.Graphics.DrawString(PF_STRINGLEFT(tmpstring, mCustomMultiDigit), Me.Font, sb, -1, tmpLineY)
				tmpstring = Microsoft.VisualBasic.Mid(tmpstring, Microsoft.VisualBasic.Len(Trim(PF_STRINGLEFT(tmpstring, mCustomMultiDigit))) + 1)

				tmpLineY = tmpLineY + (Me.Height / mCustomMultiLines)
			Next i
		Else
			e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
			e.Graphics.DrawString(Text, Font, sb, -1, 1)
		End If

		sb.Dispose()
	End Sub

End Class
''' <summary>
''' DoubleBuffered paints through an off-screen buffer, which reduces flicker on redraw.
''' </summary>
Public Class CS_MAINPANEL
	Inherits Panel
	Public Sub New()
		Me.DoubleBuffered = True
	End Sub
End Class
''' <summary>
''' TabControlのタブページの表示、非表示機能を実現するためのクラス
''' </summary>
Public Class TabPageManager
	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="crl">操作の対象のコントロール（TabControl)</param>
	Public Sub New(crl As TabControl)
		_tabControl = crl
		' The page list is captured once here, with every page visible; indexes passed to
		' ChangeTabPageVisible are positions in this list, not positions among the tabs currently
		' shown.
		ReDim _tabPageInfos(_tabControl.TabPages.Count - 1)
		For i As Integer = 0 To _tabControl.TabPages.Count - 1
			_tabPageInfos(i) = New TabPageInfo(_tabControl.TabPages(i), True)
		Next
	End Sub

	''' <summary>
	''' タブページの表示、非表示を切り替える
	''' </summary>
	''' <param name="index">対象のタブ index（表示順）</param>
	''' <param name="v">true : 表示する false : 表示しない</param>
	Public Sub ChangeTabPageVisible(index As Integer, v As Boolean)
		' When visibility is unchanged, the method returns early and skips the rebuild.
		If _tabPageInfos(index).Visible = v Then
			Return
		End If

		_tabPageInfos(index).Visible = v
		_tabControl.SuspendLayout()
		' TabControl has no per-page visibility, so all pages are removed and the visible ones are
		' re-added in their original order; a page hidden at index 1 and shown again returns
		' between pages 0 and 2. Pages added to the control after construction are not in the
		' list, so this Clear drops them.
		_tabControl.TabPages.Clear()
		For i As Integer = 0 To _tabPageInfos.Length - 1
			If _tabPageInfos(i).Visible Then
				_tabControl.TabPages.Add(_tabPageInfos(i).TabPage)
			End If
		Next
		_tabControl.ResumeLayout()
	End Sub

	Private _tabPageInfos As TabPageInfo() = Nothing
	Private _tabControl As TabControl = Nothing

	''' <summary>
	''' TabPageInfo tabpageに対して控えておきたい情報を保持するためのクラス
	''' </summary>
	Private Class TabPageInfo
		Public Sub New(page As TabPage, v As Boolean)
			Me.TabPage = page
			Me.Visible = v
		End Sub
		Public TabPage As TabPage
		Public Visible As Boolean

	End Class

End Class

''' <summary>
''' Panel that paints its own background, frame and CustomText in millimetre page units, using the
''' same line-splitting rule as CS_PICTUREBOX.
''' </summary>
Public Class CS_PANEL
	Inherits Panel

	Private Const WM_PAINT As Integer = &HF

	Public Property CustomType() As String
		Get
			Return mCustomType
		End Get
		Set
			If mCustomType <> Value Then
				mCustomType = Value
				Me.Refresh()
			End If
		End Set
	End Property
	Dim mCustomType As String = "0"

	Public Property CustomText() As String
		Get
			Return mCustomText
		End Get
		Set
			If mCustomText <> Value Then
				mCustomText = Value
				Me.Refresh()
			End If
		End Set
	End Property
	Dim mCustomText As String = ""

	Public Property CustomMultiDigit() As Integer
		Get
			Return mCustomMultiDigit
		End Get

		Set
			If mCustomMultiDigit <> Value Then
				mCustomMultiDigit = Value
				Me.Refresh()
			End If
		End Set
	End Property
	Dim mCustomMultiDigit As Integer = 0

	Public Property CustomMultiLines() As Integer
		Get
			Return mCustomMultiLines
		End Get

		Set
			If mCustomMultiLines <> Value Then
				mCustomMultiLines = Value
				Me.Refresh()
			End If
		End Set
	End Property
	Dim mCustomMultiLines As Integer = 0


	<Description("PANELの枠線の色を指定します。")>
	Public Property CustomBorderColor() As Color
		Get
			Return mCustomBorderColor
		End Get
		Set
			If mCustomBorderColor <> value Then
				mCustomBorderColor = Value
				Me.Refresh()
			End If
		End Set
	End Property
	''' <summary>
	''' Unlike CS_PICTUREBOX, the default is SystemColors.Control, so a frame is drawn unless the
	''' colour is set to Transparent.
	''' </summary>
	Dim mCustomBorderColor As Color = SystemColors.Control

	<Description("PANELの枠線の幅を指定します。")>
	Public Property CustomBorderWidth() As Single
		Get
			Return _customborderWidth
		End Get
		Set
			If _customborderWidth <> Value Then
				_customborderWidth = Value

				Me.Refresh()
			End If
		End Set
	End Property
	''' <summary>
	''' Measured in millimetres, because painting sets PageUnit to Millimeter before creating the
	''' pen.
	''' </summary>
	Private _customborderWidth As Single = 0.2F


	Public Sub New()
		Me.DoubleBuffered = True
	End Sub

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		MyBase.WndProc(m)

		If m.Msg = WM_PAINT Then

			Using g As Graphics = Me.CreateGraphics()

				' From here on, every coordinate is in mm. FillRectangle receives the pixel Width
				' and Height as mm values, which covers more than the control and so fills it
				' completely, while the frame converts pixels with PD_PIXELSMM_X and
				' PD_PIXELSMM_Y.
				g.PageUnit = GraphicsUnit.Millimeter

				Dim tmpstring As String = CustomText
				Dim tmpLineY As Single = 0.5

				Dim sb As SolidBrush = New SolidBrush(Me.BackColor)

				g.FillRectangle(sb, 0, 0, Me.Width, Me.Height)

				If mCustomBorderColor <> System.Drawing.Color.Transparent Then
					Dim myPen As System.Drawing.Pen = New System.Drawing.Pen(mCustomBorderColor, _CustomborderWidth)
					' The 0.2 mm subtraction pulls the right and bottom edges in, as the -1 pixel
					' does in the other controls.
					g.DrawRectangle(myPen, 0, 0, Me.Width * PD_PIXELSMM_X - 0.2F, Me.Height * PD_PIXELSMM_Y - 0.2F)
					myPen.Dispose()
				Else

				End If

				sb.Dispose()
				sb = New SolidBrush(Me.ForeColor)
				g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

				' Lines are split as in CS_PICTUREBOX, but positions stay in mm as Single: the
				' first line is at 0.5, and each later line moves down by the control height in mm
				' divided by CustomMultiLines.
				If mCustomMultiLines > 1 Then
					Dim i As Integer
					For i = 1 To mCustomMultiLines
						g.DrawString(PF_STRINGLEFT(tmpstring, mCustomMultiDigit), Me.Font, sb, 0, tmpLineY)
						tmpstring = Microsoft.VisualBasic.Mid(tmpstring, Microsoft.VisualBasic.Len(Trim(PF_STRINGLEFT(tmpstring, mCustomMultiDigit))) + 1)

						tmpLineY = tmpLineY + (Me.Height * PD_PIXELSMM_Y) / mCustomMultiLines
					Next i
				Else
					g.DrawString(tmpstring, Me.Font, sb, 0, 0.5F)
				End If

				sb.Dispose()
			End Using

		End If
	End Sub

End Class
