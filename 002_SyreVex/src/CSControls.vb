''' <summary>
''' The program's DataGridView. The screens build its columns and layout themselves
''' (PS_FORM_GRIDSET, PS_GRIDLOAD), so it adds nothing to the base grid.
''' </summary>
Public Class CS_DATAGRIDVIEW
	Inherits DataGridView

	' Mono leaves the ValueType of a bound column empty; .NET gives it the type of the field it is bound to.
	Protected Overrides Sub OnDataBindingComplete(e As DataGridViewBindingCompleteEventArgs)
		Dim tbl As DataTable = TryCast(DataSource, DataTable)
		If tbl IsNot Nothing Then
			For Each col As DataGridViewColumn In Columns
				If col.ValueType Is Nothing AndAlso tbl.Columns.Contains(col.DataPropertyName) Then col.ValueType = tbl.Columns(col.DataPropertyName).DataType
			Next
		End If
		MyBase.OnDataBindingComplete(e)
	End Sub
End Class

''' <summary>
''' Label with an optional border drawn over it after every WM_PAINT, as CS_PICTUREBOX does, and
''' text split into CustomMultiLines lines of CustomMultiDigit bytes when more than one line is set.
''' </summary>
Public Class CS_LABEL
	Inherits Label

	Private Const WM_PAINT As Integer = &HF

	''' <summary>
	''' Transparent, the default, means no border is drawn.
	''' </summary>
	Public Property CustomBorderColor() As Color
		Get
			Return mCustomBorderColor
		End Get
		Set
			mCustomBorderColor = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomBorderColor As Color = Color.Transparent

	Public Property CustomBorderWidth() As Integer
		Get
			Return mCustomBorderWidth
		End Get
		Set
			mCustomBorderWidth = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomBorderWidth As Integer = 1

	Public Property CustomMultiDigit() As Integer
		Get
			Return mCustomMultiDigit
		End Get
		Set
			mCustomMultiDigit = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomMultiDigit As Integer = 0

	Public Property CustomMultiLines() As Integer
		Get
			Return mCustomMultiLines
		End Get
		Set
			mCustomMultiLines = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomMultiLines As Integer = 0

	Protected Overrides Sub OnPaint(e As PaintEventArgs)
		If mCustomMultiLines < 2 Then
			MyBase.OnPaint(e)
			Exit Sub
		End If
		' Same line split as CS_PICTUREBOX: each line takes PF_STRINGLEFT of the remaining text.
		Dim tmpstring As String = Me.Text
		Dim tmpLineY As Integer = 1
		Using sb As New SolidBrush(Me.ForeColor)
			For i As Integer = 1 To mCustomMultiLines
				e.Graphics.DrawString(PF_STRINGLEFT(tmpstring, mCustomMultiDigit), Me.Font, sb, -1, tmpLineY)
				tmpstring = Microsoft.VisualBasic.Mid(tmpstring, Microsoft.VisualBasic.Len(Trim(PF_STRINGLEFT(tmpstring, mCustomMultiDigit))) + 1)
				tmpLineY = tmpLineY + (Me.Height \ mCustomMultiLines)
			Next i
		End Using
	End Sub

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		MyBase.WndProc(m)
		If m.Msg = WM_PAINT Then PS_DRAWBORDER(Me, mCustomBorderColor, mCustomBorderWidth)
	End Sub

	''' <summary>
	''' Draws a control's border rectangle inside its client area, unless the colour is Transparent.
	''' </summary>
	Friend Shared Sub PS_DRAWBORDER(ByVal ctl As Control, ByVal borderColor As Color, ByVal borderWidth As Integer)
		If borderColor = Color.Transparent Then Exit Sub
		Using g As Graphics = ctl.CreateGraphics(), myPen As New Pen(borderColor, borderWidth)
			g.DrawRectangle(myPen, 0, 0, ctl.Width - 1, ctl.Height - 1)
		End Using
	End Sub

End Class

''' <summary>
''' ComboBox with an optional border drawn over it after every WM_PAINT, as CS_LABEL does.
''' </summary>
Public Class CS_COMBOBOX
	Inherits ComboBox

	Private Const WM_PAINT As Integer = &HF

	''' <summary>
	''' Transparent, the default, means no border is drawn.
	''' </summary>
	Public Property CustomBorderColor() As Color
		Get
			Return mCustomBorderColor
		End Get
		Set
			mCustomBorderColor = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomBorderColor As Color = Color.Transparent

	Public Property CustomBorderWidth() As Integer
		Get
			Return mCustomBorderWidth
		End Get
		Set
			mCustomBorderWidth = Value
			Me.Refresh()
		End Set
	End Property
	Dim mCustomBorderWidth As Integer = 1

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		MyBase.WndProc(m)
		If m.Msg = WM_PAINT Then CS_LABEL.PS_DRAWBORDER(Me, mCustomBorderColor, mCustomBorderWidth)
	End Sub

End Class
