''' <summary>
''' A Graphics that draws in millimetres: the print handlers' page, the designers' rulers and paper. Mono's DrawString
''' (libgdiplus) takes the point or rectangle of a text in device units whatever the PageUnit, but follows the
''' transforms: a text is drawn at the origin of a translation to its point, or to the point of its rectangle that its
''' alignment names (not wrapped there). It also takes an image's pixels as page units (a new Bitmap has no
''' resolution): an image given without a size is drawn at its size on the screen. A Graphics given where one of these
''' is declared is wrapped in one, and one of these given where a Graphics is declared hands on its Graphics.
''' </summary>
Friend Class S_PAGEGRAPHICS
    Private ReadOnly G As Graphics

    Public Sub New(ByVal g As Graphics)
        Me.G = g
    End Sub

    Public Shared Widening Operator CType(ByVal g As Graphics) As S_PAGEGRAPHICS
        Return New S_PAGEGRAPHICS(g)
    End Operator

    Public Shared Widening Operator CType(ByVal p As S_PAGEGRAPHICS) As Graphics
        Return p.G
    End Operator

    Public WriteOnly Property TextRenderingHint As Drawing.Text.TextRenderingHint
        Set(value As Drawing.Text.TextRenderingHint)
            G.TextRenderingHint = value
        End Set
    End Property

    Public Sub Dispose()
        G.Dispose()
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

    Public Sub DrawImage(ByVal image As Image, ByVal x As Single, ByVal y As Single)
        G.DrawImage(image, x, y, image.Width * PD_PIXELSMM_X, image.Height * PD_PIXELSMM_Y)
    End Sub

    Public Function MeasureString(ByVal s As String, ByVal font As Font, ByVal width As Integer, ByVal format As StringFormat) As SizeF
        Return G.MeasureString(s, font, width, format)
    End Function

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
