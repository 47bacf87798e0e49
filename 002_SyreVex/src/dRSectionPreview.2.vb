Partial Public Class dRSectionPreview

    ''' <summary>
    ''' The page's Graphics as the print handlers use it. Mono's DrawString (libgdiplus) takes the point or rectangle of
    ''' a text in device units whatever the PageUnit, but follows the transforms: a text is drawn at the origin of a
    ''' translation to its point, or to the point of its rectangle that its alignment names (not wrapped there).
    ''' </summary>
    Private Class S_PAGEGRAPHICS
        Private ReadOnly G As Graphics

        Public Sub New(ByVal g As Graphics)
            Me.G = g
        End Sub

        Public WriteOnly Property PageUnit As GraphicsUnit
            Set(value As GraphicsUnit)
                G.PageUnit = value
            End Set
        End Property

        Public Sub DrawString(ByVal s As String, ByVal font As Font, ByVal brush As Brush, ByVal x As Single, ByVal y As Single, Optional ByVal format As StringFormat = Nothing)
            G.TranslateTransform(x, y)
            G.DrawString(s, font, brush, 0, 0, format)
            G.TranslateTransform(-x, -y)
        End Sub

        Public Sub DrawString(ByVal s As String, ByVal font As Font, ByVal brush As Brush, ByVal rect As RectangleF, ByVal format As StringFormat)
            DrawString(s, font, brush, rect.X + rect.Width * format.Alignment / 2, rect.Y + rect.Height * format.LineAlignment / 2, format)
        End Sub

        Public Sub DrawLine(ByVal pen As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            G.DrawLine(pen, x1, y1, x2, y2)
        End Sub

        Public Sub DrawRectangle(ByVal pen As Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            G.DrawRectangle(pen, x, y, width, height)
        End Sub

        Public Sub FillRectangle(ByVal brush As Brush, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            G.FillRectangle(brush, x, y, width, height)
        End Sub

        Public Sub DrawImage(ByVal image As Image, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            G.DrawImage(image, x, y, width, height)
        End Sub

        Public Sub TranslateTransform(ByVal dx As Single, ByVal dy As Single)
            G.TranslateTransform(dx, dy)
        End Sub

        Public Sub RotateTransform(ByVal angle As Single)
            G.RotateTransform(angle)
        End Sub

        Public Sub ScaleTransform(ByVal sx As Single, ByVal sy As Single)
            G.ScaleTransform(sx, sy)
        End Sub

        Public Sub ResetTransform()
            G.ResetTransform()
        End Sub
    End Class

End Class
