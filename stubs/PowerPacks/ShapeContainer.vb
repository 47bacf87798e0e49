' Stands in for ShapeContainer of the VB PowerPacks shapes (Microsoft.VisualBasic.PowerPacks): the
' control that holds Shapes, paints them and hands its mouse and key events to the shape under the
' pointer or with the focus.
Namespace Microsoft.VisualBasic.PowerPacks

    ''' <summary>
    ''' Shape coordinates are the parent's client coordinates. The control itself only spans its
    ''' visible shapes, so it hides nothing else of the parent (an MDI form's child windows, for
    ''' one), and the mouse away from any shape goes on to the parent.
    ''' </summary>
    Public Class ShapeContainer
        Inherits Control

        Private _focused As Shape
        Private _pressed As Shape
        Private _host As Control
        Private _hostSize As Size

        ''' <summary>Index 0 is the front: it is painted last and hit first.</summary>
        Public ReadOnly Property Shapes As ShapeCollection

        Public Sub New()
            Shapes = New ShapeCollection(Me)
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or
                     ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            BackColor = Color.Transparent
        End Sub

        Friend ReadOnly Property FocusedShape As Shape
            Get
                Return _focused
            End Get
        End Property

        Friend Sub ShapesChanged()
            Dim r = Rectangle.Empty
            For Each s In Shapes
                If s.Visible Then r = If(r.IsEmpty, s.Outline(), Rectangle.Union(r, s.Outline()))
            Next
            Bounds = r
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.TranslateTransform(-Left, -Top)
            For i = Shapes.Count - 1 To 0 Step -1
                If Shapes(i).Visible Then Shapes(i).Draw(e.Graphics)
            Next
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If _host IsNot Nothing Then RemoveHandler _host.Resize, AddressOf HostResized
            _host = Parent
            If _host Is Nothing Then Return
            _hostSize = _host.ClientSize
            AddHandler _host.Resize, AddressOf HostResized
        End Sub

        Private Sub HostResized(sender As Object, e As EventArgs)
            Dim sz = _host.ClientSize
            ' A minimised window reports an empty size, which is not kept.
            If sz.Width = 0 OrElse sz.Height = 0 Then Return
            For Each s In Shapes
                s.ParentResized(sz.Width - _hostSize.Width, sz.Height - _hostSize.Height)
            Next
            _hostSize = sz
            ShapesChanged()
        End Sub

        Private Function ShapeAt(p As Point) As Shape
            For Each s In Shapes
                If s.Visible AndAlso s.Enabled AndAlso s.Outline().Contains(p) Then Return s
            Next
            Return Nothing
        End Function

        ''' <summary>The mouse in the parent's client coordinates.</summary>
        Private Function OnHost(e As MouseEventArgs) As MouseEventArgs
            Return New MouseEventArgs(e.Button, e.Clicks, e.X + Left, e.Y + Top, e.Delta)
        End Function

        ''' <summary>The shape's events get the pointer position relative to the shape's top left.</summary>
        Private Shared Function ForShape(s As Shape, e As MouseEventArgs) As MouseEventArgs
            Return New MouseEventArgs(e.Button, e.Clicks, e.X - s.Area.X, e.Y - s.Area.Y, e.Delta)
        End Function

        ''' <summary>The parent gets the mouse where no enabled shape takes it.</summary>
        Private Sub PassOn(name As String, e As MouseEventArgs)
            If _host Is Nothing Then Return
            Dim m = GetType(Control).GetMethod(name, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
            m.Invoke(_host, {e})
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            e = OnHost(e)
            _pressed = ShapeAt(e.Location)
            If _pressed Is Nothing Then
                PassOn("OnMouseDown", e)
                Return
            End If
            _focused = _pressed
            Focus()
            Invalidate()
            _pressed.OnMouseDown(ForShape(_pressed, e))
        End Sub

        ''' <summary>While a button is held on a shape, the parent gets no moves; held elsewhere, it gets them all.</summary>
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            e = OnHost(e)
            If _pressed Is Nothing AndAlso (e.Button <> MouseButtons.None OrElse ShapeAt(e.Location) Is Nothing) Then PassOn("OnMouseMove", e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            e = OnHost(e)
            ' The release goes where the press went.
            Dim s = _pressed
            _pressed = Nothing
            If s Is Nothing Then PassOn("OnMouseUp", e) Else s.OnMouseUp(ForShape(s, e))
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        ''' <summary>Arrow keys go to the focused shape instead of moving the focus.</summary>
        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnPreviewKeyDown(e As PreviewKeyDownEventArgs)
            MyBase.OnPreviewKeyDown(e)
            If _focused IsNot Nothing AndAlso _focused.Parent Is Me Then _focused.OnPreviewKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            If _focused IsNot Nothing AndAlso _focused.Parent Is Me Then _focused.OnKeyUp(e)
        End Sub

    End Class

End Namespace
