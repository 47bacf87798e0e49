' Creates and removes the small red 4×4 resize handles drawn around a layout control on
' S_MAINPICTUREBOX. CSMarkerPictureBox_AddNew takes a data row holding the control. It picks a
' handle set from the row's type fields and creates each handle as a PictureBox child of
' S_MAINPICTUREBOX, named by a six-character prefix plus the control's name. A second pass then
' styles every new handle and hooks up the mouse handlers. CSMarkerPictureBox_Delete repeats the
' same type branching on a row and disposes the handles by rebuilding those names from the row's
' CtlName. Handles are found only by name, so both methods must agree on the prefixes (PtSt, PtBc,
' PtLn or PtBx plus a two-letter position) and on which branch a given row takes.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports VBBarCode4.BarCode

Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    'コントロールのマーカー(ピクチャーボックス)のフレーム追加時処理
    Private Sub CSMarkerPictureBox_AddNew(ByVal row As DataRow)
        '色(データベースは使用しない)
        Dim wColor As Color = Color.Red
        'コントロール
        Dim wCtrl As PictureBox = CType(row.Item(PD_IMAGEDATAwCtlObj), PictureBox)
        'コントロール名
        Dim wNm As String = wCtrl.Name
        ' The control's Tag must be set, because ToString on a Nothing Tag throws before any
        ' handle exists. This text is later copied into the Tag of each handle created here.
        Dim wCtlTag As String = wCtrl.Tag.ToString
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        'ピクチャーボックスのサイズの取得
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        Dim wPicX As Integer = wCtrl.Left       'ピクチャーボックスのX座標(左上隅)
        Dim wPicY As Integer = wCtrl.Top        'ピクチャーボックスのY座標(左上隅)
        ' Right and Bottom equal Left + Width and Top + Height, so handles placed from them sit on
        ' the outer right and bottom edges of the control.
        Dim wPicR As Integer = wCtrl.Right      'ピクチャーボックスのX座標(右下隅)
        Dim wPicB As Integer = wCtrl.Bottom     'ピクチャーボックスのY座標(右下隅)
        Dim wPicW As Integer = wCtrl.Width      'ピクチャーボックスの幅
        Dim wPicH As Integer = wCtrl.Height     'ピクチャーボックスの高さ
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        'マーカーの位置
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        Dim wMkrX As Integer = 0            'マーカーの位置(X座標)
        Dim wMkrY As Integer = 0            'マーカーの位置(Y座標)
        ' wMkrX and wMkrY are used only by the two-handle barcode layout. wMaX and wMaY are the
        ' shared edge-midpoint positions for every eight-handle layout.
        Dim wMaX As Integer = 0             'マーカーの位置(マーカーの中央のX座標)
        Dim wMaY As Integer = 0             'マーカーの位置(マーカーの中央のY座標)

        ' Used only when the type code matches no handle layout and existing handles are being
        ' cleared.
        Dim wNmAry() As String
        Dim wObj As PictureBox = Nothing    'マーカーのコントロール
        ' Collects the name of each handle created in this call, each followed by ';'. It stays
        ' empty when no handle is made, and then the styling pass is skipped.
        Dim wPtCtrlNm As String = ""
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        'バーコードの処理
        Dim intBrType As Integer = CInt(row.Item(PD_IMAGEDATA_TYPE))
        ' Type codes 0–5 and 21–29 take the barcode path, 7 the graphic path, and 11 or 12 the box
        ' path. Any other value creates no handles and instead disposes existing handles.
        If intBrType = 0 OrElse
            intBrType = 1 OrElse
            intBrType = 2 OrElse
            intBrType = 3 OrElse
            intBrType = 4 OrElse
            intBrType = 5 OrElse
            (21 <= intBrType AndAlso intBrType <= 29) Then '2次元バーコード

            ' Only when ImgBarType is 0 and the alignment code is below 4 does a barcode get the
            ' two-handle PtSt set, which allows resizing along one axis. Every other barcode gets
            ' the full eight-handle PtBc set.
            If CByte(row.Item("ImgBarType")) = 0 AndAlso CByte(row.Item(PD_IMAGEDATA_ALIGN)) < 4 Then
                'バーコードの場合は垂直位置で配置するかのような処理を行う

                Select Case CInt(row.Item(PD_IMAGEDATA_KAKUDO))
                    ' At 90 or 270 degrees the two handles go on the top and bottom edges with a
                    ' north-south cursor. Any other angle, including 0 and 180, puts them on the
                    ' left and right edges.
                    Case 90, 270
                        ' Centres the 4-pixel handle on the control's horizontal midpoint.
                        ' Example: Left 100 and Width 50 give 100 + 46 × 0.5 = 123, so the handle
                        ' spans x 123 to 127 around the midpoint 125. CInt rounds halves to even,
                        ' so Width 51 gives 123.5 → 124.
                        wMkrX = CInt(wPicX + (wPicW - 4) * 0.5F)
                        'マーカー
                        wObj = New PictureBox
                        ' Setting Parent adds the handle to S_MAINPICTUREBOX.Controls. The styling
                        ' pass below and CSMarkerPictureBox_Delete both look it up there by name.
                        wObj.Parent = Me.S_MAINPICTUREBOX
                        ' CSMarkerPictureBox_Delete rebuilds this exact string from the row's
                        ' CtlName, so it finds the handle only if CtlName equals the control's
                        ' Name.
                        wObj.Name = "PtStTC" & wNm
                        ' Top − 2 makes the 4-pixel handle straddle the top edge, two pixels
                        ' outside the control and two inside.
                        wObj.Bounds = New Rectangle(wMkrX, wPicY - 2, 4, 4)
                        wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
                        ' The trailing ';' on each name is stripped as a whole before splitting in
                        ' the styling pass.
                        wPtCtrlNm &= (wObj.Name & ";")

                        'マーカー
                        wObj = New PictureBox
                        wObj.Parent = Me.S_MAINPICTUREBOX
                        wObj.Name = "PtStBC" & wNm
                        ' Bottom − 2 centres this handle on the bottom edge, mirroring the top
                        ' handle at the same x.
                        wObj.Bounds = New Rectangle(wMkrX, wPicB - 2, 4, 4)
                        wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
                        wPtCtrlNm &= (wObj.Name & ";")
                    Case Else
                        ' Centres the handle vertically. Example: Top 20 and Height 30 give 20 +
                        ' 26 × 0.5 = 33, so the handle spans y 33 to 37 around the midpoint 35.
                        wMkrY = CInt(wPicY + (wPicH - 4) * 0.5)
                        'マーカー
                        wObj = New PictureBox
                        wObj.Parent = Me.S_MAINPICTUREBOX
                        wObj.Name = "PtStCL" & wNm
                        ' Left − 2 straddles the left edge, and the SizeWE cursor marks a
                        ' horizontal-only resize.
                        wObj.Bounds = New Rectangle(wPicX - 2, wMkrY, 4, 4)
                        wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
                        wPtCtrlNm &= (wObj.Name & ";")

                        'マーカー
                        wObj = New PictureBox
                        wObj.Parent = Me.S_MAINPICTUREBOX
                        wObj.Name = "PtStCR" & wNm
                        ' Right − 2 straddles the right edge at the same vertical position as the
                        ' left handle.
                        wObj.Bounds = New Rectangle(wPicR - 2, wMkrY, 4, 4)
                        wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
                        wPtCtrlNm &= (wObj.Name & ";")
                End Select

            Else
                ' Eight-handle layout: corners at each edge coordinate minus 2, edge midpoints at
                ' wMaX or wMaY. Example: Left 10, Top 20, Width 100, Height 30 put the corners at
                ' x 8 or 108 and y 18 or 48, with the midpoint handles at x 58 and y 33.
                wMaX = CInt(wPicX + (wPicW - 4) * 0.5)      'マーカーの位置(マーカーの中央のX座標)
                wMaY = CInt(wPicY + (wPicH - 4) * 0.5)      'マーカーの位置(マーカーの中央のY座標)
                '左上
                wObj = New PictureBox
                wObj.Parent = Me.S_MAINPICTUREBOX
                wObj.Name = "PtBcTL" & wNm
                wObj.Bounds = New Rectangle(wPicX - 2, wPicY - 2, 4, 4)
                ' Cursors follow the diagonal: SizeNWSE for the top-left and bottom-right corners,
                ' SizeNESW for top-right and bottom-left, SizeNS for the top and bottom centres,
                ' and SizeWE for the side centres.
                wObj.Cursor = System.Windows.Forms.Cursors.SizeNWSE
                wPtCtrlNm &= (wObj.Name & ";")
                '上中央
                wObj = New PictureBox
                wObj.Parent = Me.S_MAINPICTUREBOX
                wObj.Name = "PtBcTC" & wNm
                'コントロールのタイプをマーカーに保持
                wObj.Tag = wCtlTag
                wObj.Bounds = New Rectangle(wMaX, wPicY - 2, 4, 4)
                wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
                wPtCtrlNm &= (wObj.Name & ";")
                '上右
                wObj = New PictureBox
                wObj.Parent = Me.S_MAINPICTUREBOX
                wObj.Name = "PtBcTR" & wNm
                wObj.Bounds = New Rectangle(wPicR - 2, wPicY - 2, 4, 4)
                wObj.Cursor = System.Windows.Forms.Cursors.SizeNESW
                wPtCtrlNm &= (wObj.Name & ";")
                '左中央
                wObj = New PictureBox
                wObj.Parent = Me.S_MAINPICTUREBOX
                wObj.Name = "PtBcCL" & wNm
                wObj.Bounds = New Rectangle(wPicX - 2, wMaY, 4, 4)
                wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
                wPtCtrlNm &= (wObj.Name & ";")
                '右中央
                wObj = New PictureBox
                wObj.Parent = Me.S_MAINPICTUREBOX
                wObj.Name = "PtBcCR" & wNm
                wObj.Bounds = New Rectangle(wPicR - 2, wMaY, 4, 4)
                wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
                wPtCtrlNm &= (wObj.Name & ";")
                '左下
                wObj = New PictureBox
                wObj.Parent = Me.S_MAINPICTUREBOX
                wObj.Name = "PtBcBL" & wNm
                wObj.Bounds = New Rectangle(wPicX - 2, wPicB - 2, 4, 4)
                wObj.Cursor = System.Windows.Forms.Cursors.SizeNESW
                wPtCtrlNm &= (wObj.Name & ";")
                '下中央
                wObj = New PictureBox
                wObj.Parent = Me.S_MAINPICTUREBOX
                wObj.Name = "PtBcBC" & wNm
                wObj.Bounds = New Rectangle(wMaX, wPicB - 2, 4, 4)
                wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
                wPtCtrlNm &= (wObj.Name & ";")
                '右下
                wObj = New PictureBox
                wObj.Parent = Me.S_MAINPICTUREBOX
                wObj.Name = "PtBcBR" & wNm
                wObj.Bounds = New Rectangle(wPicR - 2, wPicB - 2, 4, 4)
                wObj.Cursor = System.Windows.Forms.Cursors.SizeNWSE
                wPtCtrlNm &= (wObj.Name & ";")
            End If

            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            'グラフィック処理
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        ElseIf intBrType = 7 Then
            '処理分岐
            Select Case CByte(row.Item(PD_IMAGEDATA_GRAPHICTYPE))
                ' Graphic type 0 gets the PtLn prefix, and every other graphic type gets PtBx.
                ' Positions and cursors are identical; only the prefix differs, and Delete must
                ' choose it from the same field.
                Case 0    '0:罫線
                    ' Convert.ToInt32 on a Double also rounds halves to even, so midpoints match
                    ' those computed with CInt in the barcode branch.
                    wMaX = Convert.ToInt32(wPicX + ((wPicW - 4) * 0.5))     'マーカーの位置(マーカーの中央のX座標)
                    wMaY = Convert.ToInt32(wPicY + ((wPicH - 4) * 0.5))     'マーカーの位置(マーカーの中央のY座標)
                    '左上
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtLnTL" & wNm
                    wObj.Bounds = New Rectangle(wPicX - 2, wPicY - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNWSE
                    wPtCtrlNm &= (wObj.Name & ";")
                    '上中央
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtLnTC" & wNm
                    wObj.Bounds = New Rectangle(wMaX, wPicY - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
                    wPtCtrlNm &= (wObj.Name & ";")
                    '上右
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtLnTR" & wNm
                    wObj.Bounds = New Rectangle(wPicR - 2, wPicY - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNESW
                    wPtCtrlNm &= (wObj.Name & ";")
                    '左中央
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtLnCL" & wNm
                    wObj.Bounds = New Rectangle(wPicX - 2, wMaY, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
                    wPtCtrlNm &= (wObj.Name & ";")
                    '右中央
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtLnCR" & wNm
                    wObj.Bounds = New Rectangle(wPicR - 2, wMaY, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
                    wPtCtrlNm &= (wObj.Name & ";")
                    '左下
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtLnBL" & wNm
                    wObj.Bounds = New Rectangle(wPicX - 2, wPicB - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNESW
                    wPtCtrlNm &= (wObj.Name & ";")
                    '下中央
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtLnBC" & wNm
                    wObj.Bounds = New Rectangle(wMaX, wPicB - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
                    wPtCtrlNm &= (wObj.Name & ";")
                    '右下
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtLnBR" & wNm
                    wObj.Bounds = New Rectangle(wPicR - 2, wPicB - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNWSE
                    wPtCtrlNm &= (wObj.Name & ";")

                ' This set uses the same PtBx prefix as types 11 and 12, so these handles cannot
                ' be told apart by prefix alone.
                Case Else
                    wMaX = Convert.ToInt32(wPicX + ((wPicW - 4) * 0.5))     'マーカーの位置(マーカーの中央のX座標)
                    wMaY = Convert.ToInt32(wPicY + ((wPicH - 4) * 0.5))     'マーカーの位置(マーカーの中央のY座標)
                    '左上
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtBxTL" & wNm
                    wObj.Bounds = New Rectangle(wPicX - 2, wPicY - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNWSE
                    wPtCtrlNm &= (wObj.Name & ";")
                    '上中央
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtBxTC" & wNm
                    wObj.Bounds = New Rectangle(wMaX, wPicY - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
                    wPtCtrlNm &= (wObj.Name & ";")
                    '上右
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtBxTR" & wNm
                    wObj.Bounds = New Rectangle(wPicR - 2, wPicY - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNESW
                    wPtCtrlNm &= (wObj.Name & ";")
                    '左中央
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtBxCL" & wNm
                    wObj.Bounds = New Rectangle(wPicX - 2, wMaY, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
                    wPtCtrlNm &= (wObj.Name & ";")
                    '右中央
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtBxCR" & wNm
                    wObj.Bounds = New Rectangle(wPicR - 2, wMaY, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
                    wPtCtrlNm &= (wObj.Name & ";")
                    '左下
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtBxBL" & wNm
                    wObj.Bounds = New Rectangle(wPicX - 2, wPicB - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNESW
                    wPtCtrlNm &= (wObj.Name & ";")
                    '下中央
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtBxBC" & wNm
                    wObj.Bounds = New Rectangle(wMaX, wPicB - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
                    wPtCtrlNm &= (wObj.Name & ";")
                    '右下
                    wObj = New PictureBox
                    wObj.Parent = Me.S_MAINPICTUREBOX
                    wObj.Name = "PtBxBR" & wNm
                    wObj.Bounds = New Rectangle(wPicR - 2, wPicB - 2, 4, 4)
                    wObj.Cursor = System.Windows.Forms.Cursors.SizeNWSE
                    wPtCtrlNm &= (wObj.Name & ";")
            End Select

        ElseIf intBrType = 11 OrElse
                    intBrType = 12 Then
            ' Types 11 and 12 share the PtBx eight-handle set with non-line graphics, with the
            ' same geometry as every other eight-handle layout.
            wMaX = Convert.ToInt32(wPicX + ((wPicW - 4) * 0.5))     'マーカーの位置(マーカーの中央のX座標)
            wMaY = Convert.ToInt32(wPicY + ((wPicH - 4) * 0.5))     'マーカーの位置(マーカーの中央のY座標)
            '左上
            wObj = New PictureBox
            wObj.Parent = Me.S_MAINPICTUREBOX
            wObj.Name = "PtBxTL" & wNm
            wObj.Bounds = New Rectangle(wPicX - 2, wPicY - 2, 4, 4)
            wObj.Cursor = System.Windows.Forms.Cursors.SizeNWSE
            wPtCtrlNm &= (wObj.Name & ";")
            '上中央
            wObj = New PictureBox
            wObj.Parent = Me.S_MAINPICTUREBOX
            wObj.Name = "PtBxTC" & wNm
            wObj.Bounds = New Rectangle(wMaX, wPicY - 2, 4, 4)
            wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
            wPtCtrlNm &= (wObj.Name & ";")
            '上右
            wObj = New PictureBox
            wObj.Parent = Me.S_MAINPICTUREBOX
            wObj.Name = "PtBxTR" & wNm
            wObj.Bounds = New Rectangle(wPicR - 2, wPicY - 2, 4, 4)
            wObj.Cursor = System.Windows.Forms.Cursors.SizeNESW
            wPtCtrlNm &= (wObj.Name & ";")
            '左中央
            wObj = New PictureBox
            wObj.Parent = Me.S_MAINPICTUREBOX
            wObj.Name = "PtBxCL" & wNm
            wObj.Bounds = New Rectangle(wPicX - 2, wMaY, 4, 4)
            wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
            wPtCtrlNm &= (wObj.Name & ";")
            '右中央
            wObj = New PictureBox
            wObj.Parent = Me.S_MAINPICTUREBOX
            wObj.Name = "PtBxCR" & wNm
            wObj.Bounds = New Rectangle(wPicR - 2, wMaY, 4, 4)
            wObj.Cursor = System.Windows.Forms.Cursors.SizeWE
            wPtCtrlNm &= (wObj.Name & ";")
            '左下
            wObj = New PictureBox
            wObj.Parent = Me.S_MAINPICTUREBOX
            wObj.Name = "PtBxBL" & wNm
            wObj.Bounds = New Rectangle(wPicX - 2, wPicB - 2, 4, 4)
            wObj.Cursor = System.Windows.Forms.Cursors.SizeNESW
            wPtCtrlNm &= (wObj.Name & ";")
            '下中央
            wObj = New PictureBox
            wObj.Parent = Me.S_MAINPICTUREBOX
            wObj.Name = "PtBxBC" & wNm
            wObj.Bounds = New Rectangle(wMaX, wPicB - 2, 4, 4)
            wObj.Cursor = System.Windows.Forms.Cursors.SizeNS
            wPtCtrlNm &= (wObj.Name & ";")
            '右下
            wObj = New PictureBox
            wObj.Parent = Me.S_MAINPICTUREBOX
            wObj.Name = "PtBxBR" & wNm
            wObj.Bounds = New Rectangle(wPicR - 2, wPicB - 2, 4, 4)
            wObj.Cursor = System.Windows.Forms.Cursors.SizeNWSE
            wPtCtrlNm &= (wObj.Name & ";")
        Else
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            '上記以外の場合は、いったんオブジェクトをクリアする
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            Dim wDelNmAry As String = Nothing
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            'マーカーの名前より構成されているオブジェクトを再生成するための対象オブジェクトを特定する
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－　
            For Each ovObj As Control In Me.S_MAINPICTUREBOX.Controls
                ' Controls whose Name is Nothing are neither collected nor disposed.
                If ovObj.Name Is Nothing Then
                    '無処理
                Else
                    ' Comparing a String to Nothing with = treats Nothing as an empty string, so
                    ' controls with an empty name are skipped here.
                    If ovObj.Name.ToString = Nothing Then    '消去不能オブジェクト?
                        Continue For    '対象外
                    Else
                        ' PadRight(4) keeps Substring(0, 4) from throwing on names shorter than
                        ' four characters. Matching uses the prefix alone, so handles belonging to
                        ' every control on the canvas are collected, not only this row's.
                        Select Case ovObj.Name.PadRight(4).Substring(0, 4)
                            Case "PtSt", "PtLn", "PtBx", "PtBc" '必要なマーカーならば
                                ' Each name gets a leading comma. The first comma is dropped
                                ' before splitting, so "PtBxTLa,PtBxTRa" splits into two names.
                                wDelNmAry &= ("," & ovObj.Name.ToString)
                            Case Else
                                '無処理
                        End Select
                    End If
                End If
            Next
            ' Because Nothing equals an empty string here, this block runs only when at least one
            ' handle name was collected.
            If Not (wDelNmAry = Nothing) Then
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                'オブジェクト名がカンマで分割されているので、分割し
                '該当のオブジェクトを消去
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                wDelNmAry = wDelNmAry.Substring(1)
                wNmAry = wDelNmAry.Split(","c)
                ' Names are collected first and disposed afterwards because disposing a control
                ' removes it from Controls. Doing that inside the For Each above would change the
                ' collection while it is being enumerated.
                For nI As Integer = 0 To wNmAry.Length - 1
                    ' Disposing the handle also removes it from S_MAINPICTUREBOX.Controls.
                    Me.S_MAINPICTUREBOX.Controls(wNmAry(nI)).Dispose()
                Next
            End If
        End If
        'マーカー設定
        If "" <> wPtCtrlNm Then
            ' The surrounding check guarantees a non-empty string, so Length − 1 is valid.
            ' Example: "PtStCLa;PtStCRa;" becomes "PtStCLa;PtStCRa" and splits into two names.
            Dim wPcClNm() As String = wPtCtrlNm.Substring(0, wPtCtrlNm.Length - 1).Split(";"c)
            For nI As Integer = 0 To wPcClNm.Length - 1
                ' Each name was created as a child in this call, so the lookup by name finds it.
                ' This single pass styles the handles the same way whichever branch made them.
                With CType(Me.S_MAINPICTUREBOX.Controls.Item(wPcClNm(nI)), PictureBox)
                    'コントロールのタイプをマーカーに保持
                    .Tag = wCtlTag
                    ' The colour is fixed red and is not read from the row.
                    .BackColor = wColor
                    .BorderStyle = BorderStyle.None
                    ' Handlers are attached only to handles newly created in this call, so each
                    ' handle gets one MouseDown and one MouseUp subscription.
                    AddHandler .MouseDown, AddressOf Me.CSMarkerPictureBox_MouseDown
                    AddHandler .MouseUp, AddressOf Me.CSMarkerPictureBox_MouseUp
                    ' Puts the handle first in S_MAINPICTUREBOX's z-order, so it draws above
                    ' sibling controls it overlaps.
                    .BringToFront()
                End With
            Next
        End If
    End Sub

    'コントロールのマーカー(ピクチャーボックス)のフレーム削除時処理
    Private Sub CSMarkerPictureBox_Delete(ByVal row As DataRow)
        'コントロール名
        Dim wCtlNm As String = row.Item("CtlName").ToString
        'マーカー名
        Dim wMkrNm As String = ""
        'バーコードの場合
        Dim intBrType As Integer = CInt(row.Item(PD_IMAGEDATA_TYPE))
        ' Branches on the row's current type fields exactly as CSMarkerPictureBox_AddNew does. If
        ' those fields changed after the handles were created, the names built here may not match
        ' the existing handles.
        If intBrType = 0 OrElse
            intBrType = 1 OrElse
            intBrType = 2 OrElse
            intBrType = 3 OrElse
            intBrType = 4 OrElse
            intBrType = 5 OrElse
            (21 <= intBrType AndAlso intBrType <= 29) Then '2次元バーコード

            ' Same test as at creation: ImgBarType 0 with alignment below 4 means only the two
            ' PtSt handles exist.
            If CByte(row.Item("ImgBarType")) = 0 AndAlso CByte(row.Item(PD_IMAGEDATA_ALIGN)) < 4 Then
                'バーコードの場合は垂直位置で配置するかのような処理を行う
                Select Case CInt(row.Item(PD_IMAGEDATA_KAKUDO))
                    Case 90, 270
                        ' Rebuilds the two top and bottom handle names one at a time and removes
                        ' each that exists.
                        For nI As Integer = 0 To 1
                            Select Case nI
                                Case 0  '上
                                    wMkrNm = "PtStTC" & wCtlNm
                                Case 1  '下
                                    wMkrNm = "PtStBC" & wCtlNm
                            End Select
                            ' ContainsKey makes a missing handle a no-op, so deleting twice, or
                            ' deleting for a control that never had handles, does nothing.
                            If Me.S_MAINPICTUREBOX.Controls.ContainsKey(wMkrNm) Then
                                Me.S_MAINPICTUREBOX.Controls(wMkrNm).Dispose()
                            End If
                        Next
                    Case Else
                        ' Handles the left and right pair created for angles other than 90 and
                        ' 270.
                        For nI As Integer = 0 To 1
                            Select Case nI
                                Case 0  '左
                                    wMkrNm = "PtStCL" & wCtlNm
                                Case 1  '右
                                    wMkrNm = "PtStCR" & wCtlNm
                            End Select
                            If Me.S_MAINPICTUREBOX.Controls.ContainsKey(wMkrNm) Then
                                Me.S_MAINPICTUREBOX.Controls(wMkrNm).Dispose()
                            End If
                        Next
                End Select
            Else
                ' Walks the eight PtBc positions in the same order they are created, from top-left
                ' to bottom-right.
                For nI As Integer = 0 To 7
                    Select Case nI
                        Case 0  '左上
                            wMkrNm = "PtBcTL" & wCtlNm
                        Case 1  '上中央
                            wMkrNm = "PtBcTC" & wCtlNm
                        Case 2  '右上
                            wMkrNm = "PtBcTR" & wCtlNm
                        Case 3  '左中央
                            wMkrNm = "PtBcCL" & wCtlNm
                        Case 4  '右中央
                            wMkrNm = "PtBcCR" & wCtlNm
                        Case 5  '左下
                            wMkrNm = "PtBcBL" & wCtlNm
                        Case 6  '下中央
                            wMkrNm = "PtBcBC" & wCtlNm
                        Case 7  '右下
                            wMkrNm = "PtBcBR" & wCtlNm
                    End Select
                    ' Dispose detaches the handle from S_MAINPICTUREBOX, so a later ContainsKey
                    ' for the same name returns False.
                    If Me.S_MAINPICTUREBOX.Controls.ContainsKey(wMkrNm) Then
                        Me.S_MAINPICTUREBOX.Controls(wMkrNm).Dispose()
                    End If
                Next
            End If
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            'グラフィック処理
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        ElseIf intBrType = 7 Then
            '処理分岐
            Dim wType As Byte = CByte(row.Item(PD_IMAGEDATA_GRAPHICTYPE))
            ' Graphic type 0 maps to PtLn and anything else to PtBx, matching the prefix choice at
            ' creation.
            Select Case wType
                Case 0    '0:罫線
                    For nI As Integer = 0 To 7
                        Select Case nI
                            Case 0  '左上
                                wMkrNm = "PtLnTL" & wCtlNm
                            Case 1  '上中央
                                wMkrNm = "PtLnTC" & wCtlNm
                            Case 2  '右上
                                wMkrNm = "PtLnTR" & wCtlNm
                            Case 3  '左中央
                                wMkrNm = "PtLnCL" & wCtlNm
                            Case 4  '右中央
                                wMkrNm = "PtLnCR" & wCtlNm
                            Case 5  '左下
                                wMkrNm = "PtLnBL" & wCtlNm
                            Case 6  '下中央
                                wMkrNm = "PtLnBC" & wCtlNm
                            Case 7  '右下
                                wMkrNm = "PtLnBR" & wCtlNm
                        End Select
                        If Me.S_MAINPICTUREBOX.Controls.ContainsKey(wMkrNm) Then
                            Me.S_MAINPICTUREBOX.Controls(wMkrNm).Dispose()
                        End If
                    Next
                Case Else
                    ' These names coincide with those used for types 11 and 12, so this loop
                    ' removes the PtBx set whichever of those branches created it.
                    For nI As Integer = 0 To 7
                        Select Case nI
                            Case 0  '左上
                                wMkrNm = "PtBxTL" & wCtlNm
                            Case 1  '上中央
                                wMkrNm = "PtBxTC" & wCtlNm
                            Case 2  '右上
                                wMkrNm = "PtBxTR" & wCtlNm
                            Case 3  '左中央
                                wMkrNm = "PtBxCL" & wCtlNm
                            Case 4  '右中央
                                wMkrNm = "PtBxCR" & wCtlNm
                            Case 5  '左下
                                wMkrNm = "PtBxBL" & wCtlNm
                            Case 6  '下中央
                                wMkrNm = "PtBxBC" & wCtlNm
                            Case 7  '右下
                                wMkrNm = "PtBxBR" & wCtlNm
                        End Select
                        If Me.S_MAINPICTUREBOX.Controls.ContainsKey(wMkrNm) Then
                            Me.S_MAINPICTUREBOX.Controls(wMkrNm).Dispose()
                        End If
                    Next
            End Select
        ElseIf intBrType = 11 OrElse
                    intBrType = 12 Then
            ' Types 11 and 12 remove the same eight PtBx names as non-line graphics.
            For nI As Integer = 0 To 7
                Select Case nI
                    Case 0  '左上
                        wMkrNm = "PtBxTL" & wCtlNm
                    Case 1  '上中央
                        wMkrNm = "PtBxTC" & wCtlNm
                    Case 2  '右上
                        wMkrNm = "PtBxTR" & wCtlNm
                    Case 3  '左中央
                        wMkrNm = "PtBxCL" & wCtlNm
                    Case 4  '右中央
                        wMkrNm = "PtBxCR" & wCtlNm
                    Case 5  '左下
                        wMkrNm = "PtBxBL" & wCtlNm
                    Case 6  '下中央
                        wMkrNm = "PtBxBC" & wCtlNm
                    Case 7  '右下
                        wMkrNm = "PtBxBR" & wCtlNm
                End Select
                If Me.S_MAINPICTUREBOX.Controls.ContainsKey(wMkrNm) Then
                    Me.S_MAINPICTUREBOX.Controls(wMkrNm).Dispose()
                End If
            Next
        Else
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            '上記以外のオブジェクトは、対象コントロール以外の
            '関連するマーカーをクリアする
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            Dim wDelNmAry As String = Nothing
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            'マーカーの名前より構成されているオブジェクトを再生成するための
            '対象オブジェクトを特定する
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            For Each ovObj As Control In Me.S_MAINPICTUREBOX.Controls
                ' Unlike the clearing branch at creation, this branch keeps other controls'
                ' handles and removes only those tied to this row's CtlName.
                If ovObj.Name Is Nothing Then
                    '無処理
                Else
                    ' Only the object control itself is kept. Any other control whose name is a
                    ' six-character "Pt" prefix followed by exactly wCtlNm is disposed, which covers
                    ' every marker name built as prefix plus control name, whatever its prefix.
                    If ovObj.Name.ToString = wCtlNm Then    '消去不能オブジェクト?
                        Continue For    '対象外
                    Else

                        ' Example: for a control named "g3", "PtBxTLg3" (length 8 = 2 + 6) is
                        ' collected. The handle "PtBxTLImg3" of another control also ends with
                        ' "g3", but its length of 10 fails the test.
                        If ovObj.Name.Length = wCtlNm.Length + 6 AndAlso
                            ovObj.Name.StartsWith("Pt", StringComparison.Ordinal) AndAlso
                            ovObj.Name.EndsWith(wCtlNm, StringComparison.Ordinal) Then '必要なマーカーならば
                            wDelNmAry &= ("," & ovObj.Name.ToString)
                        Else
                            '無処理
                        End If
                    End If
                End If
            Next
            ' Nothing compares equal to an empty string here, so nothing is disposed when no
            ' matching name was found.
            If Not (wDelNmAry = Nothing) Then
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                'オブジェクト名がカンマで分割されているので、分割し
                '該当のオブジェクトを消去
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                wDelNmAry = wDelNmAry.Substring(1)
                ' Dropping the leading comma first keeps an empty first element out of the split.
                Dim wNmAry() As String = wDelNmAry.Split(","c)
                For nI As Integer = 0 To wNmAry.Length - 1
                    ' Disposal runs after enumeration ends, so removing handles from Controls
                    ' cannot disturb the For Each above.
                    Me.S_MAINPICTUREBOX.Controls(wNmAry(nI)).Dispose()
                Next
            End If
        End If
    End Sub

End Class
