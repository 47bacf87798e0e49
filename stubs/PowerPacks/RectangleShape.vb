' Stands in for RectangleShape of the VB PowerPacks shapes (Microsoft.VisualBasic.PowerPacks): a
' rectangle drawn by its ShapeContainer with its fill, background image and border.
Namespace Microsoft.VisualBasic.PowerPacks

    Public Class RectangleShape
        Inherits Shape

        Private _bounds As Rectangle
        Private _backColor As Color = SystemColors.Control
        Private _backStyle As BackStyle = BackStyle.Transparent
        Private _fillStyle As FillStyle = FillStyle.Transparent
        Private _image As Image
        Private _layout As ImageLayout = ImageLayout.None

        Public Property Left As Integer
            Get
                Return _bounds.X
            End Get
            Set(value As Integer)
                _bounds.X = value
                Changed()
            End Set
        End Property

        Public Property Top As Integer
            Get
                Return _bounds.Y
            End Get
            Set(value As Integer)
                _bounds.Y = value
                Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _bounds.Width
            End Get
            Set(value As Integer)
                _bounds.Width = value
                Changed()
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return _bounds.Height
            End Get
            Set(value As Integer)
                _bounds.Height = value
                Changed()
            End Set
        End Property

        Public Property Location As Point
            Get
                Return _bounds.Location
            End Get
            Set(value As Point)
                _bounds.Location = value
                Changed()
            End Set
        End Property

        Public Property Size As Size
            Get
                Return _bounds.Size
            End Get
            Set(value As Size)
                _bounds.Size = value
                Changed()
            End Set
        End Property

        Public ReadOnly Property Right As Integer
            Get
                Return _bounds.Right
            End Get
        End Property

        Public ReadOnly Property Bottom As Integer
            Get
                Return _bounds.Bottom
            End Get
        End Property

        ''' <summary>The fill colour, used when BackStyle is Opaque or FillStyle is Solid.</summary>
        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                Changed()
            End Set
        End Property

        Public Property BackStyle As BackStyle
            Get
                Return _backStyle
            End Get
            Set(value As BackStyle)
                _backStyle = value
                Changed()
            End Set
        End Property

        Public Property FillStyle As FillStyle
            Get
                Return _fillStyle
            End Get
            Set(value As FillStyle)
                _fillStyle = value
                Changed()
            End Set
        End Property

        Public Property BackgroundImage As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                Changed()
            End Set
        End Property

        ''' <summary>Center centres the image in the rectangle; any other layout puts it at the top left.</summary>
        Public Property BackgroundImageLayout As ImageLayout
            Get
                Return _layout
            End Get
            Set(value As ImageLayout)
                _layout = value
                Changed()
            End Set
        End Property

        Friend Overrides ReadOnly Property Area As Rectangle
            Get
                Return _bounds
            End Get
        End Property

        ''' <summary>Keeps the distance to the right or bottom edge of the container for those anchors.</summary>
        Friend Overrides Sub ParentResized(dw As Integer, dh As Integer)
            If (Anchor And AnchorStyles.Right) <> 0 Then
                If (Anchor And AnchorStyles.Left) <> 0 Then _bounds.Width += dw Else _bounds.X += dw
            End If
            If (Anchor And AnchorStyles.Bottom) <> 0 Then
                If (Anchor And AnchorStyles.Top) <> 0 Then _bounds.Height += dh Else _bounds.Y += dh
            End If
        End Sub

        Friend Overrides Sub Draw(g As Graphics)
            ' BackStyle Opaque and FillStyle Solid both fill with BackColor here, whereas the
            ' PowerPacks shape fills a Solid FillStyle with its FillColor.
            If _backStyle = BackStyle.Opaque OrElse _fillStyle = FillStyle.Solid Then
                Using b As New SolidBrush(_backColor)
                    g.FillRectangle(b, _bounds)
                End Using
            End If
            If _image IsNot Nothing Then
                Dim p = _bounds.Location
                ' Stretch, Zoom and Tile are not applied, and the image is drawn at its own size,
                ' unlike the PowerPacks shape, which scales or repeats it for those layouts.
                If _layout = ImageLayout.Center Then p.Offset((_bounds.Width - _image.Width) \ 2, (_bounds.Height - _image.Height) \ 2)
                Dim clip = g.Clip
                g.SetClip(_bounds)
                g.DrawImage(_image, p.X, p.Y, _image.Width, _image.Height)
                g.Clip = clip
            End If
            ' A width of 0 draws the thinnest line, as a pen of width 0 does.
            If BorderColor.A > 0 Then
                Using pen As New Pen(BorderColor, BorderWidth)
                    pen.DashStyle = BorderStyle
                    g.DrawRectangle(pen, _bounds.X, _bounds.Y, _bounds.Width - 1, _bounds.Height - 1)
                End Using
            End If
            If HasFocus() AndAlso SelectionColor.A > 0 Then
                Using pen As New Pen(SelectionColor)
                    pen.DashStyle = Drawing2D.DashStyle.Dot
                    g.DrawRectangle(pen, Rectangle.Inflate(_bounds, 1, 1))
                End Using
            End If
        End Sub

    End Class

End Namespace
