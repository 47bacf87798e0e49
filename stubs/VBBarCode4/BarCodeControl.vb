' Stands in for the AdvanceSoftware VBBarCode4 control: the barcode control. GetBarCodeImage draws real
' bars into a Bitmap (libgdiplus records no EMF, so every format asked for gives a Bitmap). ZXing.Net
' encodes the symbologies; the Japan Post customer barcode is drawn here from the code string.
' Sizes (BarWidth, BarHeight, Element, Quiet, CharSize, CharGap) are dots at DpiX / DpiY, as every
' caller converts them; BarWidth and BarHeight are the size of the image as drawn, after Rotate.
Imports System.Drawing.Imaging
Imports ZXing

Namespace AdvanceSoftware.VBBarCode4

    Public Class BarCodeControl
        Inherits Control

        Public Property _Unit As Unit
        Public Property DpiX As Single = 96
        Public Property DpiY As Single = 96
        Public Property Quiet As Single
        Public Property Value As String = ""
        Public Property _Type As BarCodeType
        Public Property Rotate As Rotate
        Public Property CheckCharMode As Boolean
        Public Property ShowMessage As Boolean
        Public Property FlatHeight As Boolean
        Public Property Codeset As Codeset
        Public Property ShowBearer As Boolean
        Public Property CheckPattern As CheckPattern
        ' ZXing.Net encodes model 2 only.
        Public Property QRModel As QRModel
        Public Property QRLevel As QRLevel
        Public Property QRVersion As QRVersion
        Public Property QRMask As QRMask
        Public Property Element As Single = 1
        ' Kept but not applied: the bar widths come from ZXing.Net.
        Public Property BlackRatio As Integer
        Public Property BarRatio As Single
        Public Property CharGap As Single
        Public Property CharSize As Single
        Public Property StartChar As Char = "A"c
        Public Property StopChar As Char = "A"c
        ' Customer barcode size in points (8 to 11.5 by the spec; 10 is the standard size).
        Public Property Point As Integer = 10
        Public Property BarHeight As Single
        Public Property BarWidth As Single
        Public Property TextRenderingHint As Drawing.Text.TextRenderingHint

        ' flag (FSFormat.PrintPage and PS_DOTCKBARCODE pass True) changes nothing here.
        Public Function GetBarCodeImage(ByVal format As ImageFormat, Optional ByVal flag As Boolean = False) As Image
            Dim turned As Boolean = Rotate = Rotate.Rotate90 OrElse Rotate = Rotate.Rotate270
            Dim bmp As Bitmap
            If _Type = BarCodeType.YUBIN Then
                bmp = DrawCustomer(If(turned, BarHeight, BarWidth), If(turned, BarWidth, BarHeight))
            Else
                bmp = DrawCode(If(turned, BarHeight, BarWidth), If(turned, BarWidth, BarHeight))
            End If
            bmp.RotateFlip(CType(CInt(Rotate), RotateFlipType))
            Return bmp
        End Function

        ' Hands the encoding to ZXing.Net and draws its modules with whole-dot widths, centred in w x h
        ' (0 = natural size from Element). guards: module ranges (from, to) that reach into the text
        ' band; text: (first module, first character, character count) of each 7-module digit group, or
        ' Nothing for the whole value under all the bars.
        Private Function DrawCode(ByVal w As Single, ByVal h As Single) As Bitmap
            Dim v As String = Value, fmt As BarcodeFormat, guards As Integer() = {}, text As Integer() = Nothing
            Dim hints As New Dictionary(Of EncodeHintType, Object) From {{EncodeHintType.MARGIN, 0}, {EncodeHintType.CHARACTER_SET, "Shift_JIS"}, {EncodeHintType.DISABLE_ECI, True}}
            Select Case _Type
                Case BarCodeType.JAN13
                    fmt = BarcodeFormat.EAN_13 : v = UpcEan(v, 13) : guards = {0, 2, 45, 49, 92, 94} : text = {-8, 0, 1, 3, 1, 6, 50, 7, 6}
                Case BarCodeType.JAN8
                    fmt = BarcodeFormat.EAN_8 : v = UpcEan(v, 8) : guards = {0, 2, 31, 35, 64, 66} : text = {3, 0, 4, 36, 4, 4}
                Case BarCodeType.UPCA
                    fmt = BarcodeFormat.UPC_A : v = UpcEan(v, 12) : guards = {0, 9, 45, 49, 85, 94} : text = {-8, 0, 1, 10, 1, 5, 50, 6, 5, 96, 11, 1}
                Case BarCodeType.UPCE
                    fmt = BarcodeFormat.UPC_E : v = UpcEan(v, 8) : guards = {0, 2, 45, 50} : text = {-8, 0, 1, 3, 1, 6, 52, 7, 1}
                Case BarCodeType.ITF, BarCodeType.ITF6, BarCodeType.ITF14, BarCodeType.ITF16
                    fmt = BarcodeFormat.ITF
                    Dim n As Integer = Array.IndexOf({BarCodeType.ITF6, BarCodeType.ITF14, BarCodeType.ITF16}, _Type)
                    If CheckCharMode Then
                        If n >= 0 AndAlso v.Length = {6, 14, 16}(n) Then v = v.Substring(0, v.Length - 1)
                        v &= Mod10W3(v)
                    End If
                    If v.Length Mod 2 = 1 Then v = "0" & v
                Case BarCodeType.CODABAR
                    fmt = BarcodeFormat.CODABAR
                    If "ABCD".IndexOf(Char.ToUpper((v & " ")(0))) < 0 Then v = Char.ToUpper(StartChar) & v & Char.ToUpper(StopChar)
                    If CheckCharMode Then v = v.Insert(v.Length - 1, NW7Check(v))
                Case BarCodeType.CODE39
                    fmt = BarcodeFormat.CODE_39
                    If CheckCharMode Then v &= Mod43(v)
                Case BarCodeType.CODE93
                    fmt = BarcodeFormat.CODE_93
                Case BarCodeType.CODE128, BarCodeType.GS1_128, BarCodeType.GS1_128FIXED
                    fmt = BarcodeFormat.CODE_128
                    If Codeset <> Codeset.NON Then hints(EncodeHintType.FORCE_CODE_SET) = "ABC".Substring(Codeset - 1, 1)
                    If _Type <> BarCodeType.CODE128 Then hints(EncodeHintType.GS1_FORMAT) = True : v = GS1(v)
                Case BarCodeType.QRCODE
                    fmt = BarcodeFormat.QR_CODE
                    hints(EncodeHintType.ERROR_CORRECTION) = {QrCode.Internal.ErrorCorrectionLevel.M, QrCode.Internal.ErrorCorrectionLevel.L, QrCode.Internal.ErrorCorrectionLevel.Q, QrCode.Internal.ErrorCorrectionLevel.H}(QRLevel)
                    If QRVersion <> QRVersion.Auto Then hints(EncodeHintType.QR_VERSION) = CInt(QRVersion)
                    If QRMask <> QRMask.Auto Then hints(EncodeHintType.QR_MASK_PATTERN) = CInt(QRMask) - 1
                Case BarCodeType.PDF417
                    fmt = BarcodeFormat.PDF_417
                Case BarCodeType.DataMatrix
                    fmt = BarcodeFormat.DATA_MATRIX
                Case Else
                    Throw New NotSupportedException(_Type.ToString())
            End Select

            Dim m As Common.BitMatrix = New MultiFormatWriter().encode(v, fmt, 0, 0, hints)
            Dim oneD As Boolean = m.Height = 1
            Dim f As Font = Nothing, th As Integer = 0, bt As Integer = 0, lx As Integer = 0, rx As Integer = 0
            If oneD AndAlso ShowMessage Then
                f = New Font(Font.FontFamily, If(CharSize > 0, CharSize, Font.SizeInPoints * DpiY / 72), Font.Style, GraphicsUnit.Pixel)
                th = f.Height + CInt(CharGap)
                If text Is Nothing Then
                    ' {0, 0, 0} stands for the whole text; GS1 shows the value as given, brackets and all.
                    If hints.ContainsKey(EncodeHintType.GS1_FORMAT) Then v = Value
                    text = {0, 0, 0}
                Else
                    lx = Math.Max(0, -text(0))
                    rx = Math.Max(0, text(text.Length - 3) + 7 * text(text.Length - 1) - m.Width)
                End If
            End If
            Dim units As Integer = m.Width + lx + rx
            Dim mw As Integer = CInt(Math.Max(1, If(w > 0, Math.Floor((w - 2 * Quiet) / units), Math.Round(Element))))
            If ShowBearer AndAlso fmt = BarcodeFormat.ITF Then bt = 2 * mw
            Dim mh As Integer = mw
            If oneD Then
                mh = CInt(Math.Max(1, If(h > 0, h - 2 * Quiet - th - 2 * bt, units * mw \ 2)))
            ElseIf h > 0 Then
                mh = CInt(Math.Max(1, Math.Floor((h - 2 * Quiet) / m.Height)))
            End If
            Dim bmp As New Bitmap(CInt(Math.Max(Math.Ceiling(w), units * mw + 2 * Quiet)), CInt(Math.Max(Math.Ceiling(h), m.Height * mh + th + 2 * bt + 2 * Quiet)))
            Dim ox As Integer = (bmp.Width - units * mw) \ 2 + lx * mw
            Dim oy As Integer = If(oneD, CInt(Quiet) + bt, (bmp.Height - m.Height * mh) \ 2)

            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                For y As Integer = 0 To m.Height - 1
                    For x As Integer = 0 To m.Width - 1
                        If m(x, y) Then
                            Dim ext As Boolean = False
                            For i As Integer = 0 To guards.Length - 1 Step 2
                                ext = ext OrElse (f IsNot Nothing AndAlso Not FlatHeight AndAlso x >= guards(i) AndAlso x <= guards(i + 1))
                            Next
                            g.FillRectangle(Brushes.Black, ox + x * mw, oy + y * mh, mw, mh + If(ext, th \ 2, 0))
                        End If
                    Next
                Next
                If bt > 0 Then
                    g.FillRectangle(Brushes.Black, ox, oy - bt, m.Width * mw, bt)
                    g.FillRectangle(Brushes.Black, ox, oy + mh, m.Width * mw, bt)
                End If
                If f IsNot Nothing Then
                    g.TextRenderingHint = TextRenderingHint
                    Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip}
                    For i As Integer = 0 To text.Length - 1 Step 3
                        Dim span As Integer = If(text(2) = 0, m.Width, 7 * text(i + 2))
                        g.DrawString(If(text(2) = 0, v, v.Substring(text(i + 1), text(i + 2))), f, Brushes.Black, New RectangleF(ox + text(i) * mw, oy + mh + bt + CInt(CharGap), span * mw, f.Height), sf)
                    Next
                    f.Dispose()
                End If
            End Using
            Return bmp
        End Function

        ' EAN/UPC data with its check digit; with CheckCharMode a full-length value gets its check digit
        ' worked out anew. ZXing.Net refuses a wrong one.
        Private Function UpcEan(ByVal v As String, ByVal n As Integer) As String
            If CheckCharMode AndAlso v.Length = n Then v = v.Substring(0, n - 1)
            If v.Length = n - 1 Then v &= Mod10W3(If(n = 8 AndAlso _Type = BarCodeType.UPCE, OneD.UPCEReader.convertUPCEtoUPCA(v), v))
            Return v
        End Function

        ' Modulus 10, weights 3 and 1 from the right (JAN, UPC, ITF).
        Private Shared Function Mod10W3(ByVal v As String) As String
            Dim t As Integer = 0
            For i As Integer = 0 To v.Length - 1
                t += (AscW(v(v.Length - 1 - i)) - 48) * If(i Mod 2 = 0, 3, 1)
            Next
            Return CStr((10 - t Mod 10) Mod 10)
        End Function

        Private Shared Function Mod43(ByVal v As String) As String
            Const SET43 As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%"
            Dim t As Integer = 0
            For Each c As Char In v.ToUpper()
                t += SET43.IndexOf(c)
            Next
            Return SET43(t Mod 43)
        End Function

        ' NW-7 check character of v (start and stop characters included) by CheckPattern: modulus 16
        ' over all characters; the others over the data characters, weighted from the right; AMZ7 / AMZA
        ' are the 7DR / 7DSR remainders by 7.
        Private Function NW7Check(ByVal v As String) As String
            Const SET16 As String = "0123456789-$:/.+ABCD"
            Dim d As String = v.Substring(1, v.Length - 2), t As Integer = 0, k As Integer
            If CheckPattern = CheckPattern.M16 Then
                For Each c As Char In v.ToUpper()
                    t += SET16.IndexOf(c)
                Next
                Return SET16((16 - t Mod 16) Mod 16)
            End If
            For i As Integer = 0 To d.Length - 1
                k = SET16.IndexOf(d(d.Length - 1 - i))
                Select Case CheckPattern
                    Case CheckPattern.M10W2 : t += (k * (2 - i Mod 2)) \ 10 + (k * (2 - i Mod 2)) Mod 10
                    Case CheckPattern.M10W3 : t += k * (3 - 2 * (i Mod 2))
                    Case CheckPattern.M11 : t += k * (2 + i Mod 6)
                    Case CheckPattern.M11W : t += k * (2 + i Mod 8)
                    Case Else : t = (t + k * CInt(10 ^ (i Mod 6))) Mod 7
                End Select
            Next
            Select Case CheckPattern
                Case CheckPattern.M10W2, CheckPattern.M10W3 : Return SET16((10 - t Mod 10) Mod 10)
                Case CheckPattern.M11, CheckPattern.M11W : Return SET16((11 - t Mod 11) Mod 11)
                Case CheckPattern.AMZ7 : Return SET16(t)
                Case Else : Return SET16(7 - t)
            End Select
        End Function

        ' "(01)04912345123459(10)AB" becomes the element string with FNC1 (ZXing's U+00F1) after each
        ' element whose AI does not fix its length; a value without brackets is passed as it is.
        Private Shared Function GS1(ByVal v As String) As String
            If Not v.StartsWith("(") Then Return v
            Dim parts As String() = v.Substring(1).Split("("c), s As String = ""
            For i As Integer = 0 To parts.Length - 1
                s &= parts(i).Replace(")", "")
                If i < parts.Length - 1 AndAlso Array.IndexOf({"00", "01", "02", "03", "04", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "31", "32", "33", "34", "35", "36", "41"}, parts(i).Substring(0, 2)) < 0 Then s &= ChrW(&HF1)
            Next
            Return s
        End Function

        ' Japan Post customer barcode (カスタマバーコード): start, 20 characters (letters as a control
        ' code CC1-CC3 plus a digit, the rest filled with CC4), check character (modulus 19), stop.
        ' Bars: 1 long, 2 semi-long up, 3 semi-long down, 4 timing. At 10 pt a bar is 0.6 mm wide on a
        ' 1.2 mm pitch and a long bar 3.6 mm high; Point scales that.
        Private Function DrawCustomer(ByVal w As Single, ByVal h As Single) As Bitmap
            Dim bars As String() = {"144", "114", "132", "312", "123", "141", "321", "213", "231", "411", "414", "324", "342", "234", "432", "243", "423", "441", "111"}
            Dim codes As New List(Of Integer), t As Integer = 0
            For Each c As Char In Value.ToUpper()
                If c = "-"c Then
                    codes.Add(10)
                ElseIf Char.IsDigit(c) Then
                    codes.Add(AscW(c) - 48)
                Else
                    codes.Add(11 + (AscW(c) - 65) \ 10)
                    codes.Add((AscW(c) - 65) Mod 10)
                End If
            Next
            Do While codes.Count < 20
                codes.Add(14)
            Loop
            codes.RemoveRange(20, codes.Count - 20)
            Dim p As String = "13"
            For Each k As Integer In codes
                p &= bars(k)
                t += k
            Next
            p &= bars((19 - t Mod 19) Mod 19) & "31"

            Dim u As Integer = CInt(Math.Max(1, If(w > 0, Math.Floor((w - 2 * Quiet) / (2 * p.Length - 1)), Math.Round(Point * 0.06 * DpiX / 25.4))))
            Dim v As Integer = CInt(Math.Max(1, If(h > 0, Math.Floor((h - 2 * Quiet) / 3), Math.Round(Point * 0.12 * DpiY / 25.4))))
            Dim bmp As New Bitmap(CInt(Math.Max(Math.Ceiling(w), (2 * p.Length - 1) * u + 2 * Quiet)), CInt(Math.Max(Math.Ceiling(h), 3 * v + 2 * Quiet)))
            Dim ox As Integer = (bmp.Width - (2 * p.Length - 1) * u) \ 2, oy As Integer = (bmp.Height - 3 * v) \ 2
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                For i As Integer = 0 To p.Length - 1
                    Dim top As Integer = If(p(i) = "1"c OrElse p(i) = "2"c, 0, v)
                    Dim bottom As Integer = If(p(i) = "1"c OrElse p(i) = "3"c, 3 * v, 2 * v)
                    g.FillRectangle(Brushes.Black, ox + 2 * i * u, oy + top, u, bottom - top)
                Next
            End Using
            Return bmp
        End Function

    End Class

End Namespace
