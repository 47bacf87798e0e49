' Lets the user change the font, the width scaling or the position of the print items selected on
' the layout surface, and can align those items to a common top edge. A selected item is a
' RectangleShape in S_SHAPECONTAINER whose Tag is numeric and whose border is Solid; the Tag is
' the index of its record in S_PRINTIMAGE. Each routine first scans the selection to prefill a
' dialog or find a value, then writes the result to every unlocked selected record and its
' rectangle. It then moves or resizes the matching "Move" PictureBox in S_MAINPICTUREBOX, redraws
' through S_RET_PICPRINT and sets S_EDITCHECK.
Imports Microsoft.VisualBasic.PowerPacks

Partial Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

    '***************************************************************************************************
    '　機能：設定（フォント）
    '　引数：なし
    '　戻値：なし
    '***************************************************************************************************
    Private Sub S_RET_FONT()
        Dim LW_FNT As New System.Windows.Forms.FontDialog    'フォント選択
        Dim LW_RECNO1 As Integer
        Dim LW_IDX As Integer
        Dim LW_DAT As Boolean
        Dim LW_FNT_SAMENES As Boolean
        Dim LW_FNTCOL_SAMENES As Boolean
        Dim LW_FNT_DEF As Font
        Dim LW_FNTCOL_DEF As Color
        Dim LW_NUM As Integer

        '初期設定
        LW_FNT_SAMENES = True
        LW_FNTCOL_SAMENES = True
        ' These defaults reach the dialog unchanged when nothing is selected, because LW_DAT then
        ' stays False and both sameness flags stay True.
        LW_FNT_DEF = PD_FONT_PRINT
        LW_FNTCOL_DEF = Color.Black
        LW_NUM = 0

        'フォントと色でイメージ台帳が群になっているか？
        '--- ユーザーコントロールのレコード順没(Zオーダー)処理 START ---------------------
        For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
            ' Selection rule used by every scan in this file: a RectangleShape with a numeric Tag
            ' and a Solid border. Locked records count here, so a locked item with a different
            ' font still clears the sameness flags even though it will not be changed.
            If TypeOf (LR_SHAPE) Is RectangleShape = False Then
                Continue For
            End If
            With LR_SHAPE
                If LR_SHAPE.Tag Is Nothing = True Then
                    '↑処理：タグ情報なしの判定
                    GoTo NextForNEnd
                End If
                If IsNumeric(LR_SHAPE.Tag.ToString) = False Then
                    '↑処理：タグ情報が数値ではない
                    GoTo NextForNEnd
                End If
                If LR_SHAPE.BorderStyle <> System.Drawing.Drawing2D.DashStyle.Solid Then
                    GoTo NextForNEnd
                End If
                LW_NUM = LW_NUM + 1
                LW_RECNO1 = CInt(LR_SHAPE.Tag)
                ' The first selected record sets the reference font and colour, and every later
                ' record is compared against it.
                If LW_DAT = False Then
                    LW_DAT = True
                    LW_FNT_DEF = S_PRINTIMAGE(LW_RECNO1).sFONT
                    LW_FNTCOL_DEF = S_PRINTIMAGE(LW_RECNO1).sFONTCOLOR
                Else
                    ' Is compares object identity, so two separate Font objects with equal
                    ' settings count as different and leave the dialog's font unset.
                    If LW_FNT_DEF Is S_PRINTIMAGE(LW_RECNO1).sFONT = False Then
                        LW_FNT_SAMENES = False
                    End If
                    If LW_FNTCOL_DEF <> S_PRINTIMAGE(LW_RECNO1).sFONTCOLOR Then
                        LW_FNTCOL_SAMENES = False
                    End If
                End If
            End With
