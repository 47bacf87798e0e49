' Stands in for Shape of the VB PowerPacks shapes (Microsoft.VisualBasic.PowerPacks): the base of
' RectangleShape and LineShape. A shape has no window of its own. Its ShapeContainer paints it and
' raises its mouse and key events.
Namespace Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Implements IDisposable

        Private _parent As ShapeContainer
        Private _visible As Boolean = True
        Private _borderColor As Color = Color.Black
        Private _borderStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        Private _borderWidth As Integer = 1

        Public Property Name As String = ""
        Public Property Tag As Object
        ''' <summary>A disabled shape is still drawn but takes no mouse or key events.</summary>
        Public Property Enabled As Boolean = True
        ''' <summary>Colour of the dotted frame drawn round the shape while it has the focus.</summary>
        Public Property SelectionColor As Color = SystemColors.Highlight
        Public Property Anchor As AnchorStyles = AnchorStyles.Top Or AnchorStyles.Left

        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event PreviewKeyDown As PreviewKeyDownEventHandler
        Public Event KeyUp As KeyEventHandler

        ''' <summary>Setting the container moves the shape into its Shapes, at the back.</summary>
        Public Property Parent As ShapeContainer
            Get
                Return _parent
            End Get
            Set(value As ShapeContainer)
                If value Is _parent Then Return
                If _parent IsNot Nothing Then _parent.Shapes.Remove(Me)
                If value IsNot Nothing Then value.Shapes.Add(Me)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value
                Changed()
            End Set
        End Property

        Public Property BorderStyle As Drawing2D.DashStyle
            Get
                Return _borderStyle
            End Get
            Set(value As Drawing2D.DashStyle)
                _borderStyle = value
                Changed()
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return _borderWidth
            End Get
            Set(value As Integer)
                _borderWidth = value
                Changed()
            End Set
        End Property

        ''' <summary>Index 0 of Shapes is the front, as in a control collection.</summary>
        Public Sub BringToFront()
            Dim c = _parent
            If c Is Nothing Then Return
            c.Shapes.Remove(Me)
            c.Shapes.Insert(0, Me)
        End Sub

        Public Sub SendToBack()
            Dim c = _parent
            If c Is Nothing Then Return
            c.Shapes.Remove(Me)
            c.Shapes.Add(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Parent = Nothing
        End Sub

        ''' <summary>The box the shape covers, in container coordinates.</summary>
        Friend MustOverride ReadOnly Property Area As Rectangle
        Friend MustOverride Sub Draw(g As Graphics)

        ''' <summary>The area with room for the border pen and the focus frame.</summary>
        Friend Function Outline() As Rectangle
            Return Rectangle.Inflate(Area, _borderWidth \ 2 + 2, _borderWidth \ 2 + 2)
        End Function

        Friend Overridable Sub ParentResized(dw As Integer, dh As Integer)
        End Sub

        Friend Sub SetParent(value As ShapeContainer)
            _parent = value
        End Sub

        Friend Function HasFocus() As Boolean
            Return _parent IsNot Nothing AndAlso _parent.Focused AndAlso _parent.FocusedShape Is Me
        End Function

        Protected Sub Changed()
            If _parent IsNot Nothing Then _parent.ShapesChanged()
        End Sub

        Friend Sub OnMouseDown(e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub

        Friend Sub OnMouseUp(e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub

        Friend Sub OnPreviewKeyDown(e As PreviewKeyDownEventArgs)
            RaiseEvent PreviewKeyDown(Me, e)
        End Sub

        Friend Sub OnKeyUp(e As KeyEventArgs)
            RaiseEvent KeyUp(Me, e)
        End Sub

    End Class

End Namespace
