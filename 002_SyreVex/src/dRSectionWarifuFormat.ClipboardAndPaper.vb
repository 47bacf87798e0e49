' Handles the layout canvas: it registers a newly dropped image item, enables right-click menu
' entries, copies, cuts and pastes selected items, and draws the rulers and paper background. Each
' item is a row of S_DATATABLE_FORMAT that holds its PictureBox in a column. The flags CtlSelect,
' CtlDelete and ImgLock pick which rows each operation touches. Copy and cut fill the shared
' PD_DATATABLE_COPY with positions relative to the group's top-left corner, and paste turns those
' offsets back into new controls. Changing operations call S_REC_UNDOREDO before they alter rows
' and set S_EDITCHECK afterwards.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    '用紙情報


    ''' <summary>
    ''' コントロールが追加されたときに発生
    ''' </summary>
    Private Sub picBox_ControlAdded(sender As Object, e As ControlEventArgs) Handles picBox.ControlAdded
        '画像（写真）が追加されたときに発生

        If e.Control.Name.ToString = Nothing Then Exit Sub
        ' Only controls whose name starts with "DmyPic" go on to be registered; any other added
        ' control leaves the handler before undo or the table is touched.
        If "DmyPic" <> e.Control.Name.Substring(0, 6) Then Exit Sub

        'アンドゥ、リドゥ
        Call S_REC_UNDOREDO()

        '選択されているデータレコードの選択を解除
        Dim R() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' Clears the selection on every unlocked selected row, drops its MouseMove handler and
        ' deletes its marker frame. Selected locked rows keep their selection.
        Dim R_ROW As DataRow
        For Each R_ROW In R
            Dim picCSTRING As PictureBox = R_ROW.Item(PD_IMAGEDATAwCtlObj)
            ' Deselected items lose their MouseMove handler here, and the new item gets one at the
            ' end of this handler.
            RemoveHandler picCSTRING.MouseMove, AddressOf CSFormatPictureBox_MouseMove
            picCSTRING = Nothing
            '選択解除
            R_ROW.Item("CtlSelect") = False
            '枠線削除
            CSMarkerPictureBox_Delete(R_ROW)
        Next

        'スーパーテーブルに挿入
        S_DATATABLE_FORMAT.Rows.Add(PD_ROWFORMAT)

        '挿入されたデータレコード　最終行番号
        Dim CURRENT_DATAROW_NUMBER As Integer = S_DATATABLE_FORMAT.Rows.Count - 1
        '挿入されたデータレコード
        Dim CURRENT_DATAROW As DataRow = S_DATATABLE_FORMAT.Rows(CURRENT_DATAROW_NUMBER)

        '座標補正・リサイズ処理
        Call S_TARGETRESIZE(CURRENT_DATAROW)

        'コントロール生成・座標設定
        Dim CTL_TARGET As PictureBox = CURRENT_DATAROW.Item("CtlObj")
        ' S_TARGETRESIZE has already adjusted the row, so the image position is divided by S_RATE
        ' once here. For example, ImgLeft 40 at S_RATE 2 becomes 20. Running this twice would
        ' halve it again.
        CURRENT_DATAROW.Item("ImgLeft") = CSng(CURRENT_DATAROW.Item("ImgLeft")) / S_RATE
        CURRENT_DATAROW.Item("ImgTop") = CSng(CURRENT_DATAROW.Item("ImgTop")) / S_RATE

        ' The control size is scaled up by S_RATE and written back to CtlWidth/CtlHeight so the
        ' row matches the control. For example, 50x30 at rate 2 becomes 100x60.
        CTL_TARGET.Width = CTL_TARGET.Width * S_RATE
        CTL_TARGET.Height = CTL_TARGET.Height * S_RATE
        CURRENT_DATAROW.Item("CtlWidth") = CTL_TARGET.Width
        CURRENT_DATAROW.Item("CtlHeight") = CTL_TARGET.Height

        ' The marker is created only after the final size has been stored in the row.
        Call CSMarkerPictureBox_AddNew(CURRENT_DATAROW)
        AddHandler CTL_TARGET.MouseDown, AddressOf CSFormatPictureBox_MouseDown                 'マウスダウン時の処理設定
        AddHandler CTL_TARGET.MouseUp, AddressOf CSFormatPictureBox_MouseUp                     'マウスアップ時の処理設定
        AddHandler CTL_TARGET.MouseMove, AddressOf CSFormatPictureBox_MouseMove                 'マウス移動時の処理設定
        AddHandler CTL_TARGET.PreviewKeyDown, AddressOf PS_PreviewKeyDown
        AddHandler CTL_TARGET.KeyUp, AddressOf PS_KeyUp
        ' S_EDITCHECK is raised after add, cut and paste. Copy leaves it unchanged.
        S_EDITCHECK = True
        CTL_TARGET = Nothing
        'ちらつき防止
        Call S_PICTURE_STRING()

    End Sub

    ''' <summary>
    ''' ポップメニュー呼び出し時に発生
    ''' </summary>
    Private Sub popMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles popMenu.Opening

        '帳票区分
        Dim S_SETPOINT_NO As Integer = 0
        '定型項目選択数
        Dim S_FORMATI_NO_SELECT_COUNT As Integer = 0
        '定型項目選択数
        Dim S_FORMATI_NO_SELECT As Integer = 0
        '定型項目位置指定
        Dim S_FORMATI_NO_POINT As Integer = 0
        '定型項目種類数
        Dim S_LABELTYPE As Boolean = False                      'ラベルのみ
        Dim S_IMAGETYPE As Boolean = False                      'バーコード・QR
        Dim S_IMAGETYPE_OTHERS As Boolean = False               'イメージ
        Dim S_IMAGETYPE_BARCODE As Boolean = False              'バーコード
        Dim S_IMAGETYPE_QRCODE As Boolean = False               'QRコード
        Dim S_OTHERSTYPE As Boolean = False
        Dim S_MOVELOCK As Boolean = False                       'ロックされているか否か

        ' Unlike copy and cut, this query also returns locked rows, so a locked selection can be
        ' detected.
        Dim RowS() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlSelect = True")
        Dim item As ToolStripItem
        '選択されている場合
        If RowS.Length > 0 Then
            S_FORMATI_NO_SELECT_COUNT = RowS.Length

            For Each ro In RowS
                'イメージ種類
                Dim S_IMGTYPE As Integer = ro(PD_IMAGEDATA_TYPE)

                ' Type codes: 0 is a plain label, 11 and 12 are barcode or QR, and any other value
                ' counts as an image.
                Select Case S_IMGTYPE
                    Case 0                  'ラベルのみ
                        S_LABELTYPE = True
                    Case 11, 12             'バーコード・QR
                        S_IMAGETYPE = True
                    Case Else               'イメージ
                        S_IMAGETYPE_OTHERS = True
                End Select

                'ロックされている場合
                If CBool(ro(PD_IMAGEDATA_LOCK)) = True Then
                    S_MOVELOCK = True
                    ' When a locked row is found the loop stops, so the type flags cover only the
                    ' rows before it. The lock branch below ignores them anyway.
                    Exit For
                End If

            Next

        End If
        '一つでもロックされている場合
        If S_MOVELOCK = True Then

            ' If any selected item is locked, only the item named "UnLock" stays enabled and every
            ' other entry is disabled.
            For Each item In popMenu.Items
                If "UnLock" = item.Name.ToString Then
                    '解除ようのメニュー
                    item.Enabled = True
                Else
                    item.Enabled = False
                End If
            Next
        Else
            For Each item In popMenu.Items
                item.Enabled = True
            Next

            ' Single selection: Align is off. Font and FontWidth are off for barcode/QR, LabelEdit
            ' is on only for a label and imageSetting only for barcode/QR. For example, one QR
            ' item (type 12) leaves imageSetting enabled and Font, FontWidth, LabelEdit and Align
            ' disabled.
            If S_FORMATI_NO_SELECT_COUNT = 1 Then

                popMenu.Items("Align").Enabled = False

                popMenu.Items("Font").Enabled = If(S_IMAGETYPE Or S_IMAGETYPE_BARCODE, False, True)
                popMenu.Items("FontWidth").Enabled = If(S_IMAGETYPE Or S_IMAGETYPE_BARCODE, False, True)

                popMenu.Items("LabelEdit").Enabled = If(S_LABELTYPE, True, False)
                popMenu.Items("imageSetting").Enabled = If(S_IMAGETYPE, True, False)

            Else
                ' Zero or several selected items land here: Align and every entry except LabelEdit
                ' stay enabled.
                popMenu.Items("Align").Enabled = True

                popMenu.Items("LabelEdit").Enabled = False


            End If

        End If
    End Sub

    ''' <summary>
    ''' ダミーコード設定ダイアログ呼び出し
    ''' </summary>
    Private Sub S_RET_DUMMY()
        ' Shows the dialog modally and disposes it once it has closed.
        Dim S_DUMMYSET As New dSDummy
        S_DUMMYSET.StartPosition = FormStartPosition.CenterParent
        S_DUMMYSET.ShowDialog()
        S_DUMMYSET.Dispose()

    End Sub

    ''' <summary>
    ''' 複写
    ''' </summary>
    Private Sub S_RET_COPY()

        ' Locked rows are left out, so they can never be copied.
        Dim ROWS() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        '選択行一つ以上
        If ROWS.Length = 0 Then Exit Sub

        'クリップボードに
        PD_DATATABLE_COPY = New DataTable
        ' Clone copies only the schema. Rows are then added with their full ItemArray, so each
        ' copy row points at the same PictureBox object as its source.
        PD_DATATABLE_COPY = S_DATATABLE_FORMAT.Clone
        '選択分とりあえずデータをコピー
        For Each ROW In ROWS
            Dim COPY_NEWROW As DataRow = PD_DATATABLE_COPY.NewRow
            COPY_NEWROW.ItemArray = ROW.ItemArray
            Call PD_DATATABLE_COPY.Rows.Add(COPY_NEWROW)
        Next

        '座標を一番小さい値に補正
        Dim MINI_T As Integer = 999999
        ' Both minima start at 999999 and shrink to the smallest Top and Left among the copied
        ' controls.
        Dim MINI_L As Integer = 999999
        For Each ROW As DataRow In PD_DATATABLE_COPY.Rows
            Dim ROW_ctl As PictureBox = ROW.Item(PD_IMAGEDATAwCtlObj)
            If MINI_T > ROW_ctl.Top Then
                MINI_T = ROW_ctl.Top
            End If
            If MINI_L > ROW_ctl.Left Then
                MINI_L = ROW_ctl.Left
            End If
            ROW_ctl = Nothing
        Next
        ' Stores each control's offset from the group's top-left corner so paste keeps the
        ' arrangement. For example, controls at (Left 40, Top 100) and (70, 130) get offsets (0,0)
        ' and (30,30).
        For Each ROW As DataRow In PD_DATATABLE_COPY.Rows
            Dim ROW_ctl As PictureBox = ROW.Item(PD_IMAGEDATAwCtlObj)
            'コントロール情報を変換
            ROW.Item(PD_IMAGEDATAwCtlTop) = ROW_ctl.Top - MINI_T
            ROW.Item(PD_IMAGEDATAwCtlLeft) = ROW_ctl.Left - MINI_L
            ROW_ctl = Nothing
        Next

    End Sub

    ''' <summary>
    ''' 切取
    ''' </summary>
    Private Sub S_RET_CUT()

        ' Same filter as copy: only unlocked, selected, undeleted rows are cut.
        Dim ROWS() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        '選択行一つ以上
        If ROWS.Length = 0 Then Exit Sub

        'アンドゥ、リドゥ
        Call S_REC_UNDOREDO()
        'クリップボードに
        PD_DATATABLE_COPY = New DataTable
        PD_DATATABLE_COPY = S_DATATABLE_FORMAT.Clone
        'データをコピー
        For Each ROW In ROWS
            Dim COPY_NEWROW As DataRow = PD_DATATABLE_COPY.NewRow
            COPY_NEWROW.ItemArray = ROW.ItemArray
            Call PD_DATATABLE_COPY.Rows.Add(COPY_NEWROW)
            '削除処理
            ROW.Item("CtlSelect") = False
            ' The row is not removed. It is flagged CtlDelete, which every Select here filters
            ' out, and its control is hidden.
            ROW.Item("CtlDelete") = True
            CType(ROW.Item(PD_IMAGEDATAwCtlObj), PictureBox).Visible = False
        Next

        '座標を一番小さい値に補正
        Dim MINI_T As Integer = 999999
        Dim MINI_L As Integer = 999999
        ' Offsets are read from the hidden controls, whose Left/Top are still valid after hiding.
        For Each ROW As DataRow In PD_DATATABLE_COPY.Rows
            Dim ROW_ctl As PictureBox = ROW.Item(PD_IMAGEDATAwCtlObj)
            If MINI_T > ROW_ctl.Top Then
                MINI_T = ROW_ctl.Top
            End If
            If MINI_L > ROW_ctl.Left Then
                MINI_L = ROW_ctl.Left
            End If
            ROW_ctl = Nothing
        Next
        For Each ROW As DataRow In PD_DATATABLE_COPY.Rows
            Dim ROW_ctl As PictureBox = ROW.Item(PD_IMAGEDATAwCtlObj)
            'コントロール情報を変換
            ROW.Item(PD_IMAGEDATAwCtlTop) = ROW_ctl.Top - MINI_T
            ROW.Item(PD_IMAGEDATAwCtlLeft) = ROW_ctl.Left - MINI_L
            ROW_ctl = Nothing
        Next
        'ちらつき防止
        Call S_PICTURE_STRING()
        ' Unlike copy, cut changes the layout, so the edit flag is set.
        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' 貼付
    ''' </summary>
    Private Sub S_RET_PASTING()
        ' With nothing selected the anchor stays at (0,0), so pasted items land at their stored
        ' offsets from the canvas origin.
        Dim S_PD_LEFT As Integer = 0
        Dim S_PD_TOP As Integer = 0
        '選択されているレコードを検索
        Dim S_DTROWS() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlSelect = True")
        '選択されている場合　一番下に追加
        If S_DTROWS.Length > 0 Then
            ' The anchor is the selected control with the greatest Bottom: its Left and Bottom.
            ' For example, selected controls with (Left 30, Bottom 120) and (Left 50, Bottom 200)
            ' give the anchor (50,200), placing the paste below them.
            For Each S_DTROW In S_DTROWS
                Dim CtlTarget As PictureBox = S_DTROW.Item(PD_IMAGEDATAwCtlObj)
                If S_PD_TOP < CtlTarget.Bottom Then
                    S_PD_LEFT = CtlTarget.Left
                    S_PD_TOP = CtlTarget.Bottom
                End If
                CtlTarget = Nothing
            Next
        End If

        'アンドゥ、リドゥ
        Call S_REC_UNDOREDO()
        ' New names and tags count up from the current row count, including rows flagged deleted.
        ' With 5 rows and 2 copied items, they become picImg5 and picImg6.
        Dim S_FORMATIMAX As Integer = S_DATATABLE_FORMAT.Rows.Count
        For Each S_DTCOPY As DataRow In PD_DATATABLE_COPY.Rows
            Dim S_DTROW As DataRow = S_DATATABLE_FORMAT.NewRow
            ' Every column is copied from the clipboard row, then the name, tag, positions and
            ' CtlObj are overwritten below for the new control.
            S_DTROW.ItemArray = S_DTCOPY.ItemArray
            Dim S_PICTUREBOX As New PictureBox
            S_PICTUREBOX.Name = "picImg" & S_FORMATIMAX
            S_DTROW.Item("CtlName") = S_PICTUREBOX.Name
            S_PICTUREBOX.Tag = S_FORMATIMAX
            S_DTROW.Item(PD_IMAGEDATAwCtlTag) = S_FORMATIMAX
            'コントロール設定 貼付位置は保留
            '背景
            S_PICTUREBOX.BackColor = Color.Transparent
            ' The pasted position is the anchor plus the stored offset from copy or cut.
            S_PICTUREBOX.Left = S_PD_LEFT + CInt(S_DTCOPY.Item(PD_IMAGEDATAwCtlLeft))
            S_DTROW.Item("CtlLeft") = S_PICTUREBOX.Left

            S_PICTUREBOX.Top = S_PD_TOP + CInt(S_DTCOPY.Item(PD_IMAGEDATAwCtlTop))
            S_DTROW.Item("CtlTop") = S_PICTUREBOX.Top

            ' Converts the pixel position back to paper coordinates minus the margin. For example,
            ' Left 100, PD_PIXELSMM_X 0.25, S_RATE 2 and margin 5 give 100*0.25/2-5 = 7.5.
            S_DTROW.Item("ImgLeft") = ((S_PICTUREBOX.Left * PD_PIXELSMM_X) / S_RATE) - S_PAPERMARGIN_LEFT
            S_DTROW.Item("ImgTop") = ((S_PICTUREBOX.Top * PD_PIXELSMM_Y) / S_RATE) - S_PAPERMARGIN_TOP

            ' Pasted controls are children of S_MAINPICTUREBOX and brought to front so they draw
            ' over its background.
            S_PICTUREBOX.Parent = S_MAINPICTUREBOX
            S_PICTUREBOX.BringToFront()
            S_DTROW.Item("CtlObj") = S_PICTUREBOX
            S_DATATABLE_FORMAT.Rows.Add(S_DTROW)

            ' Pasted controls get no MouseMove handler and no marker, unlike an item added through
            ' picBox_ControlAdded.
            AddHandler S_PICTUREBOX.MouseDown, AddressOf CSFormatPictureBox_MouseDown                 'マウスダウン時の処理設定
            AddHandler S_PICTUREBOX.MouseUp, AddressOf CSFormatPictureBox_MouseUp                  'マウスアップ時の処理設定
            AddHandler S_PICTUREBOX.PreviewKeyDown, AddressOf PS_PreviewKeyDown
            AddHandler S_PICTUREBOX.KeyUp, AddressOf PS_KeyUp
            S_FORMATIMAX = S_FORMATIMAX + 1
        Next
        'ちらつき防止
        Call S_PICTURE_STRING()
        S_EDITCHECK = True

    End Sub

    ''' <summary>
    ''' 用紙 表示
    ''' </summary>
    ''' 
    Private Sub S_PAPERDISPLAY()

        Dim S_DRAW As S_PAGEGRAPHICS = Nothing                        '描画
        ' This font is disposed and replaced with an 8-point one before any drawing.
        Dim S_FONT As New Font("メイリオ", 7)              '目盛り文字
        Dim S_FMT As New StringFormat                           'タイトル設定
        Dim S_RECT As New RectangleF

        Dim S_PAPERMARGIN_X As Single = 0                       '用紙　マージン　左
        Dim S_PAPERMARGIN_Y As Single = 0                       '用紙　マージン　上
        Dim S_PAPERSIZE_W As Single = 0                         '用紙　サイズ　横
        Dim S_PAPERSIZE_H As Single = 0                         '用紙　サイズ　縦

        S_PAPERMARGIN_X = S_PAPERMARGIN_LEFT
        S_PAPERMARGIN_Y = S_PAPERMARGIN_TOP
        S_PAPERSIZE_W = S_PAPERSIZE_WIDTH
        S_PAPERSIZE_H = S_PAPERSIZE_HEIGHT

        '==============================
        '目盛座標設定
        '==============================
        With picGuideY
            ' The canvas is split by an 18-pixel ruler strip: the vertical ruler runs down the
            ' left below the menu, the horizontal ruler runs across the top, and picBox fills the
            ' rest.
            .Left = 0
            .Top = fncMenu.Height + 18
            .Width = 18
            .Height = Me.ClientSize.Height - fncMenu.Height - 18
        End With
        With picGuideX
            .Left = 18
            .Top = fncMenu.Height
            .Width = Me.ClientSize.Width - 18
            .Height = 18
        End With

        With picBox
            .Left = 18
            .Top = fncMenu.Height + 18
            .Width = Me.ClientSize.Width - 18
            .Height = Me.ClientSize.Height - fncMenu.Height - 18
        End With
        '==============================
        '目盛はWindows上MMでは表示されないため、px*1.4で表示
        '==============================
        S_FONT.Dispose()
        S_FONT = New Font("メイリオ", 8)

        '==============================
        '左　目盛設定　判断基準ピクセル
        '==============================
        With picGuideX
            ' The previous ruler bitmap is disposed only after the new one is assigned, so the
            ' PictureBox never holds a disposed image.
            Dim S_OLDIMG As Image = .Image
            .Image = New Bitmap(.Width, .Height)
            If S_OLDIMG IsNot Nothing Then S_OLDIMG.Dispose()
            S_DRAW = Graphics.FromImage(.Image)
        End With

        ' With the page unit in millimetres, the ruler label positions below are in millimetres
        ' times S_RATE.
        S_DRAW.PageUnit = GraphicsUnit.Millimeter
        S_DRAW.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias     'アンチエイリアス設定

        '==============================
        '目盛設定ループ開始
        '==============================
        Dim S_CNT As Integer = CInt((S_PAPERSIZE_W + 50) * 0.1)
        ' One label is drawn per 10 units over the paper width plus 50. For example, width 210
        ' gives CInt(26) = 26 labels at 10, 20 … 260, each multiplied by S_RATE.
        For L = 1 To S_CNT
            ' Two-digit labels are wider, so they move 2 units left instead of 1 to stay centred
            ' on their mark.
            If L < 10 Then
                S_DRAW.DrawString(L.ToString, S_FONT, Brushes.Black, ((L * 10) * S_RATE) - 1, 0)
            Else
                S_DRAW.DrawString(L.ToString, S_FONT, Brushes.Black, ((L * 10) * S_RATE) - 2, 0)
            End If
        Next

        S_DRAW.Dispose()
        '==============================
        '上　目盛設定　判断基準ピクセル
        '==============================
        With picGuideY
            Dim S_OLDIMG As Image = .Image
            .Image = New Bitmap(.Width, .Height)
            If S_OLDIMG IsNot Nothing Then S_OLDIMG.Dispose()
            S_DRAW = Graphics.FromImage(.Image)
        End With
        S_DRAW.PageUnit = GraphicsUnit.Millimeter
        S_DRAW.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias     'アンチエイリアス設定

        '==============================
        '目盛設定ループ開始
        '==============================
        S_CNT = CInt((S_PAPERSIZE_H + 50) * 0.1)
        For L = 1 To S_CNT
            ' The vertical ruler uses the same count from the paper height. Labels under 10 are
            ' inset to x = 1 and wider ones start at x = 0.
            If L < 10 Then
                S_DRAW.DrawString(L.ToString, S_FONT, Brushes.Black, 1, ((L * 10) * S_RATE) - 1.5)
            Else
                S_DRAW.DrawString(L.ToString, S_FONT, Brushes.Black, 0, ((L * 10) * S_RATE) - 1.5)
            End If
        Next

        S_DRAW.Dispose()
        S_FONT.Dispose()

        '==============================
        '背景設定
        '==============================

        '用紙
        Dim S_STRPRINTDATA As String = ""

        With S_MAINPICTUREBOX
            Dim S_OLDBG As Image = .BackgroundImage
            ' Bitmap size in pixels = (paper size + 50) / PD_PIXELSMM_X * S_RATE. For example,
            ' width 210 with 0.25 and rate 1 gives 1040 pixels, the same extra 50 the rulers
            ' cover.
            .BackgroundImage = New Bitmap(CInt(((S_PAPERSIZE_W + 50) / PD_PIXELSMM_X) * S_RATE), CInt(((S_PAPERSIZE_H + 50) / PD_PIXELSMM_Y) * S_RATE))
            If S_OLDBG IsNot Nothing Then S_OLDBG.Dispose()
            'グラフィック設定
            S_DRAW = Graphics.FromImage(.BackgroundImage)
        End With

        S_DRAW.PageUnit = GraphicsUnit.Millimeter

        Dim S_BRUSH As SolidBrush
        ' The whole sheet is first filled with the non-print colour. The paper colour is then
        ' drawn from the margin offset, so the margin strip keeps the non-print colour.
        S_BRUSH = New SolidBrush(PD_PRINTIMAGE_COLOR_NOPRINT)
        S_DRAW.FillRectangle(S_BRUSH, 0, 0, S_PAPERSIZE_WIDTH * S_RATE, S_PAPERSIZE_HEIGHT * S_RATE)
        S_BRUSH.Dispose()
        S_BRUSH = New SolidBrush(PD_PRINTIMAGE_COLOR_PAPER)
        S_DRAW.FillRectangle(S_BRUSH, S_PAPERMARGIN_X * S_RATE, S_PAPERMARGIN_Y * S_RATE, S_PAPERSIZE_W * S_RATE, S_PAPERSIZE_H * S_RATE)

        '印字枠
        Dim S_PEN As Pen = New Pen(PD_PRINTIMAGE_COLOR_GRID, 0.01)

        'グリッド間隔設定
        Dim S_MOVE_PS As Single = 10
        ' Grid lines are every 10 units, scaled by S_RATE to match the ruler labels.
        S_MOVE_PS *= S_RATE

        '縦線
        For I_COUNT As Integer = S_MOVE_PS To S_PAPERSIZE_WIDTH * S_RATE Step S_MOVE_PS
            ' The loop counters are Integer, so a fractional step from a non-integer S_RATE is
            ' rounded to whole units.
            S_DRAW.DrawLine(S_PEN, I_COUNT, 0, I_COUNT, CInt(S_PAPERSIZE_HEIGHT) * S_RATE)
        Next

        '横線
        For J_COUNT As Integer = S_MOVE_PS To S_PAPERSIZE_HEIGHT * S_RATE Step S_MOVE_PS
            S_DRAW.DrawLine(S_PEN, 0, J_COUNT, CInt(S_PAPERSIZE_WIDTH) * S_RATE, J_COUNT)
        Next

        S_DRAW.Dispose()
        ' This disposes the paper-colour brush; the non-print brush was disposed after its fill.
        S_BRUSH.Dispose()
        S_PEN.Dispose()

        ' Puts the background canvas behind its sibling controls inside picBox.
        S_MAINPICTUREBOX.SendToBack()

    End Sub

    ''' <summary>
    ''' フォームリサイズ時発生 範囲の再取得・指定
    ''' </summary>
    Private Sub dRSectionWarifuFormat_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        '最小化の場合
        If FormWindowState.Minimized = FMMain.WindowState Then Exit Sub
        '最小化の場合
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        ' This handler runs only when neither the main form nor this form is minimized.
        Dim S_DRAW As S_PAGEGRAPHICS = Nothing                          '描画
        Dim S_FONT As New Font("メイリオ", 7)              '目盛り文字
        Dim S_PAPERMARGIN_X As Single = 0                       '用紙　マージン　左
        Dim S_PAPERMARGIN_Y As Single = 0                       '用紙　マージン　上
        Dim S_PAPERSIZE_W As Single = 0                       '用紙　サイズ　横
        Dim S_PAPERSIZE_H As Single = 0                       '用紙　サイズ　縦

        S_PAPERMARGIN_X = S_PAPERMARGIN_LEFT
        S_PAPERMARGIN_Y = S_PAPERMARGIN_TOP
        S_PAPERSIZE_W = S_PAPERSIZE_WIDTH
        S_PAPERSIZE_H = S_PAPERSIZE_HEIGHT

        '新しい高さ等を設定する
        With picBox
            ' Only picBox follows the new client size. The ruler strips keep the size set in
            ' S_PAPERDISPLAY, and the paper background is not redrawn.
            .Width = Me.ClientSize.Width - 18
            .Height = Me.ClientSize.Height - 18 - fncMenu.Height
        End With

        '==============================
        '目盛りはWindows上MMでは表示されないため、px*1.4で表示
        '==============================
        S_FONT.Dispose()
        S_FONT = New Font("メイリオ", 8)

        '==============================
        '左　目盛り設定　判断基準ピクセル
        '==============================
        With picGuideX
            ' The rulers are redrawn exactly as in S_PAPERDISPLAY, using each strip's current size
            ' and the current paper size and S_RATE.
            Dim S_OLDIMG As Image = .Image
            .Image = New Bitmap(.Width, .Height)
            If S_OLDIMG IsNot Nothing Then S_OLDIMG.Dispose()
            S_DRAW = Graphics.FromImage(.Image)
        End With

        S_DRAW.PageUnit = GraphicsUnit.Millimeter
        S_DRAW.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias     'アンチエイリアス設定

        '==============================
        '目盛り設定ループ開始
        '==============================
        Dim S_CNT As Integer = CInt((S_PAPERSIZE_W + 50) * 0.1)
        ' The label count is taken again from the paper width, so a change in paper size since the
        ' last draw shows here too.
        For L = 1 To S_CNT
            If L < 10 Then
                S_DRAW.DrawString(L.ToString, S_FONT, Brushes.Black, ((L * 10) * S_RATE) - 1, 0)
            Else
                S_DRAW.DrawString(L.ToString, S_FONT, Brushes.Black, ((L * 10) * S_RATE) - 2, 0)
            End If
        Next

        S_DRAW.Dispose()
        '==============================
        '上　目盛り設定　判断基準ピクセル
        '==============================
        With picGuideY
            Dim S_OLDIMG As Image = .Image
            .Image = New Bitmap(.Width, .Height)
            If S_OLDIMG IsNot Nothing Then S_OLDIMG.Dispose()
            S_DRAW = Graphics.FromImage(.Image)
        End With
        S_DRAW.PageUnit = GraphicsUnit.Millimeter
        S_DRAW.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias     'アンチエイリアス設定

        '==============================
        '目盛り設定ループ開始
        '==============================
        S_CNT = CInt((S_PAPERSIZE_H + 50) * 0.1)
        For L = 1 To S_CNT
            If L < 10 Then
                S_DRAW.DrawString(L.ToString, S_FONT, Brushes.Black, 1, ((L * 10) * S_RATE) - 1.5)
            Else
                S_DRAW.DrawString(L.ToString, S_FONT, Brushes.Black, 0, ((L * 10) * S_RATE) - 1.5)
            End If
        Next

        S_DRAW.Dispose()
        ' Both Graphics objects are disposed after their own ruler, and the font once both are
        ' done.
        S_FONT.Dispose()

    End Sub

End Class