NextForNEnd:
        Next

        '************ユーザーコントロールのレコード順没(Zオーダー)処理 END ********************************.

        '・ロック項目を除き、グループを一括変更
        With LW_FNT
            .ShowColor = True
            ' The dialog is prefilled only with values shared by the whole selection; otherwise it
            ' keeps its own default.
            If LW_FNT_SAMENES = True Then
                .Font = LW_FNT_DEF
            End If
            If LW_FNTCOL_SAMENES = True Then
                .Color = LW_FNTCOL_DEF
            End If
            .AllowVectorFonts = False
            .AllowVerticalFonts = True
            .ScriptsOnly = False
        End With

        If LW_FNT.ShowDialog = DialogResult.OK Then
            ' The bitmap exists only to supply a Graphics for MeasureString; with PageUnit set to
            ' Millimeter, measured widths come back in millimetres.
            Dim LW_RIMG As New Bitmap(S_MAINPICTUREBOX.Width * 2, S_MAINPICTUREBOX.Height * 2)
            Dim LW_GRAP As Graphics = Graphics.FromImage(LW_RIMG)
            LW_GRAP.PageUnit = System.Drawing.GraphicsUnit.Millimeter
            Dim LW_TOP As Integer
            Dim LW_LEFT As Integer
            Dim LW_GRP As String
            Dim LR_GRP As String()

            LW_TOP = 0
            LW_LEFT = 0
            LW_GRP = Nothing  'ユーザーコントロールの候補なしセット
            '・ロック項目を除き、グループを一括変更
            For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
                If TypeOf (LR_SHAPE) Is RectangleShape = False Then
                    Continue For
                End If
                With LR_SHAPE
                    If LR_SHAPE.Tag Is Nothing = True Then
                        Continue For
                    End If
                    If IsNumeric(LR_SHAPE.Tag.ToString) = False Then
                        Continue For
                    End If
                    LW_RECNO1 = CInt(LR_SHAPE.Tag)

                    '↓処理：グループ一括設定外の判定
                    If LR_SHAPE.BorderStyle <> System.Drawing.Drawing2D.DashStyle.Solid Then
                        Continue For
                    End If
                    If S_PRINTIMAGE(LW_RECNO1).sLOCK = True Then
                        Continue For
                    End If
                    ' Names are collected with a leading comma, so shapes A and B give ",A,B".
                    LW_GRP = LW_GRP & "," & LR_SHAPE.Name.ToString
                End With
            Next
            ' No unlocked selected item: everything is disposed and the routine ends without
            ' redrawing or marking the form edited.
            If LW_GRP = Nothing Then
                LW_GRAP.Dispose()
                LW_RIMG.Dispose()
                LW_FNT.Dispose()
                Exit Sub
            End If
            ' Dropping the leading comma turns ",A,B" into "A,B", which splits into two names.
            LW_GRP = LW_GRP.Substring(1)
            LR_GRP = LW_GRP.Split(",")

            For LW_IDX = 0 To LR_GRP.Length - 1
                '2023/02/09 複数のカーソルがある時のタグ番号確認する。
                For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
                    If LR_SHAPE.Name Is Nothing Then Continue For
                    If LR_SHAPE.Name = LR_GRP(LW_IDX) Then
                        With CType(LR_SHAPE, RectangleShape)
                            LW_RECNO1 = CInt(.Tag)
                            'ユーザーコントロールのフォントの色を再設定
                            With S_PRINTIMAGE(LW_RECNO1)
                                .sFONT = LW_FNT.Font
                                .sFONTCOLOR = LW_FNT.Color
                                '配置枠設定にフォントの高さを設定する。
                                .sRECTHEIGHT = .sFONT.Height * PD_PIXELSMM_Y
                                .sRECTWIDTH = LW_GRAP.MeasureString(StrDup(.sLENG, "9"c), .sFONT, 5000).Width
                            End With
                            'フォントのサイズから高さを取得(PD_PIXELSMM_Yかを掛けない)
                            '指定されたフォントの高さを枠に設定する。
                            .Height = LW_FNT.Font.Height
                            .Width = S_PRINTIMAGE(LW_RECNO1).sRECTWIDTH / PD_PIXELSMM_X
                            LW_TOP = .Height
                            LW_LEFT = .Width
                            S_NAM = "Move" & .Name.ToString
                        End With
                        ' The companion PictureBox is named "Move" plus the shape name and is
                        ' sized 2 smaller than the rectangle, so 100 by 20 gives 98 by 18. A
                        ' missing control is ignored and the loop goes on.
                        Try
                            With CType(S_MAINPICTUREBOX.Controls(S_NAM), PictureBox)
                                .Size = New Size(LW_LEFT - 2, LW_TOP - 2)
                            End With
                        Catch ex As Exception
                            '移動対象のユーザコントロールが見つかりません
                        End Try
                        Exit For
                    End If
                Next
            Next

            LW_GRAP.Dispose()
            LW_RIMG.Dispose()
            ' The redraw and the edited flag come only after every record in the group has been
            ' updated.
            Call S_RET_PICPRINT()
            S_EDITCHECK = True
        End If
        ' Reached on both Cancel and OK, so the dialog is released either way; the empty-group
        ' path disposes it before its early exit.
        LW_FNT.Dispose()
    End Sub

    '***************************************************************************************************
    '　機能：設定（フォントの幅）
    '　引数：なし
    '　戻値：なし
    '***************************************************************************************************
    Private Sub S_RET_FONTWIDTH()
        Dim LW_SCAL As New dRSectionWarifuScal    '文字サイズ
        Dim LW_RECNO1 As Integer
        Dim LW_IDX As Integer
        Dim LW_DAT As Boolean
        Dim LW_SCAL_SAMENES As Boolean
        Dim LW_SCAL_DEF As Integer
        Dim LW_NUM As Integer

        '初期設定
        LW_SCAL_SAMENES = True
        ' Scaling is a percentage, so 100 means unscaled width; it is also the dialog default when
        ' nothing is selected.
        LW_SCAL_DEF = 100
        LW_NUM = 0

        '単一、複数の判断
        '--- ユーザーコントロールのレコード順没(Zオーダー)処理 START ---------------------
        For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
            If TypeOf (LR_SHAPE) Is RectangleShape = False Then
                Continue For
            End If
            With LR_SHAPE
                If LR_SHAPE.Tag Is Nothing = True Then
                    '↑処理：タグ情報なしの判定
                    GoTo NextForNEnd
                End If
                If IsNumeric(LR_SHAPE.Tag.ToString) = False Then
                    '↑処理：タグ情報が数値ではない
                    GoTo NextForNEnd
                End If
                If LR_SHAPE.BorderStyle <> System.Drawing.Drawing2D.DashStyle.Solid Then
                    GoTo NextForNEnd
                End If
                LW_NUM = LW_NUM + 1
                LW_RECNO1 = CInt(LR_SHAPE.Tag)
                ' Only sSCALING is compared, using the same selection rule as the font scan, with
                ' locked records included.
                If LW_DAT = False Then
                    LW_DAT = True
                    LW_SCAL_DEF = S_PRINTIMAGE(LW_RECNO1).sSCALING
                Else
                    If LW_SCAL_DEF <> S_PRINTIMAGE(LW_RECNO1).sSCALING Then
                        LW_SCAL_SAMENES = False
                    End If
                End If
            End With
