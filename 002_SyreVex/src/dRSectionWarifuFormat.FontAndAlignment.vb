' Implements the format editor's commands for font, character scaling, position and alignment,
' plus image insertion. All of them work on rows of S_DATATABLE_FORMAT that are selected, not
' deleted and not locked. Each row pairs stored print coordinates (PD_IMAGEDATA_TOP/LEFT,
' converted with PD_PIXELSMM_X/Y and S_RATE) with the on-screen PictureBox in PD_IMAGEDATAwCtlObj
' and its cached control coordinates, and the commands update both together. A command that
' changes data calls S_REC_UNDOREDO before its first change, calls S_PICTURE_STRING once after all
' rows are updated, and then sets S_EDITCHECK. The dialog commands first scan the selection and
' prefill the dialog with a value all rows share, or with a default when the rows differ.
Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

#Region "座標合わせ"

    ''' <summary>
    ''' フォント変更
    ''' </summary>
    Private Sub S_RET_FONT()
        ' Each ...Check flag starts True and is cleared the first time a later row differs from
        ' the first row on that attribute. A cleared flag makes the dialog open with the
        ' PD_FONT_PRINT value for that attribute, or black for the colour, instead of the shared
        ' value.
        Dim bolWork_FontColor As Boolean = True 'チェック用
        '書式情報
        Dim w_Font As Font = PD_FONT_PRINT  'フォント
        Dim w_Font_before As Font = Nothing     'フォント(チェック用)
        Dim w_File As String = ""           'フォントファイル名
        Dim bolFileCheck As Boolean = True  'チェック用
        Dim w_Size As Single = 0            'フォントサイズ
        Dim bolSizeCheck As Boolean = True  'チェック用
        Dim bolFileItalic As Boolean = False
        Dim bolFileItalicCheck As Boolean = True
        Dim bolFileBold As Boolean = False
        Dim bolFileBoldCheck As Boolean = True
        Dim bolFileUndeline As Boolean = False
        Dim bolFileUndelineCheck As Boolean = True
        Dim bolFileStrkeOut As Boolean = False
        Dim bolFileStrkeOutCheck As Boolean = True
        Dim bolFileVartical As Boolean = False
        Dim bolFileVarticalCheck As Boolean = True
        Dim w_Color As Color = Color.Black  'フォント色
        Dim bytTarget() As DataRow          '更新対象レコード

        ' This filter (selected, not deleted, not locked) is the same one used by every command in
        ' this file except image insertion.
        bytTarget = Me.S_DATATABLE_FORMAT.Select("CtlDelete = False" _
                                                  & " And ImgLock = False" _
                                                  & " And CtlSelect = True")

        ' With nothing selected, the dialog is never shown and nothing changes.
        If 0 = bytTarget.Length Then
            Exit Sub
        End If

        For Each wrowImage As DataRow In bytTarget
            ' The first row seeds the reference attributes, with an empty w_File meaning "not yet
            ' seeded". Every later row is only compared against those references.
            w_Font_before = CType(wrowImage(PD_IMAGEDATAwFont), System.Drawing.Font)
            '初回設定またはフォント変更有り判定
            If "" = w_File Then
                'フォントファイル名が未設定の場合
                w_File = w_Font_before.Name
                ' SizeInPoints is used so sizes compare in points whatever unit the stored font
                ' was built with, matching the point-based Font(String, Single) constructor used
                ' below.
                w_Size = w_Font_before.SizeInPoints
                bolFileItalic = w_Font_before.Italic
                bolFileBold = w_Font_before.Bold
                bolFileUndeline = w_Font_before.Underline
                bolFileStrkeOut = w_Font_before.Strikeout
                bolFileVartical = w_Font_before.GdiVerticalFont
                ' The colour lives in its own column, separate from the Font object.
                w_Color = CType(wrowImage(PD_IMAGEDATAwFontColor), Color)
            Else
                'フォントファイル名が既に設定されている場合
                If True = bolFileCheck Then
                    ' Once a flag is False it is never tested again, so a single mismatching row
                    ' decides it.
                    If w_File <> w_Font_before.Name Then
                        bolFileCheck = False
                    End If
                End If

                If True = bolSizeCheck Then
                    If w_Size <> w_Font_before.SizeInPoints Then
                        bolSizeCheck = False
                    End If
                End If

                If True = bolFileItalicCheck Then
                    If bolFileItalic <> w_Font_before.Italic Then
                        bolFileItalicCheck = False
                    End If
                End If

                If True = bolFileBoldCheck Then
                    If bolFileBold <> w_Font_before.Bold Then
                        bolFileBoldCheck = False
                    End If
                End If

                If True = bolFileUndelineCheck Then
                    If bolFileUndeline <> w_Font_before.Underline Then
                        bolFileUndelineCheck = False
                    End If
                End If

                If True = bolFileStrkeOutCheck Then
                    If bolFileStrkeOut <> w_Font_before.Strikeout Then
                        bolFileStrkeOutCheck = False
                    End If
                End If

                If True = bolFileVarticalCheck Then
                    If bolFileVartical <> w_Font_before.GdiVerticalFont Then
                        bolFileVarticalCheck = False
                    End If
                End If

                If True = bolWork_FontColor Then
                    ' Colour is compared the same way; any row with a different colour makes the
                    ' dialog start at black.
                    If w_Color <> CType(wrowImage(PD_IMAGEDATAwFontColor), Color) Then
                        bolWork_FontColor = False
                    End If
                End If
            End If

        Next
        '複数選択画面のフォント定義を変更している場合はデフォルト設定へ。 
        If False = bolFileCheck Then
            ' Example: selected sizes of 10, 10 and 12 clear bolSizeCheck, so the dialog opens at
            ' PD_FONT_PRINT's size while name, styles and colour still show their shared values.
            w_File = PD_FONT_PRINT.Name
        End If

        If False = bolSizeCheck Then
            w_Size = PD_FONT_PRINT.SizeInPoints
        End If

        If False = bolFileItalicCheck Then
            bolFileItalic = PD_FONT_PRINT.Italic
        End If

        If False = bolFileBoldCheck Then
            bolFileBold = PD_FONT_PRINT.Bold
        End If

        If False = bolFileUndelineCheck Then
            bolFileUndeline = PD_FONT_PRINT.Underline
        End If

        If False = bolFileStrkeOutCheck Then
            bolFileStrkeOut = PD_FONT_PRINT.Strikeout
        End If

        If False = bolFileVarticalCheck Then
            bolFileVartical = PD_FONT_PRINT.GdiVerticalFont
        End If

        If False = bolWork_FontColor Then
            w_Color = Color.Black
        End If

        ' The base font carries only family and size. Each shared style flag below is OR'd into
        ' Style one at a time, so several styles combine into one font.
        w_Font = New Font(w_File, w_Size)

        'フォントがない場合
        If "" <> w_File Then
            ' The "@" is stripped so that a vertical font is looked up in PD_FONTARRAY by its base
            ' family name. A missing font only produces a warning; the dialog still opens.
            If False = PD_FONTARRAY.Contains(w_File.Replace("@", "")) Then
                'フォントの設定がありません
                Dim strMsg As PD_XML_MSGBOX_TYPE = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "PopMenu", _
                                                                   "Item" + PF_XMLSTRING_INDEX("Font"), _
                                                                   "MsgBox" + PF_XMLSTRING_INDEX("FontNothing"), _
                                                                   Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' The message text from the XML settings is appended directly after the font name.
                MsgBox(w_File + strMsg.sMSGTEXT, strMsg.sMSGSTYLE, strMsg.sMSGTITLE)
            End If
        End If

        If True = bolFileItalic Then
            '斜体
            w_Font = New Font(w_Font, w_Font.Style Or FontStyle.Italic)
        End If

        If True = bolFileBold Then
            '太字
            w_Font = New Font(w_Font, w_Font.Style Or FontStyle.Bold)
        End If

        If True = bolFileUndeline Then
            '下線
            w_Font = New Font(w_Font, w_Font.Style Or FontStyle.Underline)
        End If

        If True = bolFileStrkeOut Then
            '取り消し線
            w_Font = New Font(w_Font, w_Font.Style Or FontStyle.Strikeout)
        End If

        ' Vertical writing is requested by prefixing "@" to the family name. The font is rebuilt
        ' keeping its size, which is in points because the base font was created in points, and
        ' its accumulated style.
        If True = bolFileVartical Then
            '縦書き
            w_Font = New Font("@" + w_Font.Name, _
                              w_Font.Size, _
                              w_Font.Style)
        End If

        'FontDialogコントロールのインスタンスを作成
        Dim objFontDialog As New FontDialog()

        With objFontDialog
            'FontDialogに色を表示する
            .ShowColor = True
            'FontDialogの初期フォントを設定する
            'FontはSystem.Drawing名前空間にあるので、必要に応じてImportする
            .Font = w_Font
            'FontDialogの初期色を設定する
            .Color = w_Color

            ' Vector fonts are hidden and vertical fonts are listed, so the "@" font built above
            ' can appear as the initial selection.
            .AllowVectorFonts = False
            '縦書きフォントを表示する
            .AllowVerticalFonts = True
            'スクリプトだけでなくすべてのフォントをリスト表示する
            .ScriptsOnly = False
        End With
        'ダイアログを表示する
        If objFontDialog.ShowDialog() <> DialogResult.Cancel Then
            'Add Undo/Redo
            S_REC_UNDOREDO()

            '画面情報の更新値セット
            Dim intCtlLeftBefore As Integer = 0
            Dim intCtlTopBefore As Integer = 0
            ' Undo was recorded before this loop, so one undo restores the previous fonts. Every
            ' selected row gets the single font and colour the dialog returns, including
            ' attributes that were mixed before.
            For Each wrowImage In bytTarget

                '画像データセット。
                wrowImage(PD_IMAGEDATAwFont) = objFontDialog.Font
                ' S_TARGETRESIZE runs before CSMarkerPictureBox_Move so the marker is placed
                ' against the already-resized control.
                wrowImage(PD_IMAGEDATAwFontColor) = objFontDialog.Color    '入力項目の決定


                'リサイズ。対象物の中心値を軸に変更するため中心値を退避
                S_TARGETRESIZE(wrowImage)
                ' 位置指定
                CSMarkerPictureBox_Move(wrowImage)

            Next
            ' S_PICTURE_STRING runs once after all rows are changed, not once per row.
            S_PICTURE_STRING()

            ' S_EDITCHECK marks the layout as modified only when the dialog was accepted.
            S_EDITCHECK = True  '編集チェック
        End If

        ' The dialog is disposed whether it was accepted or cancelled.
        objFontDialog.Dispose()

    End Sub

    ''' <summary>
    ''' 文字間隔変更
    ''' </summary>
    Private Sub S_RET_FONTWIDTH()
        '一般帳票用API
        Dim win_API As New dRSectionWarifuScal      '縮小印字ダイアログ
        'スケール取得
        Dim bolScallist As Boolean = False          '初回設定済み
        ' bolScal stays True only when every selected row has the same PD_IMAGEDATA_SCALING.
        Dim bolScal As Boolean = True               'チェック用
        Dim bolScalok As Boolean = True             'チェック用
        Dim intScal As Integer = -1                 'スケール
        ' The 100 is always replaced by the first row's scaling, because the selection is known
        ' not to be empty when the loop runs.
        Dim intDefScal As Integer = 100             '初期値
        Dim bytTarget() As DataRow                  '更新対象レコード
        Dim intCount As Integer = 0                 'レコードカウント

        bytTarget = Me.S_DATATABLE_FORMAT.Select("CtlDelete = False" _
                                                 & " And ImgLock = False" _
                                                 & " And CtlSelect = True")

        If 0 = bytTarget.Length Then
            Exit Sub
        End If

        For Each wrowImage In bytTarget
            intCount = intCount + 1
            '初回設定済みチェック
            If False = bolScallist Then
                'まだ設定されていない場合
                bolScallist = True
                ' The first row sets the reference scaling. Later rows can only clear bolScal.
                intDefScal = CType(wrowImage(PD_IMAGEDATA_SCALING), Integer)
            Else
                '既に初回設定済みの場合
                If intDefScal <> CType(wrowImage(PD_IMAGEDATA_SCALING), Integer) Then
                    bolScal = False
                End If
            End If

        Next

        '一般帳票用Form
        With win_API
            ' When the scalings differ, CS_SCAL is not set, so the dialog shows its own initial
            ' value.
            If True = bolScal Then
                .CS_SCAL = intDefScal
            End If

            .StartPosition = FormStartPosition.CenterParent

        End With

        ' Only OK applies the change. Cancel or closing the dialog leaves every row untouched.
        If DialogResult.OK = win_API.ShowDialog() Then
            'Add Undo/Redo
            S_REC_UNDOREDO()

            '画面情報の更新値セット
            Dim intCtlLeftBefore As Integer = 0
            Dim intCtlTopBefore As Integer = 0

            For Each wrowImage In bytTarget

                ' One scaling value goes to every selected row. Each row is then resized and its
                ' marker moved, in the same order as the font command.
                wrowImage(PD_IMAGEDATA_SCALING) = win_API.CS_SCAL
                'リサイズ。対象物の中心値を軸に変更するため中心値を退避
                S_TARGETRESIZE(wrowImage)
                ' 位置指定
                CSMarkerPictureBox_Move(wrowImage)
            Next

            S_PICTURE_STRING()

            S_EDITCHECK = True  '編集チェック
        End If

        ' The scaling dialog is disposed on both paths.
        win_API.Dispose()       '編集を終了

    End Sub

    ''' <summary>
    ''' 配置調整
    ''' </summary>
    Private Sub S_RET_POSITIONING()
        Dim bytTarget() As DataRow

        'First->Lastの順番とする
        bytTarget = Me.S_DATATABLE_FORMAT.Select("CtlDelete = False" _
                                                 & " And ImgLock = False" _
                                                 & " And CtlSelect = True")

        If 0 = bytTarget.Length Then
            Exit Sub
        End If

        '位置調整ダイアログにデータを渡す
        Dim i_cnt As Integer = 0
        ' flg_top and flg_left stay True only while every selected row shares the first row's top
        ' or left position.
        Dim flg_top As Boolean = True
        Dim flg_left As Boolean = True
        'イメージ総数チェック用
        Dim Flag_Image As Boolean = False
        'データの値チェック用
        Dim baseLeft As Single = 0
        Dim baseTop As Single = 0

        For Each wrowImage In bytTarget
            i_cnt += 1

            ''帳票サイズないにあるオブジェクトと帳票サイズをチェックする
            baseLeft = CType(wrowImage(PD_IMAGEDATA_LEFT), Single)
            baseTop = CType(wrowImage(PD_IMAGEDATA_TOP), Single)

            'チェックするタイプを設定
            Dim pictype As Integer = CType(wrowImage(PD_IMAGEDATA_TYPE), Integer)

            ' Types 11 and 12 count as images; 11 is the type S_RET_IMAGEADD gives new images.
            If pictype = 11 OrElse _
               pictype = 12 Then
                'あり
                Flag_Image = True
            End If

            ' The first row's position plus the paper margin is stored in the shared
            ' PD_PRINTIMAGE_SET, so the dialog works in margin-inclusive coordinates.
            If 1 = i_cnt Then
                PD_PRINTIMAGE_SET.sRECTTOP = baseTop + Me.S_PAPERMARGIN_TOP
                PD_PRINTIMAGE_SET.sRECTLEFT = baseLeft + Me.S_PAPERMARGIN_LEFT
            Else
                ' Comparisons also include the margin, so they stay consistent with the value
                ' stored from the first row.
                If PD_PRINTIMAGE_SET.sRECTTOP <> baseTop + Me.S_PAPERMARGIN_TOP Then
                    flg_top = False
                End If

                If PD_PRINTIMAGE_SET.sRECTLEFT <> baseLeft + Me.S_PAPERMARGIN_LEFT Then
                    flg_left = False
                End If
            End If
        Next

        '位置は違うチェック
        If False = flg_top Then
            ' -999 tells the dialog that this axis differs across the selection. Example: tops of
            ' 5 and 8 with equal lefts send top -999 and the common left.
            PD_PRINTIMAGE_SET.sRECTTOP = -999
        End If

        If False = flg_left Then
            PD_PRINTIMAGE_SET.sRECTLEFT = -999
        End If

        '複数チェック
        If 1 <> i_cnt Then
            ' csBackImge is True only when exactly one object is selected and it is of type 11 or
            ' 12.
            Flag_Image = False
        End If

        Dim win_API As New dSPoint
        With win_API
            .singlePointLeft = PD_PRINTIMAGE_SET.sRECTLEFT
            .singlePointTop = PD_PRINTIMAGE_SET.sRECTTOP
            ' The dialog receives one tenth of each paper margin value.
            .csMarginTop = Me.S_PAPERMARGIN_TOP * 0.1
            .csMarginLeft = Me.S_PAPERMARGIN_LEFT * 0.1
            .csBackImge = Flag_Image
            ' The dialog's Tag carries this form's caption text.
            .Tag = MyBase.Text
        End With
        'OK = 更新
        '画面での入力チェックはなし
        If DialogResult.OK = win_API.ShowDialog() Then

            S_REC_UNDOREDO()

            ' The control coordinates are computed from the dialog values as entered, before the
            ' margin is subtracted below.
            Dim intTop As Single = win_API.singlePointTop
            Dim intLeft As Single = win_API.singlePointLeft
            Dim intCtlTop As Integer = CInt(intTop / PD_PIXELSMM_Y * Me.S_RATE)
            Dim intCtlLeft As Integer = CInt(intLeft / PD_PIXELSMM_X * Me.S_RATE)

            ' A value still at -999 means the user left that axis alone, so that axis is not
            ' written for any row.
            If Not intTop = -999 Then
                ' The margin is removed here, so the stored top is the value entered in the dialog
                ' less the margin.
                intTop = intTop - Me.S_PAPERMARGIN_TOP
            End If

            If Not intLeft = -999 Then
                intLeft = intLeft - Me.S_PAPERMARGIN_LEFT
            End If

            For Each wrowImage In bytTarget

                If True = CType(wrowImage("CtlSelect"), Boolean) Then

                    ' The control is found by its CtlName among the children of S_MAINPICTUREBOX;
                    ' S_RET_IMAGEADD adds new boxes to that parent.
                    Dim wPic As PictureBox = CType(Me.S_MAINPICTUREBOX.Controls(wrowImage("CtlName").ToString()), PictureBox)

                    ' 「-999」以外の場合
                    If Not intTop = -999 Then
                        ' The stored print top, the live control and the cached control top are
                        ' written together so all three agree.
                        wrowImage(PD_IMAGEDATA_TOP) = intTop
                        '印字位置をコントロールに設定。
                        wPic.Top = intCtlTop
                        wrowImage(PD_IMAGEDATAwCtlTop) = intCtlTop
                    End If

                    If Not intLeft = -999 Then
                        wrowImage(PD_IMAGEDATA_LEFT) = intLeft
                        '印字位置をコントロールに設定。
                        wPic.Left = intCtlLeft
                        wrowImage(PD_IMAGEDATAwCtlLeft) = intCtlLeft
                    End If

                    wPic = Nothing
                    ' 位置指定
                    CSMarkerPictureBox_Move(wrowImage)

                End If


            Next

            ' The rows are redrawn once after every selected object has moved.
            S_PICTURE_STRING()

            S_EDITCHECK = True  '編集チェック

        End If
        win_API.Dispose()
    End Sub

    ''' <summary>
    ''' 上端揃え
    ''' </summary>
    Private Sub S_RET_ALIGNTOP()
        Dim bytTarget() As DataRow
        ' The large starting value ensures the first control's Top replaces it.
        Dim intTarget As Integer = 999999
        Dim singleTarget As Single = 999999
        Dim intCount As Integer = 0

        '対象物を絞る
        bytTarget = Me.S_DATATABLE_FORMAT.Select("CtlDelete = False" _
                                          & " And ImgLock = False" _
                                          & " And CtlSelect = True")

        ' Alignment needs at least two objects; with fewer there is nothing to align to and no
        ' undo is recorded.
        If 2 > bytTarget.Length Then
            Exit Sub
        End If

        'Add Undo/Redo
        S_REC_UNDOREDO()
        '最小値を返す
        For Each wrowImage In bytTarget
            intCount = intCount + 1
            ' The minimum is taken on the on-screen Top. The stored TOP is copied from the same
            ' winning row so both stay consistent, and because the test is strict, the first of
            ' several equal tops wins.
            Dim wPic As PictureBox = CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox)
            '対象物の座標値
            If intTarget > wPic.Top Then
                intTarget = wPic.Top
                singleTarget = CType(wrowImage(PD_IMAGEDATA_TOP), Single)
            End If
            wPic = Nothing
        Next

        For Each wrowImage In bytTarget
            ' Every row, including the reference row, receives the same cached, stored and live
            ' top.
            wrowImage(PD_IMAGEDATAwCtlTop) = intTarget
            wrowImage(PD_IMAGEDATA_TOP) = singleTarget
            CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox).Top = intTarget
        Next

        S_PICTURE_STRING()

        S_EDITCHECK = True  '編集チェック

    End Sub

    ''' <summary>
    ''' 下端揃え
    ''' </summary>
    Private Sub S_RET_ALIGNBOTTOM()
        Dim bytTarget() As DataRow
        ' The maximum bottom starts at 0, so the first control with a positive bottom replaces it.
        Dim intTarget As Integer = 0
        Dim singleTarget As Single = 0
        Dim intCount As Integer = 0

        '対象物を絞る
        bytTarget = Me.S_DATATABLE_FORMAT.Select("CtlDelete = False" _
                                                  & " And ImgLock = False" _
                                                  & " And CtlSelect = True")

        If 2 > bytTarget.Length Then
            Exit Sub
        End If

        'Add Undo/Redo
        S_REC_UNDOREDO()
        '最大値を返す
        For Each wrowImage In bytTarget
            intCount = intCount + 1
            Dim wPic As PictureBox = CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox)
            '対象物の座標値
            If intTarget < (wPic.Top + wPic.Height) Then
                intTarget = wPic.Top + wPic.Height
                ' The stored bottom is built from the winning row's stored TOP plus HEIGHT, in the
                ' same units as the stored values.
                singleTarget = CType(wrowImage(PD_IMAGEDATA_TOP), Single) + CType(wrowImage(PD_IMAGEDATA_HEIGHT), Single)
            End If
            wPic = Nothing
        Next

        For Each wrowImage In bytTarget
            '下端部
            wrowImage(PD_IMAGEDATAwCtlTop) = intTarget - CType(wrowImage(PD_IMAGEDATAwCtlHeight), Integer)
            wrowImage(PD_IMAGEDATA_TOP) = singleTarget - CType(wrowImage(PD_IMAGEDATA_HEIGHT), Single)
            ' The live control is moved to the cached top just written, keeping the two equal.
            CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox).Top = CType(wrowImage(PD_IMAGEDATAwCtlTop), Integer)
        Next

        S_PICTURE_STRING()

        S_EDITCHECK = True  '編集チェック

    End Sub

    ''' <summary>
    ''' 上下等間隔
    ''' </summary>
    Private Sub S_RET_ALIGNUPDOWN()
        Dim bytTarget() As DataRow
        Dim wrowImage As DataRow

        '対象物を絞る
        bytTarget = Me.S_DATATABLE_FORMAT.Select("CtlDelete = False" _
                                                  & " And ImgLock = False" _
                                                  & " And CtlSelect = True")

        ' Equal spacing needs at least three objects, since the outer two define the span.
        If 3 > bytTarget.Length Then
            Exit Sub
        End If

        'Add Undo/Redo
        S_REC_UNDOREDO()
        '配列毎にDataTable
        Dim tblArray As New DataTable
        Dim coladd As New DataColumn("Top", GetType(Integer))   '上部
        coladd.DefaultValue = 0
        tblArray.Columns.Add(coladd)

        coladd = New DataColumn("Bottom", GetType(Integer))     '下部
        coladd.DefaultValue = 0
        tblArray.Columns.Add(coladd)

        coladd = New DataColumn("Height", GetType(Integer))     '高さ
        coladd.DefaultValue = 0
        tblArray.Columns.Add(coladd)

        coladd = New DataColumn("Name", GetType(String))        'リネーム用
        tblArray.Columns.Add(coladd)

        Dim LineCount As Integer = 0
        For Each wrowImage In bytTarget
            Dim wPic As PictureBox = CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox)
            LineCount = LineCount + 1
            'テーブル編集
            S_ROW = tblArray.NewRow
            S_ROW("Top") = wPic.Top
            S_ROW("Height") = wPic.Height
            S_ROW("Bottom") = wPic.Bottom
            S_ROW("Name") = wPic.Name.ToString
            tblArray.Rows.Add(S_ROW)
            wPic = Nothing
        Next
        '1行目を合わせる
        Dim StartTop As Integer = CType(tblArray.Rows(0)("Top"), Integer)
        Dim StartBottom As Integer = CType(tblArray.Rows(0)("Bottom"), Integer)
        Dim TotalHight As Integer = CType(tblArray.Rows(0)("Height"), Integer)
        '高さの合計を計算
        For i = 1 To (tblArray.Rows.Count - 1)

            TotalHight = TotalHight + CType(tblArray.Rows(i)("Height"), Integer)

            If StartTop > CType(tblArray.Rows(i)("Top"), Integer) Then
                '対象物の座標値
                StartTop = CType(tblArray.Rows(i)("Top"), Integer)
            End If

            If StartBottom < CType(tblArray.Rows(i)("Bottom"), Integer) Then
                '対象物の座標値
                StartBottom = CType(tblArray.Rows(i)("Bottom"), Integer)
            End If
        Next
        '間隔を計算
        Dim Interbel As Single = (StartBottom - StartTop - TotalHight)
        ' LineCount is at least 3 here, so the division always runs.
        If ((LineCount - 1) = 0) Then
            '計算用
        Else
            Interbel = Interbel / (LineCount - 1)
        End If

        '並び順変更
        Dim tblArraySort() As DataRow = tblArray.Select("", "Top Asc")
        ' This factor turns a control pixel top back into a stored value before the margin is
        ' subtracted.
        Dim PIXELSMM_Y As Single = PD_PIXELSMM_Y / S_RATE
        ' The loop stops one short of the end, so the object last in Top order keeps its position.
        For i = 0 To (tblArraySort.Length - 2)
            For Each wrowImage In bytTarget
                Dim strName As String = tblArraySort(i)("Name").ToString
                '対象を絞る
                If strName = wrowImage("CtlName").ToString Then
                    wrowImage(PD_IMAGEDATAwCtlTop) = StartTop
                    ' The stored top is derived from the control top with the factor above, minus
                    ' the paper top margin.
                    wrowImage(PD_IMAGEDATA_TOP) = StartTop * PIXELSMM_Y - Me.S_PAPERMARGIN_TOP

                    CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox).Top = StartTop
                    ' CInt rounds the gap on each step, so the per-object rounding can add up
                    ' across many objects.
                    StartTop = StartTop + CInt(Interbel) + CInt(tblArraySort(i)("Height"))
                    Exit For
                End If
            Next
        Next

        S_PICTURE_STRING()

        S_EDITCHECK = True  '編集チェック

    End Sub

    ''' <summary>
    ''' 左端揃え
    ''' </summary>
    Private Sub S_RET_ALIGNLEFT()
        Dim bytTarget() As DataRow
        ' The large starting value ensures the first control's Left replaces it.
        Dim intTarget As Integer = 9999999
        Dim singleTarget As Single = 9999999


        '対象物を絞る
        bytTarget = Me.S_DATATABLE_FORMAT.Select("CtlDelete = False" _
                                          & " And ImgLock = False" _
                                          & " And CtlSelect = True")

        ' At least two objects are needed; otherwise no undo is recorded and nothing moves.
        If 2 > bytTarget.Length Then
            Exit Sub
        End If

        'Add Undo/Redo
        S_REC_UNDOREDO()
        '最小値を返す
        For Each wrowImage In bytTarget
            Dim wPic As PictureBox = CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox)
            '対象物の座標値
            If intTarget > wPic.Left Then
                intTarget = wPic.Left
                ' The stored LEFT comes from the row that has the smallest on-screen Left. Because
                ' the test is strict, the first of equal lefts wins.
                singleTarget = CType(wrowImage(PD_IMAGEDATA_LEFT), Single)
            End If
            wPic = Nothing
        Next

        For Each wrowImage In bytTarget
            '位置を合わせる
            wrowImage(PD_IMAGEDATAwCtlLeft) = intTarget
            wrowImage(PD_IMAGEDATA_LEFT) = singleTarget

            ' Every row, the reference row included, gets the same cached, stored and live left.
            CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox).Left = intTarget
        Next

        S_PICTURE_STRING()

        S_EDITCHECK = True  '編集チェック

    End Sub

    ''' <summary>
    ''' 右端揃え
    ''' </summary>
    Private Sub S_RET_ALIGNRIGHT()
        Dim bytTarget() As DataRow
        ' The maximum right edge starts at 0, so the first control with a positive right edge
        ' replaces it.
        Dim intTarget As Integer = 0
        Dim singleTarget As Single = 0

        '対象物を絞る
        bytTarget = Me.S_DATATABLE_FORMAT.Select("CtlDelete = False " _
                                                  & "and ImgLock = False " _
                                                  & "and CtlSelect = True")

        If 2 > bytTarget.Length Then
            Exit Sub
        End If

        'Add Undo/Redo
        S_REC_UNDOREDO()
        '最大値を返す
        For Each wrowImage In bytTarget
            Dim wPic As PictureBox = CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox)
            '対象物の座標値
            If intTarget < (wPic.Left + wPic.Width) Then
                intTarget = wPic.Left + wPic.Width
                ' The stored right edge is the winning row's stored LEFT plus its stored WIDTH.
                singleTarget = CType(wrowImage(PD_IMAGEDATA_LEFT), Single) + CType(wrowImage(PD_IMAGEDATA_WIDTH), Single)
            End If
            wPic = Nothing
        Next

        For Each wrowImage In bytTarget
            '位置を合わせる
            wrowImage(PD_IMAGEDATAwCtlLeft) = intTarget - CType(wrowImage(PD_IMAGEDATAwCtlWidth), Integer)
            wrowImage(PD_IMAGEDATA_LEFT) = singleTarget - CType(wrowImage(PD_IMAGEDATA_WIDTH), Single)

            CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox).Left = CType(wrowImage(PD_IMAGEDATAwCtlLeft), Integer)

        Next

        S_PICTURE_STRING()

        S_EDITCHECK = True  '編集チェック

    End Sub

    ''' <summary>
    ''' 左右等間隔
    ''' </summary>
    Private Sub S_RET_ALIGNLEFTRIGHT()
        Dim bytTarget() As DataRow
        Dim intCount As Integer = 0

        '対象物を絞る
        bytTarget = Me.S_DATATABLE_FORMAT.Select("CtlDelete = False" _
                                          & " And ImgLock = False" _
                                          & " And CtlSelect = True")

        ' Equal horizontal spacing needs at least three objects.
        If 3 > bytTarget.Length Then
            Exit Sub
        End If

        'Add Undo/Redo
        S_REC_UNDOREDO()
        '配列毎にDataTable

        Dim tblArray As New DataTable
        Dim coladd As New DataColumn("Left", GetType(Integer))
        coladd.DefaultValue = 0
        tblArray.Columns.Add(coladd)

        coladd = New DataColumn("Right", GetType(Integer))
        coladd.DefaultValue = 0
        tblArray.Columns.Add(coladd)

        coladd = New DataColumn("Width", GetType(Integer))
        coladd.DefaultValue = 0
        tblArray.Columns.Add(coladd)

        coladd = New DataColumn("Name", GetType(String))        'リネーム用
        tblArray.Columns.Add(coladd)

        Dim LineCount As Integer = 0
        For Each wrowImage In bytTarget
            Dim wPic As PictureBox = CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox)
            LineCount = LineCount + 1
            'テーブル編集
            S_ROW = tblArray.NewRow
            ' DataRow column lookup ignores case when no other column matches, so "left" writes
            ' the "Left" column.
            S_ROW("left") = wPic.Left
            S_ROW("Right") = wPic.Right
            S_ROW("Width") = wPic.Width
            S_ROW("Name") = wPic.Name.ToString
            tblArray.Rows.Add(S_ROW)
            wPic = Nothing
        Next
        '１行目を合わせる
        Dim StartLeft As Integer = CType(tblArray.Rows(0)("Left"), Integer)
        Dim StartRight As Integer = CType(tblArray.Rows(0)("Right"), Integer)
        ' Despite its name, TotalMargin is the sum of all widths. The loop starts at 0 with a
        ' total of 0, so each width is counted once.
        Dim TotalMargin As Integer = 0
        For i = 0 To (tblArray.Rows.Count - 1)
            '幅の合計を計算
            TotalMargin = TotalMargin + CType(tblArray.Rows(i)("Width"), Integer)
            '最小値を返す
            If StartLeft > CType(tblArray.Rows(i)("Left"), Integer) Then
                '対象物の座標値
                StartLeft = CType(tblArray.Rows(i)("Left"), Integer)
            End If
            '最大値を返す
            If StartRight < CType(tblArray.Rows(i)("Right"), Integer) Then
                '対象物の座標値
                StartRight = CType(tblArray.Rows(i)("Right"), Integer)
            End If
        Next
        '間隔を計算
        Dim Interbel As Single = (StartRight - StartLeft - TotalMargin)
        If ((LineCount - 1) = 0) Then
            '計算用
        Else
            Interbel = Interbel / (LineCount - 1)
        End If
        Dim tblArraySort() As DataRow = tblArray.Select("", "Left Asc")
        Dim strName As String = ""
        Dim PIXELSMM_X As Single = PD_PIXELSMM_X / S_RATE
        ' As with vertical spacing, the object last in Left order is not moved.
        For i = 0 To (tblArraySort.Length - 2)
            '移動
            strName = tblArraySort(i)("Name").ToString
            For Each wrowImage In bytTarget
                '対象を絞る
                If strName = wrowImage("CtlName").ToString Then
                    ' The stored left is derived from the control left via the per-pixel factor,
                    ' minus the paper left margin.
                    wrowImage(PD_IMAGEDATA_LEFT) = StartLeft * PIXELSMM_X - Me.S_PAPERMARGIN_LEFT
                    wrowImage(PD_IMAGEDATAwCtlLeft) = StartLeft
                    CType(wrowImage(PD_IMAGEDATAwCtlObj), PictureBox).Left = StartLeft
                    ' The next left is this object's left plus the rounded gap plus this object's
                    ' own width.
                    StartLeft = StartLeft + CInt(Interbel) + CInt(tblArraySort(i)("Width"))
                    Exit For
                End If
            Next
        Next

        S_PICTURE_STRING()

        S_EDITCHECK = True  '編集チェック

    End Sub

#End Region

#Region "定型メニュー"

    '画像追加
    Private Sub S_RET_IMAGEADD()
        Dim dlg As New OpenFileDialog
        ' The file dialog opens on the user's desktop folder.
        Dim S_FP As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        With dlg
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "イメージファイル(*.bmp,*.jpg,*.png,*.gif)|*.bmp;*.jpg;*.png;*.gif"
            .InitialDirectory = S_FP
        End With

        If DialogResult.Cancel <> dlg.ShowDialog() Then
            Dim wBitMap As Image = Nothing
            Try
                ' Image.FromFile throws OutOfMemoryException for a file that is not a valid image.
                ' The command returns before undo is recorded, so nothing changes; other
                ' exceptions are not caught here.
                wBitMap = Image.FromFile(dlg.FileName.ToString)
            Catch ex As OutOfMemoryException
                Exit Sub
            End Try
            'Add Undo/Redo
            S_REC_UNDOREDO()

            Dim intCtlLeftBefore As Integer = 0
            Dim intImageCount As Integer = 0

            Dim wPictureImg As New BasConst.PC_PRINTIMAGE_CONTEXT
            '動的に作成されたix番目の新しい名前のインスタンスを作成
            Dim wpic As New PictureBox

            '新規追加時の初期位置
            Dim wPoint As New Size(4, 4)
            Dim wColor As Color = Color.Red
            wpic.BackColor = Color.Transparent
            wpic.BorderStyle = BorderStyle.None

            Dim wrowImage As DataRow
            wrowImage = S_DATATABLE_FORMAT.NewRow

            ' Type 11 is one of the two types S_RET_POSITIONING treats as an image.
            wrowImage(PD_IMAGEDATA_TYPE) = 11                                       'イメージタイプ
            wrowImage(PD_IMAGEDATA_DATANO) = 0                                      'データナンバー<7バイト>
            wrowImage(PD_IMAGEDATA_BITMAPFILE) = dlg.FileName.ToString              'ビットマップファイル名<255バイト>
            wrowImage(PD_IMAGEDATA_TOP) = 0                                         '原点からの印字位置（上）<4バイト>
            wrowImage(PD_IMAGEDATA_LEFT) = 0                                        '原点からの印字位置（左）<4バイト>
            wrowImage(PD_IMAGEDATA_GRAPHICTYPE) = 9
            wrowImage(PD_IMAGEDATA_ALIGN) = 6

            ' The paper size divided by PD_PIXELSMM is compared with the bitmap's pixel size. If
            ' the image is larger in either direction, the box takes the full paper size, but the
            ' bitmap dimensions are still stored from its pixels.
            If Me.S_PAPERSIZE_WIDTH / PD_PIXELSMM_X < wBitMap.Size.Width _
               OrElse Me.S_PAPERSIZE_HEIGHT / PD_PIXELSMM_Y < wBitMap.Size.Height Then
                wrowImage(PD_IMAGEDATA_HEIGHT) = Me.S_PAPERSIZE_HEIGHT           '高さ指定<4バイト>
                wrowImage(PD_IMAGEDATA_WIDTH) = Me.S_PAPERSIZE_WIDTH             '幅指定<4バイト>
                wrowImage(PD_IMAGEDATA_BITMAPHEIGHT) = wBitMap.Size.Height * PD_PIXELSMM_Y    'ビットマップの高さ情報（ドット）<4バイト>
                wrowImage(PD_IMAGEDATA_BITMAPWIDTH) = wBitMap.Size.Width * PD_PIXELSMM_X      'ビットマップの幅情報（ドット）<4バイト>
            Else
                ' An image that fits keeps its own size, converted from pixels with PD_PIXELSMM,
                ' and the bitmap dimensions equal that size.
                wrowImage(PD_IMAGEDATA_HEIGHT) = wBitMap.Size.Height * PD_PIXELSMM_Y          '高さ指定<4バイト>
                wrowImage(PD_IMAGEDATA_WIDTH) = wBitMap.Size.Width * PD_PIXELSMM_X            '幅指定<4バイト>
                wrowImage(PD_IMAGEDATA_BITMAPHEIGHT) = wrowImage(PD_IMAGEDATA_HEIGHT)       'ビットマップの高さ情報（ドット）<4バイト>
                wrowImage(PD_IMAGEDATA_BITMAPWIDTH) = wrowImage(PD_IMAGEDATA_WIDTH)       'ビットマップの幅情報（ドット）<4バイト>
            End If

            ' The bitmap is only needed for its size, so it is disposed before the control is
            ' built.
            wBitMap.Dispose()

            ' The control size converts the stored width and height back to screen pixels (value /
            ' PD_PIXELSMM * S_RATE), the same conversion S_RET_POSITIONING uses for coordinates.
            wpic.Size = New Size(CInt(CType(wrowImage(PD_IMAGEDATA_WIDTH), Single) / PD_PIXELSMM_X * Me.S_RATE), CInt(CType(wrowImage(PD_IMAGEDATA_HEIGHT), Single) / PD_PIXELSMM_Y * Me.S_RATE))

            wrowImage(PD_IMAGEDATAwFont) = New Font("メイリオ", 11)     'フォント
            ' The name suffix and tag are the row count before this row is added. Example: with 5
            ' rows the new box is picImg5 with tag 5.
            intImageCount = Me.S_DATATABLE_FORMAT.Rows.Count
            wpic.Name = "picImg" + intImageCount.ToString()
            wrowImage("CtlName") = wpic.Name
            'タグ番号
            wpic.Tag = intImageCount
            wrowImage(PD_IMAGEDATAwCtlTag) = intImageCount

            wpic.BackgroundImageLayout = ImageLayout.Center
            wpic.Location = New Point(0, 0)
            ' Setting Parent adds the box to S_MAINPICTUREBOX.Controls, where S_RET_POSITIONING
            ' later looks it up by name.
            wpic.Parent = Me.S_MAINPICTUREBOX
            wrowImage(PD_IMAGEDATAwCtlObj) = wpic
            ' The cached control coordinates are read after the location is set, so they start at
            ' 0, 0 with the computed size.
            wrowImage(PD_IMAGEDATAwCtlLeft) = wpic.Left
            wrowImage(PD_IMAGEDATAwCtlTop) = wpic.Top
            wrowImage(PD_IMAGEDATAwCtlHeight) = wpic.Height
            wrowImage(PD_IMAGEDATAwCtlWidth) = wpic.Width

            ' The row is added to the table before S_TARGETRESIZE is called on it.
            S_DATATABLE_FORMAT.Rows.Add(wrowImage)
            S_TARGETRESIZE(wrowImage)

            ' These are the same mouse and key handlers the other boxes use, so the new image can
            ' be selected and moved like any existing object.
            AddHandler wpic.MouseDown, AddressOf CSFormatPictureBox_MouseDown
            AddHandler wpic.MouseUp, AddressOf CSFormatPictureBox_MouseUp
            AddHandler wpic.PreviewKeyDown, AddressOf PS_PreviewKeyDown
            AddHandler wpic.KeyUp, AddressOf PS_KeyUp

            ' The layout is redrawn, and then the form is marked as edited.
            S_PICTURE_STRING()

            S_EDITCHECK = True  '編集チェック
        End If

    End Sub

#End Region
#Region "編集メニュー"
#End Region

End Class
