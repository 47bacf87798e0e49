' Aligns the shapes selected on the card layout and redraws the millimetre rulers around the page
' picture. S_RET_CONTROLALIGN gathers the selected rectangles into a table with
' SWControlLocation's columns and moves them by the chosen mode. It stores each new position,
' scaled by PD_PIXELSMM_X or PD_PIXELSMM_Y, in PD_CARD_CONTROL under the shape's Tag, and puts the
' matching "Move" label one pixel inside the shape. It then repaints and sets S_CHANGE. The
' even-spacing modes take their geometry from the SWLocated work table rather than from that
' selection, and S_GUIDE rebuilds both ruler bitmaps from S_PICT's offset whenever picCps moves.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports SyreVex.BasConst
Imports SyreVex.basOledb
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Data.OleDb
Imports System.Security.Cryptography.X509Certificates
Partial Public Class fSCset
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' syori selects the mode; a value matching no Case moves nothing but still triggers the
    ''' repaint and sets S_CHANGE.
    ''' </summary>
    Private Sub S_RET_CONTROLALIGN(syori As String)
        Dim WTBL As New DataTable
        Dim WDTV As New DataView
        Dim WMOVE As New DataTable
        Dim WMDTV As New DataView
        Dim WADP As New OleDb.OleDbDataAdapter
        Dim WCNT As Integer = 0
        Dim WTAGNO As Integer = 0
        Dim WADP2 As OleDb.OleDbDataAdapter = Nothing
        Dim WTBL2 As DataTable = Nothing
        '----<配置変更反映>-------------
        '条件PARAMの位置は、表のTOP、LEFTの最小、BOTTOMとRIGHTの最大から決定し、中身を等分に配置する。
        '表のTOP、LEFTで選択するコントロールをTOP順、LEFT順で並び替え、それぞれ基準点から間を等分に配置する。
        Dim WTOP As Single = 0
        Dim WBOTTOM As Single = 0
        Dim WHEISUM As Single = 0
        Dim WROWCNT As Integer = 0
        Dim WTANI As Single = 0
        Dim WLEFT As Single = 0
        Dim WRIGHT As Single = 0
        Dim WWIDSUM As Single = 0
        Dim WNAM As String = ""
        '----<配置変更反映準備>-------------------
        'カード設定テーブル配置変更準備
        PD_SQLWORK = "Delete * From SWControlLocation"  'データを消してから入れる
        ' The table is emptied first, so the Fill below returns no rows and WTBL receives only
        ' SWControlLocation's columns to hold the current selection.
        PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

        PD_SQLWORK = "Select * From SWControlLocation Order By CtlTop"  'TOP順に並び替える
        WADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        WADP.Fill(WTBL)
        WADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
        WADP.Fill(WMOVE)

        Dim WTOPPOS As Integer      '上位置
        Dim WLEFTPOS As Integer     '左位置
        Dim WRIGHTPOS As Integer    '右位置
        Dim WBOTTOMPOS As Integer   '下位置

        '選択されているコントロールをTOP順に変換する
        For Each CTL As Shape In S_CONT.Shapes
            If TypeOf CTL Is RectangleShape Then
                Dim DWK As RectangleShape
                DWK = CTL
                ' Only rectangles whose border is PD_TARGETCOLOR count as selected; every other
                ' shape is left out of WTBL.
                If CTL.BorderColor = PD_TARGETCOLOR Then
                    ' Values are added by position, so this order (name, top, height, bottom,
                    ' left, width, right) must match the column order of SWControlLocation.
                    WTBL.Rows.Add(CTL.Name, DWK.Top, DWK.Height, DWK.Bottom, DWK.Left, DWK.Width, DWK.Right)
                End If
                DWK = Nothing
            End If
        Next
        WDTV = New DataView(WTBL)
        '----<配置変更反映>------------------------
        Select Case syori
            Case "AlignTop"
                WDTV.Sort = "CtlTop ASC"        'TOPの最も小さいもので昇順並び替え
                ' After the ascending sort, row 0 holds the smallest top, and every selected
                ' shape, that one included, receives it; at least one shape must be selected
                ' because row 0 is read.
                WTOPPOS = WDTV(0)("CtlTop").ToString
                'カード設定マスターテーブル抽出準備
                For WCNT = 0 To WDTV.Count - 1
                    For Each CTL As Shape In S_CONT.Shapes
                        If TypeOf CTL Is RectangleShape Then
                            Dim DWK As RectangleShape
                            DWK = CTL
                            If CTL.Name = WDTV(WCNT)("CtlName").ToString Then
                                DWK.Top = WTOPPOS
                                ' The card record is looked up by the shape's Tag, so each
                                ' selected shape needs a Tag that is a key of PD_CARD_CONTROL.
                                PD_CARD_CONTROL(CTL.Tag.ToString).sCTLTOP = DWK.Top * PD_PIXELSMM_Y 'mmにしてから文字列に格納
                                ' This expects a control named "Move" plus the shape name in
                                ' S_PICT; unlike the even-spacing modes, there is no ContainsKey
                                ' check here.
                                S_PICT.Controls("Move" & CTL.Name).Top = DWK.Top + 1
                            End If
                        End If
                    Next
                Next
            Case "AlignBottom"
                WDTV.Sort = "CtlBottom DESC"        'BOTTOMの最も大きいもので降順並び替え
                WBOTTOMPOS = WDTV(0)("CtlBottom").ToString
                'カード設定マスターテーブル抽出準備
                For WCNT = 0 To WDTV.Count - 1
                    For Each CTL As Shape In S_CONT.Shapes
                        If TypeOf CTL Is RectangleShape Then
                            Dim DWK As RectangleShape
                            DWK = CTL
                            If CTL.Name = WDTV(WCNT)("CtlName").ToString Then
                                ' The top is derived from the largest bottom so that bottom edges
                                ' line up: with a maximum bottom of 200 and a height of 30, the
                                ' new top is 170.
                                DWK.Top = WBOTTOMPOS - DWK.Height
                                PD_CARD_CONTROL(CTL.Tag.ToString).sCTLTOP = DWK.Top * PD_PIXELSMM_Y 'mmにしてから文字列に格納
                                S_PICT.Controls("Move" & CTL.Name).Top = DWK.Top + 1
                            End If
                        End If
                    Next
                Next
            Case "AlignUpDown"          '上下幅基準で等間隔に並び替える
                'PARAM画面のTOP＋最上部（TOP=0・HEIGHT=未選択コントロール除く最大）位置を基準とする
                S_POINTGET() 'PARAM画面のTOP、BOTTOM、HEIGHT取得
                '------<SWLocatedにセットされているコントロールの最小TOP,最大BOTTOM、HEIGHT合計値を求める>
                PD_SQLWORK = "SELECT Min([WTop]) AS TopMin, Max([WTop]+[WHeight]) AS BotmMax, Sum([WHeight]) AS HeiSum, Count([AutoNo]) As iRow From SWLocated"
                WADP2 = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                WTBL2 = New DataTable
                WADP2.Fill(WTBL2)
                WTOP = WTBL2.Rows(0)("TopMin").ToString     'PARAMエリア最上部TOP値
                WBOTTOM = WTBL2.Rows(0)("BotmMax").ToString 'PARAMエリア最下部BOTTOM値
                WHEISUM = WTBL2.Rows(0)("HeiSum").ToString  'コントロールのHEIGHT合計値
                WROWCNT = WTBL2.Rows(0)("iRow").ToString    'コントロール数
                '------<各コントロールの間隔を計算する>--------
                WTANI = (WBOTTOM - WTOP - WHEISUM) '全面積からコントロールの高さを引いてコントロールの間隔を求める
                ' With a single row the division is skipped, and the loop below makes no pass.
                If WROWCNT - 1 <> 0 Then WTANI = WTANI / (WROWCNT - 1)   'コントロールの数-1でコントロール間隔ができる
                'カード設定テーブルをTOP位置順に展開
                PD_SQLWORK = "SELECT * FROM SWLocated Order By WTop"  'WTOPの最も小さいもので昇順並び替え
                WADP2 = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                WTBL2 = New DataTable
                WADP2.Fill(WTBL2)
                'カード設定マスターテーブル抽出準備
                For WCNT = 0 To WTBL2.Rows.Count - 2    '最後の位置はそのまま
                    WNAM = WTBL2.Rows(WCNT)("WName").ToString       '名前をセット
                    For Each JCTL As Shape In S_CONT.Shapes
                        If JCTL.Name Is Nothing Then Continue For
                        If JCTL.Name <> WNAM Then Continue For
                        Dim JDBD As RectangleShape
                        JDBD = JCTL
                        ' A fractional WTOP is rounded when it is assigned to the integer Top,
                        ' while WTOP keeps its unrounded value, so rounding does not build up
                        ' across rows.
                        JDBD.Top = WTOP      '順にセット
                        PD_CARD_CONTROL(JDBD.Tag.ToString).sCTLTOP = JDBD.Top * PD_PIXELSMM_Y 'mmにしてから文字列に格納
                        WNAM = "Move" & JDBD.Name.ToString
                        WTOPPOS = JDBD.Top
                        JDBD = Nothing
                        Try
                            ' A missing label is skipped, and any error raised while moving it is
                            ' ignored.
                            If S_PICT.Controls.ContainsKey(WNAM) Then      '移動ラベルがあれば
                                S_PICT.Controls.Item(WNAM).Top = WTOPPOS + 1
                            End If
                        Catch ex As Exception

                        End Try
                        ' The next slot starts after this row's height plus one gap; the height
                        ' comes from SWLocated, not from the shape.
                        WTOP = WTOP + WTANI + CSng(WTBL2.Rows(WCNT)("WHeight").ToString)
                        ' Only the first shape with the row's name is moved.
                        Exit For
                    Next
                Next
            Case "AlignLeft"
                WDTV.Sort = "CtlLEFT Asc"        'LEFTの最も小さいもので昇順並び替え
                ' All selected shapes take the smallest left edge found in the sorted view.
                WLEFTPOS = WDTV(0)("CtlLEFT").ToString
                'カード設定マスターテーブル抽出準備
                For WCNT = 0 To WDTV.Count - 1
                    For Each CTL As Shape In S_CONT.Shapes
                        If TypeOf CTL Is RectangleShape Then
                            Dim DWK As RectangleShape
                            DWK = CTL
                            If CTL.Name = WDTV(WCNT)("CtlName").ToString Then
                                DWK.Left = WLEFTPOS
                                PD_CARD_CONTROL(CTL.Tag.ToString).sCTLLEFT = DWK.Left * PD_PIXELSMM_X 'mmにしてから文字列に格納
                                S_PICT.Controls("Move" & CTL.Name).Left = DWK.Left + 1
                            End If
                        End If
                    Next
                Next
            Case "AlignRight"
                WDTV.Sort = "CtlRight Desc"        'RIGHTの最も大きいもので降順並び替え
                WRIGHTPOS = WDTV(0)("CtlRight").ToString
                'カード設定マスターテーブル抽出準備
                For WCNT = 0 To WDTV.Count - 1
                    For Each CTL As Shape In S_CONT.Shapes
                        If TypeOf CTL Is RectangleShape Then
                            Dim DWK As RectangleShape
                            DWK = CTL
                            If CTL.Name = WDTV(WCNT)("CtlName").ToString Then
                                ' The left is derived from the largest right edge so that right
                                ' edges line up: with a maximum right of 300 and a width of 50,
                                ' the new left is 250.
                                DWK.Left = WRIGHTPOS - DWK.Width
                                PD_CARD_CONTROL(CTL.Tag.ToString).sCTLLEFT = DWK.Left * PD_PIXELSMM_X 'mmにしてから文字列に格納
                                S_PICT.Controls("Move" & CTL.Name).Left = DWK.Left + 1
                            End If
                        End If
                    Next
                Next
            Case "AlignLeftRight"          '幅方向基準で等間隔に並び替える
                'PARAM画面のLEFT＋最左部（LEFT=0・WIDTH=未選択コントロール除く最大）位置を基準とする
                S_POINTGET() 'PARAM画面のLEFT、RIGHT、WIDTH取得
                ' This mirrors the vertical case using WLeft and WWidth: the gap is (RightMax -
                ' LeftMin - WidthSum) / (rows - 1), and the last row by WLeft stays where it is.
                PD_SQLWORK = "SELECT Min([WLeft]) AS LeftMin, Max([WLeft]+[WWidth]) AS RightMax, Sum([WWidth]) AS WidthSum, Count([AutoNo]) As iRow From SWLocated"
                WADP2 = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                WTBL2 = New DataTable
                WADP2.Fill(WTBL2)
                WLEFT = WTBL2.Rows(0)("LeftMin").ToString     'PARAMエリア最小左位置
                WRIGHT = WTBL2.Rows(0)("RightMax").ToString 'PARAMエリア最大右位置
                WWIDSUM = WTBL2.Rows(0)("WidthSum").ToString  '幅合計値
                WROWCNT = WTBL2.Rows(0)("iRow").ToString    'コントロール数
                '------<各コントロールの間隔を計算する>--------
                WTANI = (WRIGHT - WLEFT - WWIDSUM) '全体の幅からコントロールの幅を引いてコントロールの間隔を求める
                If WROWCNT - 1 <> 0 Then WTANI = WTANI / (WROWCNT - 1)   'コントロールの数-1でコントロール間隔ができる
                'カード設定テーブルをLEFT位置順に展開
                PD_SQLWORK = "SELECT * FROM SWLocated Order By WLeft"  'WLEFTの最も小さいもので昇順並び替え
                WADP2 = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                WTBL2 = New DataTable
                WADP2.Fill(WTBL2)
                'カード設定マスターテーブル抽出準備
                For WCNT = 0 To WTBL2.Rows.Count - 2    '最後の位置はそのまま
                    WNAM = WTBL2.Rows(WCNT)("WName").ToString       '名前をセット
                    For Each JCTL As Shape In S_CONT.Shapes
                        If JCTL.Name Is Nothing Then Continue For
                        If JCTL.Name <> WNAM Then Continue For
                        Dim JDBD As RectangleShape
                        JDBD = JCTL
                        JDBD.Left = WLEFT      '順にセット
                        WLEFTPOS = JDBD.Left
                        ' The stored value uses the unrounded WLEFT, whereas the vertical case
                        ' scales the integer Top after it has been assigned.
                        PD_CARD_CONTROL(JCTL.Tag).sCTLLEFT = WLEFT * PD_PIXELSMM_X  'mmにしてから文字列に格納
                        WNAM = "Move" & JDBD.Name.ToString
                        JDBD = Nothing
                        Try
                            If S_PICT.Controls.ContainsKey(WNAM) Then      '移動ラベルがあれば
                                S_PICT.Controls.Item(WNAM).Left = WLEFTPOS + 1
                            End If
                        Catch ex As Exception

                        End Try
                        WLEFT = WLEFT + WTANI + CSng(WTBL2.Rows(WCNT)("WWidth").ToString)
                        Exit For
                    Next
                Next
        End Select
        S_RET_PICPRINT()        '選択が解除されるので手動で再描画
        ' Marks the layout as modified for every syori value, including ones that moved nothing.
        S_CHANGE = True
    End Sub

    Private Sub fSCset_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            ' Only the arrow keys trigger a repaint; all other keys fall through with no action.
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                S_RET_PICPRINT()        '選択が解除されるので手動で再描画

        End Select
    End Sub
    ''' <summary>
    ''' Places 18-pixel rulers along the top and left edges and lets picCps fill the rest of the
    ''' client area from (18, 18).
    ''' </summary>
    Private Sub fSCset_Resize(sender As Object, e As EventArgs)
        With picGuideX
            .Left = 18
            .Top = 0
            .Width = ClientSize.Width - 18
            .Height = 18
        End With
        With picGuideY
            .Left = 0
            .Top = 18
            .Width = 18
            .Height = ClientSize.Height - 18
        End With
        With picCps
            .Left = 18
            .Top = 18
            .Width = ClientSize.Width - 18
            .Height = ClientSize.Height - 18
        End With
    End Sub
    ''' <summary>
    ''' Keeps the rulers in step with the canvas whenever picCps changes position.
    ''' </summary>
    Private Sub picCps_Move(sender As Object, e As EventArgs) Handles picCps.Move
        S_GUIDE()
    End Sub
    Private Sub S_GUIDE()
        ' Any exception while building the rulers is swallowed, so the rulers keep their previous
        ' images.
        Try
            ' S_PICT's top and left are the offsets by which the ruler bitmaps are shifted so the
            ' labels follow the page.
            Dim WI As Integer = S_PICT.Top
            Dim WJ As Integer = S_PICT.Left

            Dim WBMP As Bitmap
            Dim WG As S_PAGEGRAPHICS = Nothing
            Dim WFONT As Font = New Font("メイリオ", 7)
            Dim WLEFT As Single = 0
            Dim WTOP As Single = 0
            Dim WRIGHT As Single = 0
            Dim WBOTTOM As Single = 0
            With S_PICT
                WLEFT = 0
                WTOP = 0
                WRIGHT = (.Width + .Left) * 0.254F
                WBOTTOM = (.Height + .Top) * 0.254F
            End With

            WFONT.Dispose()
            WFONT = New Font("メイリオ", 8)

            '水平方向（真横）
            With picGuideX
                .Top = 0
                .Left = 19
                .Width = ClientSize.Width - 18
                ' The bitmap is widened by -WJ pixels so that the cropped view below can start at
                ' x = -WJ.
                WBMP = New Bitmap(.Width - WJ, .Height)
                WG = Graphics.FromImage(WBMP)
                ' Drawing in millimetres puts the label for n at about 10n mm, so the numbers
                ' count centimetres along the page.
                WG.PageUnit = GraphicsUnit.Millimeter
                WG.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                Dim WCNT As Integer
                For WCNT = 1 To 50
                    If WCNT < 10 Then           '１桁のとき
                        WG.DrawString(WCNT.ToString, WFONT, Brushes.Black, (10 * WCNT) - 1, 1)
                    Else                        '２桁のとき
                        ' Two-digit labels start one millimetre further left than single-digit
                        ' ones so the wider text stays roughly centred on its mark.
                        WG.DrawString(WCNT.ToString, WFONT, Brushes.Black, (10 * WCNT) - 2, 1)
                    End If
                Next
                WG.Dispose()
                Dim WOLD As Image = .Image
                ' Cropping from x = -WJ shifts the ruler with the page. For example, with
                ' S_PICT.Left = -100 and a ruler width of 800, the bitmap is 900 wide and the
                ' visible part starts 100 pixels in.
                .Image = WBMP.Clone(New Rectangle(WJ * -1, 0, .Width, .Height), WBMP.PixelFormat)
                WBMP.Dispose()
                ' The old image is disposed only after the new one is assigned, so the PictureBox
                ' never holds a disposed image.
                If WOLD IsNot Nothing Then WOLD.Dispose()
            End With

            '垂直方向（縦）
            With picGuideY
                .Top = 19
                .Left = 0
                .Height = ClientSize.Height - 18
                WBMP = New Bitmap(.Width, .Height - WI)
                WG = Graphics.FromImage(WBMP)
                WG.PageUnit = GraphicsUnit.Millimeter
                WG.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

                Dim WCNT As Integer
                ' The vertical ruler is labelled 1 to 99, each at 10n - 1.5 mm, with two-digit
                ' numbers starting at x = 0 instead of 1.
                For WCNT = 1 To 99
                    If WCNT < 10 Then           '１桁のとき
                        WG.DrawString(WCNT.ToString, WFONT, Brushes.Black, 1, (WCNT * 10) - 1.5)
                    Else                        '２桁のとき
                        WG.DrawString(WCNT.ToString, WFONT, Brushes.Black, 0, (WCNT * 10) - 1.5)
                    End If
                Next
                WG.Dispose()
                Dim WOLD As Image = .Image
                ' This is the same vertical crop: starting at y = -WI scrolls the labels with
                ' S_PICT's top.
                .Image = WBMP.Clone(New Rectangle(0, WI * -1, .Width, .Height), WBMP.PixelFormat)
                WBMP.Dispose()
                If WOLD IsNot Nothing Then WOLD.Dispose()
            End With

            WBMP = Nothing
            WFONT.Dispose()
        Catch ex As Exception

        End Try
    End Sub

End Class