NextForNEnd:
        Next

        '・ロック項目を除き、グループを一括変更
        With LW_SCAL
            ' CS_SCAL is prefilled only when every selected record shares one scaling, and the
            ' dialog opens centred on this form.
            If LW_SCAL_SAMENES = True Then
                .CS_SCAL = LW_SCAL_DEF
            End If
            .StartPosition = FormStartPosition.CenterParent
        End With

        If LW_SCAL.ShowDialog = DialogResult.OK Then
            ' Measuring surface as in S_RET_FONT, with millimetre page units.
            Dim LW_RIMG As New Bitmap(S_MAINPICTUREBOX.Width * 2, S_MAINPICTUREBOX.Height * 2)
            Dim LW_GRAP As Graphics = Graphics.FromImage(LW_RIMG)
            LW_GRAP.PageUnit = System.Drawing.GraphicsUnit.Millimeter
            Dim LW_TOP As Integer
            Dim LW_LEFT As Integer
            Dim LW_GRP As String
            Dim LR_GRP As String()

            LW_TOP = 0
            LW_LEFT = 0
            LW_GRP = Nothing  'ユーザーコントロールの候補なしセット
            '・ロック項目を除き、グループを一括変更
            For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
                If TypeOf (LR_SHAPE) Is RectangleShape = False Then
                    Continue For
                End If
                With LR_SHAPE
                    If LR_SHAPE.Tag Is Nothing = True Then
                        Continue For
                    End If
                    If IsNumeric(LR_SHAPE.Tag.ToString) = False Then
                        Continue For
                    End If
                    LW_RECNO1 = CInt(LR_SHAPE.Tag)

                    '↓処理：グループ一括設定外の判定
                    If LR_SHAPE.BorderStyle <> System.Drawing.Drawing2D.DashStyle.Solid Then
                        Continue For
                    End If
                    If S_PRINTIMAGE(LW_RECNO1).sLOCK = True Then
                        Continue For
                    End If
                    LW_GRP = LW_GRP & "," & LR_SHAPE.Name.ToString
                End With
            Next
            ' No unlocked selected item: resources and the dialog are released with no redraw.
            If LW_GRP = Nothing Then
                LW_GRAP.Dispose()
                LW_RIMG.Dispose()
                LW_SCAL.Dispose()
                Exit Sub
            End If
            LW_GRP = LW_GRP.Substring(1)
            LR_GRP = LW_GRP.Split(",")

            For LW_IDX = 0 To LR_GRP.Length - 1
                '2023/02/09 複数のカーソルがある時のタグ番号確認する。
                For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
                    If LR_SHAPE.Name Is Nothing Then Continue For
                    If LR_SHAPE.Name = LR_GRP(LW_IDX) Then
                        With CType(LR_SHAPE, RectangleShape)
                            LW_RECNO1 = CInt(.Tag)
                            With S_PRINTIMAGE(LW_RECNO1)
                                .sSCALING = LW_SCAL.CS_SCAL
                                '配置枠設定にフォントの高さを設定する。
                                .sRECTHEIGHT = .sFONT.Height * PD_PIXELSMM_Y
                                ' The width is the measured nines width times the percentage, so a
                                ' measured 20 at scaling 150 gives 20 × 1.5 = 30. The height is
                                ' recomputed from the unchanged font.
                                .sRECTWIDTH = LW_GRAP.MeasureString(StrDup(.sLENG, "9"c), .sFONT, 5000).Width * (.sSCALING * 0.01!)
                            End With
                            ' Only the width changes on screen. LW_TOP takes the rectangle's
                            ' current height, so the Move box keeps its height minus 2.
                            .Width = S_PRINTIMAGE(LW_RECNO1).sRECTWIDTH / PD_PIXELSMM_X
                            LW_TOP = .Height
                            LW_LEFT = .Width
                            S_NAM = "Move" & .Name.ToString
                        End With
                        Try
                            With CType(S_MAINPICTUREBOX.Controls(S_NAM), PictureBox)
                                .Size = New Size(LW_LEFT - 2, LW_TOP - 2)
                            End With
                        Catch ex As Exception
                            '移動対象のユーザコントロールが見つかりません
                        End Try
                        Exit For
                    End If
                Next
            Next

            LW_GRAP.Dispose()
            LW_RIMG.Dispose()
            Call S_RET_PICPRINT()
            S_EDITCHECK = True
        End If
        LW_SCAL.Dispose()
    End Sub

    '***************************************************************************************************
    '　機能：配置
    '　引数：なし
    '　戻値：なし
    '***************************************************************************************************
    Private Sub S_RET_POSITIONING()
        Dim LW_RECNO1 As Integer
        Dim LW_IDX As Integer
        Dim LW_ITEMCOUNT As Integer
        Dim LW_TOPSAMENES As Boolean
        Dim LW_LEFTSAMENES As Boolean
        Dim LW_CSBACK As Boolean

        ' Counts every selected item, locked or not, to decide whether the selection shares one
        ' top and one left.
        LW_ITEMCOUNT = 0
        LW_TOPSAMENES = True
        LW_LEFTSAMENES = True
        LW_CSBACK = False

        'グループ一括変更の場合の初期値準備
        '--- ユーザーコントロールのレコード順没(Zオーダー)処理 START ---------------------
        For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
            If TypeOf (LR_SHAPE) Is RectangleShape = False Then
                Continue For
            End If
            With LR_SHAPE
                If LR_SHAPE.Tag Is Nothing = True Then
                    '↑処理：タグ情報なしの判定
                    GoTo NextForNEnd
                End If
                If IsNumeric(LR_SHAPE.Tag.ToString) = False Then
                    '↑処理：タグ情報が数値ではない
                    GoTo NextForNEnd
                End If
                If LR_SHAPE.BorderStyle <> System.Drawing.Drawing2D.DashStyle.Solid Then
                    GoTo NextForNEnd
                End If
                LW_ITEMCOUNT = LW_ITEMCOUNT + 1
                LW_RECNO1 = CInt(LR_SHAPE.Tag)
                With S_PRINTIMAGE(LW_RECNO1)
                    If LW_ITEMCOUNT = 1 Then
                        ' The first item seeds PD_PRINTIMAGE_SET with the paper margins added, so
                        ' the dialog shows positions measured from the paper edge rather than from
                        ' the printable area.
                        PD_PRINTIMAGE_SET.sRECTTOP = .sRECTTOP + S_PAPERMARGIN_TOP
                        PD_PRINTIMAGE_SET.sRECTLEFT = .sRECTLEFT + S_PAPERMARGIN_LEFT
                    Else
                        ' The comparison also adds the margins, so the stored record values are
                        ' what is being compared.
                        If PD_PRINTIMAGE_SET.sRECTTOP <> .sRECTTOP + S_PAPERMARGIN_TOP Then LW_TOPSAMENES = False
                        If PD_PRINTIMAGE_SET.sRECTLEFT <> .sRECTLEFT + S_PAPERMARGIN_LEFT Then LW_LEFTSAMENES = False
                    End If
                End With
            End With
