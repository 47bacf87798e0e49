' Applies the string-property dialogs and the alignment and spacing commands to the selected
' layout items. Each item is a row of S_DATATABLE_FORMAT that holds a PictureBox with screen
' coordinates and a stored, unzoomed copy of its position and size. Every method first picks rows
' that are not deleted, not locked and selected, and returns early when too few are chosen. The
' dialog methods load the shared PD_PRINTIMAGE_SET with values common to the selection, show a
' dialog, and on OK copy those shared values back into each row. Each path that changes rows calls
' SrecUndoRedo before writing, then SpictureString to redraw, then sets S_EDITCHECK.
Imports System.Drawing.Printing
Imports System.Math


Partial Public Class FSFormat
    Inherits Form

    '編集中チェック
    '用紙上マージン
    '用紙左マージン

    'テーブルロウ
    '変更率
    'DataSet


    ''' <summary>
    ''' 文字列拡張
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SretExtension()
        Dim WrSelectDR() As DataRow
        ' Only rows that are not deleted, not locked and currently selected take part; the same
        ' filter string is repeated in every method below.
        WrSelectDR = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' One selected row is enough here, because the dialog edits properties rather than
        ' positions.
        If WrSelectDR.Length = 0 Then Exit Sub
        '選択数カウント
        '   文字列拡張，文字列揃え，文字列整形
        Dim WiCount As Integer = 0

        ' Each flag starts True and is cleared as soon as any later row differs from the first row
        ' in that property, so after the loop True means the whole selection agrees.
        Dim WbAlign As Boolean = True                   '文字列位置揃え
        Dim WbScal As Boolean = True                    '拡張率
        Dim WbKakudo As Boolean = True                  '文字列角度
        Dim WbPiCh As Boolean = True                    '文字間隔
        Dim WbAutoset As Boolean = True                 '自動桁揃え
        Dim WbAutoWidth As Boolean = True               '自動桁揃え幅
        Dim WbAutoLines As Boolean = True               '自動桁揃え行数
        Dim WbAutoBegin As Boolean = True               '自動桁揃え対象項目
        Dim WbFont As Boolean = True                    'フォント
        Dim WbWidth As Boolean = True                   '文字列矩形幅
        Dim WbHeight As Boolean = True                  '文字列矩形高さ
        Dim WbTransparent As Boolean = True             '背景透過

        Dim WFSeiki As dSExtension
        For Each R As DataRow In WrSelectDR

            '文字列拡張
            WiCount += 1
            ' The first row loads every property into PD_PRINTIMAGE_SET, and each later row is
            ' only compared against those stored values.
            If WiCount = 1 Then
                ' DirectCast needs the boxed value to be exactly the named type, so a column
                ' holding another numeric type throws InvalidCastException here.
                PD_PRINTIMAGE_SET.sALIGNMENT = DirectCast(R.Item(PD_IMAGEDATA_ALIGN), Byte)                      '   文字列位置揃え
                PD_PRINTIMAGE_SET.sSCALING = DirectCast(R.Item("ImgHenpei"), Integer)                            '   拡張率
                PD_PRINTIMAGE_SET.sANGLE = DirectCast(R.Item(PD_IMAGEDATA_KAKUDO), Integer)                      '   文字列角度
                PD_PRINTIMAGE_SET.sCHARGAP = DirectCast(R.Item(PD_IMAGEDATA_PICH), Single)                       '   文字間隔
                PD_PRINTIMAGE_SET.sAUTOSET = DirectCast(R.Item(PD_IMAGEDATA_AUTOSET), Byte)                      '   自動桁揃え
                PD_PRINTIMAGE_SET.sAUTOWIDTH = DirectCast(R.Item(PD_IMAGEDATA_AUTOWIDTH), Single)                '   自動桁揃え幅
                PD_PRINTIMAGE_SET.sAUTOLINES = DirectCast(R.Item(PD_IMAGEDATA_AUTOLINES), Single)                '   自動桁揃え行数
                PD_PRINTIMAGE_SET.sAUTOBEGIN = R.Item("ImgAutoBegin").ToString                                '   自動桁揃え対象項目
                PD_PRINTIMAGE_SET.sFONT = DirectCast(R.Item(PD_IMAGEDATAwFont), Font)                            '   フォント
                PD_PRINTIMAGE_SET.sRECTWIDTH = DirectCast(R.Item(PD_IMAGEDATA_WIDTH), Single)                    '   文字列矩形幅
                PD_PRINTIMAGE_SET.sRECTHEIGHT = DirectCast(R.Item(PD_IMAGEDATA_HEIGHT), Single)                  '   文字列矩形高さ
                PD_PRINTIMAGE_SET.sTRANSPARENT = DirectCast(R.Item("ImgTransparent"), Boolean)                   '   背景透過
            Else
                If PD_PRINTIMAGE_SET.sALIGNMENT <> DirectCast(R.Item(PD_IMAGEDATA_ALIGN), Byte) Then WbAlign = False                '   文字列位置揃え
                If PD_PRINTIMAGE_SET.sSCALING <> DirectCast(R.Item("ImgHenpei"), Integer) Then WbScal = False               '   拡張率
                If PD_PRINTIMAGE_SET.sANGLE <> DirectCast(R.Item(PD_IMAGEDATA_KAKUDO), Integer) Then WbKakudo = False           '   文字列角度
                If PD_PRINTIMAGE_SET.sCHARGAP <> DirectCast(R.Item(PD_IMAGEDATA_PICH), Single) Then WbPiCh = False          '   文字間隔
                If PD_PRINTIMAGE_SET.sAUTOSET <> DirectCast(R.Item(PD_IMAGEDATA_AUTOSET), Byte) Then WbAutoset = False        '   自動桁揃え
                If PD_PRINTIMAGE_SET.sAUTOWIDTH <> DirectCast(R.Item(PD_IMAGEDATA_AUTOWIDTH), Single) Then WbAutoWidth = False    '   自動桁揃え幅
                If PD_PRINTIMAGE_SET.sAUTOLINES <> DirectCast(R.Item(PD_IMAGEDATA_AUTOLINES), Single) Then WbAutoLines = False     '   自動桁揃え行数
                If PD_PRINTIMAGE_SET.sAUTOBEGIN <> R.Item("ImgAutoBegin").ToString Then WbAutoBegin = False                       '   自動桁揃え対象項目
                ' Fonts are compared only by GdiVerticalFont, so rows whose fonts differ in name
                ' or size still count as agreeing.
                If PD_PRINTIMAGE_SET.sFONT.GdiVerticalFont <> DirectCast(R.Item(PD_IMAGEDATAwFont), Font).GdiVerticalFont Then WbFont = False              '   フォント
                If PD_PRINTIMAGE_SET.sRECTWIDTH <> DirectCast(R.Item(PD_IMAGEDATA_WIDTH), Single) Then WbWidth = False           '   文字列矩形幅
                If PD_PRINTIMAGE_SET.sRECTHEIGHT <> DirectCast(R.Item(PD_IMAGEDATA_HEIGHT), Single) Then WbHeight = False           '   文字列矩形高さ
                If PD_PRINTIMAGE_SET.sTRANSPARENT <> DirectCast(R.Item("ImgTransparent"), Boolean) Then WbTransparent = False                 '   背景透過
            End If
        Next
        ' Properties that differ are replaced by fixed values (9, -1, an empty string, Nothing or
        ' False) before the dialog opens. For example, two rows with angles 0 and 90 leave sANGLE
        ' at -1.
        If WbAlign = False Then PD_PRINTIMAGE_SET.sALIGNMENT = 9                          '   文字列位置揃え
        If WbScal = False Then PD_PRINTIMAGE_SET.sSCALING = -1                           '   拡張率
        If WbKakudo = False Then PD_PRINTIMAGE_SET.sANGLE = -1                            '   文字列角度
        If WbPiCh = False Then PD_PRINTIMAGE_SET.sCHARGAP = -1                           '   文字間隔
        If WbAutoset = False Then PD_PRINTIMAGE_SET.sAUTOSET = 9                          '   自動桁揃え
        If WbAutoWidth = False Then PD_PRINTIMAGE_SET.sAUTOWIDTH = -1                       '   自動桁揃え幅
        If WbAutoLines = False Then PD_PRINTIMAGE_SET.sAUTOLINES = -1                       '   自動桁揃え行数
        If WbAutoBegin = False Then PD_PRINTIMAGE_SET.sAUTOBEGIN = ""                         '   自動桁揃え対象項目
        If WbFont = False Then PD_PRINTIMAGE_SET.sFONT = Nothing                          '   フォント
        If WbWidth = False Then PD_PRINTIMAGE_SET.sRECTWIDTH = -1                         '   文字列矩形幅
        If WbHeight = False Then PD_PRINTIMAGE_SET.sRECTHEIGHT = -1                         '   文字列矩形高さ
        If WbTransparent = False Then PD_PRINTIMAGE_SET.sTRANSPARENT = False                        '   背景透過

        ' The dialog gets this form's caption through Tag. Its result is read back from
        ' PD_PRINTIMAGE_SET after OK, so the dialog and this method share that object.
        WFSeiki = New dSExtension
        WFSeiki.Tag = Me.Text

        ' The undo snapshot and all row changes happen only on OK, so Cancel leaves both the rows
        ' and the undo history untouched.
        If Windows.Forms.DialogResult.OK = WFSeiki.ShowDialog Then
            Call SrecUndoRedo()
            Dim WiHeight As Integer
            Dim WiWidth As Integer

            ' These factors turn the control's pixel size back into stored units at the current
            ' zoom; a zero S_RATE would make them infinite.
            Dim WsngPY As Single = PD_PIXELSMM_X / S_RATE
            Dim WsngPX As Single = PD_PIXELSMM_Y / S_RATE
            For Each W_ROW As DataRow In WrSelectDR

                Call CSMarkerPictureBox_Delete(W_ROW)

                '文字列拡張 
                W_ROW.Item(PD_IMAGEDATA_ALIGN) = PD_PRINTIMAGE_SET.sALIGNMENT                    '文字列位置揃え
                W_ROW.Item("ImgHenpei") = PD_PRINTIMAGE_SET.sSCALING                      '拡張率
                ' An angle of -1 means the selection disagreed, so each row keeps its own angle
                ' instead of receiving -1.
                If PD_PRINTIMAGE_SET.sANGLE <> -1 Then W_ROW.Item(PD_IMAGEDATA_KAKUDO) = PD_PRINTIMAGE_SET.sANGLE         '文字列角度
                W_ROW.Item(PD_IMAGEDATA_PICH) = PD_PRINTIMAGE_SET.sCHARGAP                       '文字間隔
                W_ROW.Item(PD_IMAGEDATA_AUTOSET) = PD_PRINTIMAGE_SET.sAUTOSET                      '自動桁揃え
                W_ROW.Item(PD_IMAGEDATA_AUTOWIDTH) = PD_PRINTIMAGE_SET.sAUTOWIDTH                   '自動桁揃え幅
                W_ROW.Item(PD_IMAGEDATA_AUTOLINES) = PD_PRINTIMAGE_SET.sAUTOLINES                    '自動桁揃え行数
                W_ROW.Item("ImgAutoBegin") = PD_PRINTIMAGE_SET.sAUTOBEGIN                           '自動桁揃え対象項目
                W_ROW.Item("ImgTransparent") = PD_PRINTIMAGE_SET.sTRANSPARENT                          '背景透過

                ' The new font keeps the row's own name, size in points and style; only the "@"
                ' prefix changes.
                Dim Wfont As Font = W_ROW.Item(PD_IMAGEDATAwFont)
                ' When the shared font is set, "@" is put in front of the row's font name (for
                ' example "Arial" becomes "@Arial"). When it is Nothing, every "@" is removed from
                ' the name.
                If PD_PRINTIMAGE_SET.sFONT IsNot Nothing Then
                    W_ROW.Item(PD_IMAGEDATAwFont) = New Font("@" & Wfont.Name, Wfont.SizeInPoints, Wfont.Style)                          'フォント
                Else
                    W_ROW.Item(PD_IMAGEDATAwFont) = New Font(Wfont.Name.Replace("@", ""), Wfont.SizeInPoints, Wfont.Style)                          'フォント
                End If


                Call STagetResize(W_ROW)

                Call CSMarkerPictureBox_AddNew(W_ROW)

                WiHeight = DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlHeight), Integer)
                WiWidth = DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlWidth), Integer)
                ' The stored height and width are recomputed from the resized control's pixel
                ' size, which keeps the unzoomed values in step with the screen.
                W_ROW.Item(PD_IMAGEDATA_HEIGHT) = WiHeight * WsngPX
                W_ROW.Item(PD_IMAGEDATA_WIDTH) = WiWidth * WsngPY

            Next
            Call SpictureString()
            '変更フラグ
            S_EDITCHECK = True
        End If

    End Sub

    ''' <summary>
    ''' 上揃え
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SretAlignTop()
        Dim WrSelectDR() As DataRow
        WrSelectDR = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' Aligning needs at least two items; with fewer the method returns without taking an undo
        ' snapshot.
        If WrSelectDR.Length < 2 Then Exit Sub

        ' The large starting value makes the first PictureBox top become the minimum, and the
        ' matching stored top is captured from the same row.
        Dim WsngFirstY As Integer = 999999      'Y座標
        Dim WsngMoveY As Single = 999999        'Y座標(Ｚｏｏｍ前)
        Dim WsngCount As Integer = 0

        Call SrecUndoRedo()
        For Each W_ROW As DataRow In WrSelectDR
            WsngCount += 1
            With DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox)
                ' Ties keep the earlier row, because only a strictly smaller top replaces the
                ' current minimum.
                If WsngFirstY > .Top Then
                    WsngFirstY = .Top
                    WsngMoveY = DirectCast(W_ROW.Item(PD_IMAGEDATA_TOP), Single)
                End If
            End With
        Next

        ' Every row gets both the topmost screen top and that row's stored top, so the screen and
        ' stored coordinates agree without any zoom conversion.
        For Each W_ROW As DataRow In WrSelectDR
            W_ROW.Item(PD_IMAGEDATAwCtlTop) = WsngFirstY
            W_ROW.Item(PD_IMAGEDATA_TOP) = WsngMoveY
            DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox).Top = WsngFirstY
            ' The marker is moved after the PictureBox so it follows the new position.
            Call CSMarkerPictureBox_Move(W_ROW)
        Next
        Call SpictureString()

        '変更フラグ
        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' 下揃え
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SretAlignBottom()
        Dim WrSelectDR() As DataRow
        WrSelectDR = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' Like top alignment, this needs two or more selected items.
        If WrSelectDR.Length < 2 Then Exit Sub

        ' Starting at zero lets the largest bottom edge (top plus height) win.
        Dim WsngFirstY As Integer = 0         'Y座標
        Dim WsngMoveY As Single = 0           'Y座標(Ｚｏｏｍ前)
        Dim WsngCount As Integer = 0

        Call SrecUndoRedo()
        For Each W_ROW As DataRow In WrSelectDR
            WsngCount += 1
            With DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox)
                ' For example, boxes at top 10 with height 30 and at top 20 with height 50 give a
                ' common bottom of 70. The first box moves to top 40 and the second stays at 20.
                If WsngFirstY < .Top + .Height Then
                    WsngFirstY = .Top + .Height
                    WsngMoveY = DirectCast(W_ROW.Item(PD_IMAGEDATA_TOP), Single) + DirectCast(W_ROW.Item(PD_IMAGEDATA_HEIGHT), Single)
                End If
            End With
        Next
        For Each W_ROW As DataRow In WrSelectDR
            ' Each row's new top is the shared bottom minus its own height, worked out separately
            ' for screen pixels and for stored units.
            W_ROW.Item(PD_IMAGEDATAwCtlTop) = WsngFirstY - DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlHeight), Integer)
            W_ROW.Item(PD_IMAGEDATA_TOP) = WsngMoveY - DirectCast(W_ROW.Item(PD_IMAGEDATA_HEIGHT), Single)
            ' The PictureBox top is taken from the value just written to the row, so the row and
            ' the control agree.
            DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox).Top = DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlTop), Integer)
            Call CSMarkerPictureBox_Move(W_ROW)
        Next
        Call SpictureString()

        '変更フラグ
        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' 上下揃え
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SretAlignUpDown()
        Dim WrSelectDR() As DataRow
        WrSelectDR = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' Even spacing needs three or more items; with two, the outer items already fix the
        ' layout.
        If WrSelectDR.Length < 3 Then Exit Sub
        Call SrecUndoRedo()

        ' A scratch table holds each PictureBox's top, bottom, height and name, so the items can
        ' be sorted by position without reordering the selection.
        Dim WDTsci As New DataTable                               '文字列データテーブル作成
        Dim WDColumn As DataColumn                                'データカラム
        Dim WiCount As Integer                              'オブジェクトカウント
        Dim WiFirstTop As Integer                           '一番上座標
        Dim WiFirstBottom As Integer                        '一番下座標
        Dim WiHeightTotal As Integer                        'オブジェクト高さ合計
        With WDTsci                                               '文字列データテーブルカラム
            WDColumn = New DataColumn("Top", GetType(Integer))
            WDColumn.DefaultValue = 0 : .Columns.Add(WDColumn)
            WDColumn = New DataColumn("Bottom", GetType(Integer))
            WDColumn.DefaultValue = 0 : .Columns.Add(WDColumn)
            WDColumn = New DataColumn("Height", GetType(Integer))
            WDColumn.DefaultValue = 0 : .Columns.Add(WDColumn)
            WDColumn = New DataColumn("Name", GetType(String))      'オブジェクト名
            .Columns.Add(WDColumn)
        End With
        WiCount = 0
        For Each W_ROW As DataRow In WrSelectDR                   '文字列データテーブル作成
            With DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox)
                WiCount += 1
                ' The shared S_ROW field is reused as the scratch row, so its previous value is
                ' overwritten here.
                S_ROW = WDTsci.NewRow
                S_ROW.Item("Top") = .Top
                S_ROW.Item("Height") = .Height
                S_ROW.Item("Bottom") = .Bottom
                S_ROW.Item("Name") = .Name.ToString
                WDTsci.Rows.Add(S_ROW)
            End With
        Next

        ' The first row starts the running minimum top, maximum bottom and height total, and the
        ' loop from index 1 adds the rest.
        WiFirstTop = DirectCast(WDTsci.Rows(0).Item("Top"), Integer)                   '最初の位置と高さ
        WiFirstBottom = DirectCast(WDTsci.Rows(0).Item("Bottom"), Integer)
        WiHeightTotal = DirectCast(WDTsci.Rows(0).Item("Height"), Integer)
        Dim WiRow As Integer
        For WiRow = 1 To WDTsci.Rows.Count - 1
            WiHeightTotal += DirectCast(WDTsci.Rows(WiRow).Item("Height"), Integer)  '一番上と一番下の座標値を求める
            If WiFirstTop > DirectCast(WDTsci.Rows(WiRow).Item("Top"), Integer) Then
                WiFirstTop = DirectCast(WDTsci.Rows(WiRow).Item("Top"), Integer)
            End If
            If WiFirstBottom < DirectCast(WDTsci.Rows(WiRow).Item("Bottom"), Integer) Then
                WiFirstBottom = DirectCast(WDTsci.Rows(WiRow).Item("Bottom"), Integer)
            End If
        Next
        Dim WiMargin As Integer                             '隣との余白値を計算
        ' The gap is the free space between the outermost edges divided among count minus 1 gaps.
        ' For example, tops 10, 50 and 100 with heights 20 give (120 - 10 - 60) / 2 = 25.
        WiMargin = WiFirstBottom - WiFirstTop - WiHeightTotal
        If WiCount - 1 <> 0 Then
            ' The division is floating-point and is then rounded back into an Integer, so a span
            ' of 51 over 2 gaps gives 26.
            WiMargin /= (WiCount - 1)
        End If

        Dim WRskFind() As DataRow                                 '並び替え
        ' Sorting by top sets the order in which items are stacked from the topmost down.
        WRskFind = WDTsci.Select("", "Top Asc")       'テーブルを座標で昇順並び替え

        Dim WsngRate As Single                  'PD ZoomType AS Single
        WsngRate = PD_PIXELSMM_Y / S_RATE

        Dim W_Name As String
        ' The loop stops before the last sorted item, so the lowest item keeps its position. In
        ' the example, the items land at 10 and 55 while the third stays at 100.
        For WiSort As Integer = 0 To WRskFind.Length - 2                    '選択数からマークを探して移動
            W_Name = WRskFind(WiSort).Item("Name").ToString
            For Each W_ROW As DataRow In WrSelectDR
                ' The scratch row is matched to its source row by comparing the PictureBox name
                ' with CtlName; a name with no match is skipped.
                If W_Name = W_ROW.Item("CtlName").ToString Then
                    W_ROW.Item(PD_IMAGEDATAwCtlTop) = WiFirstTop
                    ' The stored top is derived from the pixel top using PD_PIXELSMM_Y / S_RATE,
                    ' then S_PAPERMARGIN_TOP is subtracted.
                    W_ROW.Item(PD_IMAGEDATA_TOP) = WiFirstTop * WsngRate - S_PAPERMARGIN_TOP
                    DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox).Top = WiFirstTop
                    Call CSMarkerPictureBox_Move(W_ROW)
                    ' The next item's top moves down by the gap plus the height of the item just
                    ' placed.
                    WiFirstTop = WiFirstTop + WiMargin + DirectCast(WRskFind(WiSort).Item("Height"), Integer)
                    Exit For
                End If
            Next
        Next
        Call SpictureString()

        '変更フラグ
        S_EDITCHECK = True
    End Sub

    ''' <summary>
    ''' 左揃え
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SretAlignLeft()
        Dim WrSelectDR() As DataRow
        WrSelectDR = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' Left alignment also needs at least two items.
        If WrSelectDR.Length < 2 Then Exit Sub


        ' The large starting value makes the first PictureBox left become the minimum, and the
        ' stored left is captured from the same row.
        Dim WsngFirstX As Integer = 9999999      'ズームとマージンの変換座標
        Dim WsngMoveX As Single = 9999999        'ズーム前のＸ座標
        Dim WpbXX As PictureBox

        Call SrecUndoRedo()
        For Each W_ROW As DataRow In WrSelectDR
            WpbXX = DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox)
            ' Only a strictly smaller left replaces the minimum, so ties keep the earlier row's
            ' stored left.
            If WsngFirstX > WpbXX.Left Then
                WsngFirstX = WpbXX.Left
                WsngMoveX = DirectCast(W_ROW.Item(PD_IMAGEDATA_LEFT), Single)
            End If

            WpbXX = Nothing
        Next

        ' Every row takes the leftmost screen left and the leftmost stored left unchanged.
        For Each W_ROW As DataRow In WrSelectDR
            W_ROW.Item(PD_IMAGEDATAwCtlLeft) = WsngFirstX
            W_ROW.Item(PD_IMAGEDATA_LEFT) = WsngMoveX
            DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox).Left = WsngFirstX
            Call CSMarkerPictureBox_Move(W_ROW)
        Next
        Call SpictureString()

        '変更フラグ
        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' 右揃え
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SretAlignRight()
        Dim WrSelectDR() As DataRow
        WrSelectDR = S_DATATABLE_FORMAT.Select("CtlDelete = False and ImgLock = False and CtlSelect = True")
        ' Right alignment also needs at least two items.
        If WrSelectDR.Length < 2 Then Exit Sub
        '選択がなければ抜ける

        Dim WsngFirstX As Integer = 0      'ズームとマージンの変換座標
        Dim WsngMoveX As Single = 0        'ズーム前のＸ座標
        Dim WpbXX As PictureBox

        Call SrecUndoRedo()
        For Each W_ROW As DataRow In WrSelectDR
            WpbXX = DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox)
            ' The right edge is left plus width, and the largest one wins. The stored right edge
            ' is built the same way from the stored left and width.
            If WsngFirstX < WpbXX.Left + WpbXX.Width Then
                WsngFirstX = WpbXX.Left + WpbXX.Width
                WsngMoveX = DirectCast(W_ROW.Item(PD_IMAGEDATA_LEFT), Single) + DirectCast(W_ROW.Item(PD_IMAGEDATA_WIDTH), Single)
            End If

            WpbXX = Nothing
        Next

        For Each W_ROW As DataRow In WrSelectDR
            ' Each row's left is the shared right edge minus its own width, for example a right
            ' edge of 200 and a width of 40 give a left of 160.
            W_ROW.Item(PD_IMAGEDATAwCtlLeft) = WsngFirstX - DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlWidth), Integer)
            W_ROW.Item(PD_IMAGEDATA_LEFT) = WsngMoveX - DirectCast(W_ROW.Item(PD_IMAGEDATA_WIDTH), Single)
            DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox).Left = DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlLeft), Integer)
            Call CSMarkerPictureBox_Move(W_ROW)
        Next
        Call SpictureString()

        '変更フラグ
        S_EDITCHECK = True

    End Sub
    ''' <summary>
    ''' 左右揃え
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SretAlignLeftRight()

        Dim WrSelectDR() As DataRow
        WrSelectDR = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' Horizontal spacing needs three or more items, like vertical spacing.
        If WrSelectDR.Length < 3 Then Exit Sub

        Dim WiCount As Integer = 0
        Dim WiMarge As Integer = 0
        Call SrecUndoRedo()
        '文字列データテーブル作成

        Dim WDTsci As New DataTable                               '文字列データテーブル作成
        Dim WDColumn As DataColumn                                'データカラム
        Dim WiSince As Integer                              '開始座標
        Dim WiLastRight As Integer                          '終了座標
        Dim WiWidthTotal As Integer                         'オブジェクト幅合計
        With WDTsci
            WDColumn = New DataColumn("Left", GetType(Integer))
            WDColumn.DefaultValue = 0 : .Columns.Add(WDColumn)
            WDColumn = New DataColumn("Right", GetType(Integer))
            WDColumn.DefaultValue = 0 : .Columns.Add(WDColumn)
            WDColumn = New DataColumn("Width", GetType(Integer))
            WDColumn.DefaultValue = 0 : .Columns.Add(WDColumn)
            WDColumn = New DataColumn("Name", GetType(String))
            .Columns.Add(WDColumn)
        End With

        ' The scratch table records each PictureBox's left, right, width and name for sorting.
        For Each W_ROW As DataRow In WrSelectDR
            With DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox)
                WiCount += 1
                S_ROW = WDTsci.NewRow
                S_ROW.Item("left") = .Left
                S_ROW.Item("Right") = .Right
                S_ROW.Item("Width") = .Width
                S_ROW.Item("Name") = .Name.ToString
                WDTsci.Rows.Add(S_ROW)
            End With
        Next
        ' Row 0 starts the minimum left and maximum right, and the loop below starts at index 0,
        ' so the width total counts every item once.
        WiSince = DirectCast(WDTsci.Rows(0).Item("Left"), Integer)
        WiLastRight = DirectCast(WDTsci.Rows(0).Item("Right"), Integer)
        WiWidthTotal = 0
        Dim WiRow As Integer
        For WiRow = 0 To WDTsci.Rows.Count - 1
            WiWidthTotal += DirectCast(WDTsci.Rows(WiRow).Item("Width"), Integer)
            If WiSince > DirectCast(WDTsci.Rows(WiRow).Item("Left"), Integer) Then
                WiSince = DirectCast(WDTsci.Rows(WiRow).Item("Left"), Integer)
            End If
            If WiLastRight < DirectCast(WDTsci.Rows(WiRow).Item("Right"), Integer) Then
                WiLastRight = DirectCast(WDTsci.Rows(WiRow).Item("Right"), Integer)
            End If
        Next
        ' The gap is the space left over between the outermost edges divided by count minus 1. For
        ' example, lefts 0, 40 and 100 with widths 20 give (120 - 0 - 60) / 2 = 30.
        WiMarge = WiLastRight - WiSince - WiWidthTotal
        If WiCount - 1 <> 0 Then
            WiMarge /= (WiCount - 1)
        End If

        Dim WRskFind() As DataRow                                 '並び替え
        ' Sorting by left sets the order in which items are laid out from the leftmost across.
        WRskFind = WDTsci.Select("", "Left Asc")      'テーブルを座標で昇順並び替え

        Dim WC_TagName As String = ""           '文字列名
        Dim WSngPX As Single                    'ズーム含む座標
        WSngPX = PD_PIXELSMM_X / S_RATE
        ' The rightmost sorted item is not moved and keeps its place; each earlier item is matched
        ' to its source row by name.
        For WiSort As Integer = 0 To WRskFind.Length - 2
            WC_TagName = WRskFind(WiSort).Item("Name").ToString
            For Each W_ROW As DataRow In WrSelectDR
                If WC_TagName = W_ROW.Item("CtlName").ToString Then
                    ' The stored left is taken from the current pixel position using PD_PIXELSMM_X
                    ' / S_RATE, minus S_PAPERMARGIN_LEFT, before WiSince moves on.
                    W_ROW.Item(PD_IMAGEDATA_LEFT) = WiSince * WSngPX - S_PAPERMARGIN_LEFT
                    W_ROW.Item(PD_IMAGEDATAwCtlLeft) = WiSince
                    DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox).Left = WiSince
                    ' The next item's left moves right by the gap plus the width of the item just
                    ' placed; in the example the items land at 0 and 50.
                    WiSince = WiSince + WiMarge + DirectCast(WRskFind(WiSort).Item("Width"), Integer)
                    Call CSMarkerPictureBox_Move(W_ROW)
                    Exit For
                End If
            Next
        Next

        Call SpictureString()

        '変更フラグ
        S_EDITCHECK = True
    End Sub

    ''' <summary>
    ''' 文字列合成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SretStringadd()
        Dim WrSelectDR() As DataRow
        WrSelectDR = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' One selected item is enough to edit the strings placed before and after the text.
        If WrSelectDR.Length = 0 Then Exit Sub

        Dim WiCount As Integer = 0
        ' The first row loads both strings, and any later row that differs clears that string to
        ' empty before the dialog opens.
        For Each W_ROW As DataRow In WrSelectDR
            WiCount += 1
            If WiCount = 1 Then
                PD_PRINTIMAGE_SET.sSTRINGBEGIN = W_ROW.Item(PD_IMAGEDATAwStringBegin).ToString        '接続前文字列
                PD_PRINTIMAGE_SET.sSTRINGEND = W_ROW.Item(PD_IMAGEDATAwStringEnd).ToString            '接続後文字列
            Else
                If PD_PRINTIMAGE_SET.sSTRINGBEGIN <> W_ROW.Item(PD_IMAGEDATAwStringBegin).ToString Then PD_PRINTIMAGE_SET.sSTRINGBEGIN = ""            '接続前文字列
                If PD_PRINTIMAGE_SET.sSTRINGEND <> W_ROW.Item(PD_IMAGEDATAwStringEnd).ToString Then PD_PRINTIMAGE_SET.sSTRINGEND = ""                '接続後文字列
            End If
        Next
        ' The dialog receives the form caption through Tag and works on
        ' PD_PRINTIMAGE_SET.sSTRINGBEGIN and sSTRINGEND.
        Dim WFStrCat As New dSStringAddition
        WFStrCat.Tag = Me.Text

        ' Nothing changes on Cancel; on OK, the undo snapshot is taken before any row is written.
        If Windows.Forms.DialogResult.OK = WFStrCat.ShowDialog Then
            Call SrecUndoRedo()
            For Each W_ROW As DataRow In WrSelectDR
                W_ROW.Item(PD_IMAGEDATAwStringBegin) = PD_PRINTIMAGE_SET.sSTRINGBEGIN            '接続前文字列
                W_ROW.Item(PD_IMAGEDATAwStringEnd) = PD_PRINTIMAGE_SET.sSTRINGEND                '接続後文字列
                ' Changing the surrounding text changes the control's size, so each row is resized
                ' and its marker moved before the redraw.
                Call STagetResize(W_ROW)
                Call CSMarkerPictureBox_Move(W_ROW)
            Next
            Call SpictureString()
            '変更フラグ
            S_EDITCHECK = True
        End If

    End Sub

    ''' <summary>
    ''' 文字列整形
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SretFormat()
        Dim WrSelectDR() As DataRow
        WrSelectDR = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' One selected item is enough to edit the format string.
        If WrSelectDR.Length = 0 Then Exit Sub

        Dim WiCount As Integer = 0
        Dim WFStrFormat As dSStringFormat
        For Each W_ROW As DataRow In WrSelectDR
            WiCount += 1
            If WiCount = 1 Then
                PD_PRINTIMAGE_SET.sSTRINGFORMAT = W_ROW.Item("ImgFormat").ToString       '文字列整形
            Else
                ' When rows disagree, the shared format becomes Nothing rather than an empty
                ' string.
                If PD_PRINTIMAGE_SET.sSTRINGFORMAT <> W_ROW.Item("ImgFormat").ToString Then PD_PRINTIMAGE_SET.sSTRINGFORMAT = Nothing         '文字列整形
            End If
        Next

        WFStrFormat = New dSStringFormat
        WFStrFormat.Tag = Me.Text

        ' As with the other dialogs, the undo snapshot and row changes happen only on OK.
        If Windows.Forms.DialogResult.OK = WFStrFormat.ShowDialog Then
            Call SrecUndoRedo()

            Dim WiHeight As Integer = 0
            Dim WiWidth As Integer = 0

            Dim WsngPY As Single = PD_PIXELSMM_X / S_RATE
            Dim WsngPX As Single = PD_PIXELSMM_Y / S_RATE

            For Each W_ROW As DataRow In WrSelectDR

                W_ROW.Item("ImgFormat") = PD_PRINTIMAGE_SET.sSTRINGFORMAT                    '文字列整形
                ' After the new format is written, STagetResize recalculates the control and the
                ' marker is moved to match.
                Call STagetResize(W_ROW)
                Call CSMarkerPictureBox_Move(W_ROW)
                ' The resized PictureBox's height and width are copied into the row's control-size
                ' columns.
                With DirectCast(W_ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox)
                    WiHeight = .Height
                    WiWidth = .Width
                End With
                W_ROW.Item(PD_IMAGEDATAwCtlHeight) = WiHeight
                W_ROW.Item(PD_IMAGEDATAwCtlWidth) = WiWidth
                ' The stored height and width are recomputed from the new pixel size at the
                ' current zoom, as in the extension dialog.
                W_ROW.Item(PD_IMAGEDATA_HEIGHT) = WiHeight * WsngPX
                W_ROW.Item(PD_IMAGEDATA_WIDTH) = WiWidth * WsngPY
            Next
            Call SpictureString()
            '変更フラグ
            S_EDITCHECK = True

        End If

    End Sub

End Class
