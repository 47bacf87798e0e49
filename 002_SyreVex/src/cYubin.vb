Imports System.Text.RegularExpressions

''' <summary>
''' Japan Post customer barcode data: the postal code followed by the address number (住所表示番号).
''' </summary>
Public Class cYubin

    ''' <summary>
    ''' Returns the postal code followed by the address number taken from the address (the part after
    ''' the town name), by Japan Post's rules: letters become upper case and half-width; "&amp;", "/",
    ''' "・" and "." are removed; kanji numerals before 丁目, 丁, 番地, 番, 号, 地割, 線, の or ノ become
    ''' digits and those words become hyphens; a run of two or more letters, and a letter right after
    ''' a digit (a floor, "10F"), is dropped; every other character separates numbers with one hyphen,
    ''' and none is left at either end. "3丁目30-8 郵便ビル403号" gives "3-30-8-403".
    ''' </summary>
    Public Shared Function GetYubin(ByVal postalCode As String, ByVal address As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In Convert.ToString(address)
            ' Full-width ASCII (！ to ～) becomes half-width.
            If ChrW(&HFF01) <= c AndAlso c <= ChrW(&HFF5E) Then c = ChrW(AscW(c) - &HFEE0)
            c = Char.ToUpperInvariant(c)
            If "&/・･.".IndexOf(c) < 0 Then sb.Append(c)
        Next
        Dim adr As String = Regex.Replace(sb.ToString, "[〇一二三四五六七八九十百千]+(?=丁目|丁|番地|番|号|地割|線|の|ノ)", Function(m) KanjiToNum(m.Value))
        adr = Regex.Replace(adr, "丁目|丁|番地|番|号|地割|線|の|ノ", "-")
        adr = Regex.Replace(adr, "[A-Z]{2,}|(?<=[0-9])[A-Z]", "-")
        adr = Regex.Replace(adr, "[^0-9A-Z]+", "-").Trim("-"c)
        Return postalCode & adr
    End Function

    ''' <summary>
    ''' Kanji numerals to digits: "二十一" gives 21, and without 十/百/千 each numeral is one digit,
    ''' so "四〇三" gives 403.
    ''' </summary>
    Private Shared Function KanjiToNum(ByVal s As String) As String
        Const DIGITS As String = "〇一二三四五六七八九"
        Dim total As Integer = 0
        Dim cur As Integer = 0
        If s.IndexOfAny("十百千".ToCharArray) < 0 Then
            For Each c As Char In s
                total = total * 10 + DIGITS.IndexOf(c)
            Next
            Return total.ToString
        End If
        For Each c As Char In s
            If DIGITS.IndexOf(c) >= 0 Then
                cur = DIGITS.IndexOf(c)
            Else
                total += If(cur = 0, 1, cur) * CInt(10 ^ ("十百千".IndexOf(c) + 1))
                cur = 0
            End If
        Next
        Return (total + cur).ToString
    End Function

End Class