NextForNEnd:
        Next

        '↓処理：単一選択時の再設定(条件を満たす場合)
        If LW_TOPSAMENES = False Then PD_PRINTIMAGE_SET.sRECTTOP = -999.0!
        ' -999 marks an axis with mixed values; the same sentinel coming back from the dialog
        ' means that axis is left unchanged.
        If LW_LEFTSAMENES = False Then PD_PRINTIMAGE_SET.sRECTLEFT = -999.0!
        If 1 <> LW_ITEMCOUNT Then
            LW_CSBACK = False
        End If

        Dim LW_CSEACHSET As New dSPoint   '選択アイテムの座標設定ダイアログ
        LW_CSEACHSET.singlePointLeft = PD_PRINTIMAGE_SET.sRECTLEFT     '印刷項目の左座標
        LW_CSEACHSET.singlePointTop = PD_PRINTIMAGE_SET.sRECTTOP       '印刷項目の上座標
        ' The margins are scaled by 0.1 before they go to the dialog.
        LW_CSEACHSET.csMarginTop = S_PAPERMARGIN_TOP * 0.1    '上の余白ミリ指定
        LW_CSEACHSET.csMarginLeft = S_PAPERMARGIN_LEFT * 0.1  '左の余白ミリ指定
        LW_CSEACHSET.csBackImge = LW_CSBACK                   '帳票背景イメージ表示
        ' The dialog receives this form's caption through its Tag.
        LW_CSEACHSET.Tag = Me.Text                               'Tagが画面識別

        If DialogResult.OK = LW_CSEACHSET.ShowDialog Then
            Dim LW_RSINGLE As Single  '上の座標実寸値
            Dim LW_CSSINGLE As Single '左の座標実寸値
            Dim LW_RINT As Integer    '上の座標画面表示値(表示書式方式を統一)
            Dim LW_CSINT As Integer   '左の座標画面表示値
            LW_RSINGLE = LW_CSEACHSET.singlePointTop             '上の座標
            LW_CSSINGLE = LW_CSEACHSET.singlePointLeft           '左の座標
            ' Screen coordinates are derived from the value as entered, before the margin is
            ' removed, so the rectangle sits at its page position scaled by S_RATE.
            LW_RINT = CInt(LW_RSINGLE / PD_PIXELSMM_Y * S_RATE)  '表示用に整数適用
            LW_CSINT = CInt(LW_CSSINGLE / PD_PIXELSMM_X * S_RATE)

            ' Records store positions relative to the margin; for example, top 30 with margin 10
            ' is stored as 20. A -999 axis is not adjusted.
            If LW_RSINGLE <> -999.0! Then
                LW_RSINGLE = LW_RSINGLE - S_PAPERMARGIN_TOP
            End If
            If LW_CSSINGLE <> -999.0! Then
                LW_CSSINGLE = LW_CSSINGLE - S_PAPERMARGIN_LEFT
            End If

            'ユーザーコントロールの候補なしセット
            Dim CsLst As String = Nothing
            Dim CsLstAry() As String
            '2023/02/09 複数のカーソルがある時のタグ番号確認する。
            For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
                If TypeOf (LR_SHAPE) Is RectangleShape = False Then
                    Continue For
                End If
                With LR_SHAPE
                    If .Tag Is Nothing = True Then
                        Continue For
                    End If
                    If IsNumeric(.Tag.ToString) = False Then
                        Continue For
                    End If
                    If LR_SHAPE.BorderStyle <> System.Drawing.Drawing2D.DashStyle.Solid Then
                        Continue For
                    End If
                    LW_RECNO1 = CInt(LR_SHAPE.Tag)
                    '↓処理：グループ一括設定外の判定
                    If S_PRINTIMAGE(LW_RECNO1).sLOCK = True Then
                        Continue For
                    End If
                    CsLst = CsLst & "," & LR_SHAPE.Name.ToString
                End With
            Next
            ' No unlocked selected item: the routine ends with no redraw and no edited flag.
            If CsLst = Nothing Then
                Exit Sub
            End If
            CsLst = CsLst.Substring(1)
            CsLstAry = CsLst.Split(",")
            '処理：メンバーごとの一括処理
            For LW_IDX = 0 To CsLstAry.Length - 1
                '2023/02/09 複数のカーソルがある時のタグ番号確認する。
                For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
                    If LR_SHAPE.Name Is Nothing Then Continue For
                    If LR_SHAPE.Name = CsLstAry(LW_IDX) Then
                        With CType(LR_SHAPE, RectangleShape)
                            LW_RECNO1 = CInt(.Tag)
                            S_NAM = ("Move" & .Name.ToString)
                            ' Each axis is written only when the dialog returned a real value, so
                            ' a group can be moved on one axis while its members keep their own
                            ' positions on the other.
                            If LW_RSINGLE <> -999.0! Then
                                S_PRINTIMAGE(LW_RECNO1).sRECTTOP = LW_RSINGLE
                                .Top = LW_RINT
                            End If
                            If LW_CSSINGLE <> -999.0! Then
                                S_PRINTIMAGE(LW_RECNO1).sRECTLEFT = LW_CSSINGLE
                                .Left = LW_CSINT
                            End If
                        End With
                        Try
                            With CType(S_MAINPICTUREBOX.Controls(S_NAM), PictureBox)
                                ' The Move box is placed one pixel inside the rectangle, matching
                                ' the 2 pixel shrink used when sizing it.
                                .Location = New Point((LW_CSINT + 1), (LW_RINT + 1))
                            End With
                        Catch ex As Exception
                            '移動対象のユーザコントロールが見つかりません
                        End Try
                        Exit For
                    End If
                Next
            Next
            ' Redraw and edited flag follow only after every member has been moved.
            Call S_RET_PICPRINT()
            S_EDITCHECK = True
        End If
    End Sub

    '***************************************************************************************************
    '　機能：配置(天揃え)
    '　引数：なし
    '　戻値：なし
    '***************************************************************************************************
    Private Sub S_RET_ALIGNTOP()
        Dim LW_TOP As Integer
        Dim LW_sRECTTOP As Single
        Dim LW_RECNO1 As Integer
        Dim LW_IDX As Integer
        Dim LW_CSSEL As String
        Dim LW_SELLST() As String

        ' Starts far above any real Top, so the first eligible shape always replaces it.
        LW_TOP = 999999
        LW_CSSEL = Nothing

        '--- ユーザーコントロールのレコード順没(Zオーダー)処理 START ---------------------
        For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
            If TypeOf (LR_SHAPE) Is RectangleShape = False Then
                Continue For
            End If
            With LR_SHAPE
                If LR_SHAPE.Tag Is Nothing = True Then
                    '↑処理：タグ情報なしの判定
                    GoTo NextForNEnd
                End If
                If IsNumeric(LR_SHAPE.Tag.ToString) = False Then
                    '↑処理：タグ情報が数値ではない
                    GoTo NextForNEnd
                End If
                If LR_SHAPE.BorderStyle <> System.Drawing.Drawing2D.DashStyle.Solid Then
                    GoTo NextForNEnd
                End If
                LW_RECNO1 = CInt(LR_SHAPE.Tag)
                ' Locked items are skipped, so they neither join the group nor affect the target
                ' top.
                If S_PRINTIMAGE(LW_RECNO1).sLOCK = True Then
                    GoTo NextForNEnd
                End If
                ' The name is added before the minimum test, so every eligible shape joins the
                ' group. Tops 40, 25 and 60 all join, and LW_TOP ends at 25.
                LW_CSSEL = LW_CSSEL & "," & LR_SHAPE.Name.ToString
                If LW_TOP < CType(LR_SHAPE, RectangleShape).Top Then
                    GoTo NextForNEnd
                End If
                LW_TOP = CType(LR_SHAPE, RectangleShape).Top
            End With
