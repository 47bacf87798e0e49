' Stands in for LineShape of the VB PowerPacks shapes (Microsoft.VisualBasic.PowerPacks): a line from
' (X1, Y1) to (X2, Y2), drawn by its ShapeContainer with the border pen.
Namespace Microsoft.VisualBasic.PowerPacks

    Public Class LineShape
        Inherits Shape

        Private _x1, _y1, _x2, _y2 As Integer

        Public Property X1 As Integer
            Get
                Return _x1
            End Get
            Set(value As Integer)
                _x1 = value
                Changed()
            End Set
        End Property

        Public Property Y1 As Integer
            Get
                Return _y1
            End Get
            Set(value As Integer)
                _y1 = value
                Changed()
            End Set
        End Property

        Public Property X2 As Integer
            Get
                Return _x2
            End Get
            Set(value As Integer)
                _x2 = value
                Changed()
            End Set
        End Property

        Public Property Y2 As Integer
            Get
                Return _y2
            End Get
            Set(value As Integer)
                _y2 = value
                Changed()
            End Set
        End Property

        Friend Overrides ReadOnly Property Area As Rectangle
            Get
                Return Rectangle.FromLTRB(Math.Min(_x1, _x2), Math.Min(_y1, _y2), Math.Max(_x1, _x2), Math.Max(_y1, _y2))
            End Get
        End Property

        Friend Overrides Sub Draw(g As Graphics)
            ' A width of 0 draws the thinnest line, as a pen of width 0 does.
            If BorderColor.A = 0 Then Return
            Using pen As New Pen(BorderColor, BorderWidth)
                pen.DashStyle = BorderStyle
                g.DrawLine(pen, _x1, _y1, _x2, _y2)
            End Using
        End Sub

    End Class

End Namespace