NextForNEnd:
        Next
        '位置情報なし
        If LW_CSSEL = Nothing Then
            ' Nothing eligible: no change and no redraw.
            Exit Sub
        End If
        LW_CSSEL = LW_CSSEL.Substring(1)
        LW_SELLST = LW_CSSEL.Split(",")
        ' Converts the screen top back to a record value: pixels times PD_PIXELSMM_Y divided by
        ' S_RATE, minus the top margin. This is the reverse of the conversion in
        ' S_RET_POSITIONING.
        LW_sRECTTOP = LW_TOP * PD_PIXELSMM_Y / S_RATE - S_PAPERMARGIN_TOP
        For LW_IDX = 0 To LW_SELLST.Length - 1
            '2023/02/09 複数のカーソルがある時のタグ番号確認する。
            For Each LR_SHAPE As Shape In S_SHAPECONTAINER.Shapes
                If LR_SHAPE.Name Is Nothing Then Continue For
                If LR_SHAPE.Name = LW_SELLST(LW_IDX) Then
                    With CType(LR_SHAPE, RectangleShape)
                        LW_RECNO1 = CInt(.Tag)
                        ' Every member gets the same screen top and the same record top, so the
                        ' rectangles and the printed positions stay in step.
                        .Top = LW_TOP
                        S_PRINTIMAGE(LW_RECNO1).sRECTTOP = LW_sRECTTOP
                        'ユーザーコントロール名
                        S_NAM = "Move" & .Name.ToString
                    End With
                    Try
                        With CType(S_MAINPICTUREBOX.Controls(S_NAM), PictureBox)
                            ' Keeps the one pixel inset of the Move box below the rectangle's new
                            ' top; a missing box is ignored.
                            .Top = LW_TOP + 1
                        End With
                    Catch ex As Exception
                        '移動対象のユーザコントロールが見つかりません
                    End Try
                    Exit For
                End If
            Next
        Next
        'PictureBoxに描画
        Call S_RET_PICPRINT()
        ' Marks the layout as edited after the redraw.
        S_EDITCHECK = True
    End Sub

End Class
