' Saves the report layout rows held in S_DATATABLE_FORMAT into the WarifuImage table, and handles
' the form's keyboard and close events. S_RET_SAVE rebuilds WarifuImage from PPImg in the external
' mdb file, then appends one INSERT per live, sized row and clears S_EDITCHECK. The FormClosing
' handler calls it only while S_EDITCHECK is set. PS_KeyUp dispatches key presses to zoom, delete,
' copy, cut, paste, undo and redo routines, and commits arrow-key moves by applying S_SNGMOVEX and
' S_SNGMOVEY to the selected rows and their picture boxes. S_FONTLIST fills PD_FONTARRAY with the
' names of the installed font families.
Imports CodeKind = VBBarCode4.BarCode.CodeKind
Imports VBBarCode4.BarCode
Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    '==============================================================================
    ' 処 理 名：データ保存処理
    ' 処理説明：
    ' 入    力：
    ' 出    力：
    ' 備    考：
    '==============================================================================
    Private Sub S_RET_SAVE()

        Dim 配列参照順 As Integer
        Dim O_FONT As System.Drawing.Font
        Dim intOffset As Integer
        Dim sngPageWidth As Single   '帳票用紙幅
        Dim sngPageHeight As Single    '帳票用紙長さ
        Dim sngMarginLeft As Single        '帳票左余白(X方向)
        Dim sngMarginTop As Single        '帳票上余白(Y方向)
        Dim sngMarginRight As Single            '帳票右余白(X方向)
        Dim sngMarginBottom As Single         '帳票下余白(Y方向)
        Dim R_LEFT As Single
        Dim R_TOP As Single
        Dim R_HEIGHT As Single
        Dim R_SIKI As String
        Dim sngCharPich As Single       'ピッチ
        Dim sngLineSpace As Single      '行間隔
        Dim sngRatioX As Single         'スライド比率Ｘ方向
        Dim sngFontSize As Single
        Dim C_CHECK As Integer
        Dim P_CHECK As Integer
        Dim O_REC As DataRow
        Dim I_CNT As Integer
        Dim sSQLSTRING As String
        Dim sSQLSTRING_VALUES As String
        Dim I_LAYER As Integer
        Dim R_FONT As Integer
        Dim sngFontColor As Integer
        Dim sngMoveX As Single   '移動距離
        Dim sngMoveY As Single   '移動距離
        Dim O_COLOR As System.Drawing.Color

        ' Asks for confirmation through the XML-driven message box. Answering No returns before
        ' the table is touched, and S_EDITCHECK stays as it was. When this is reached from
        ' FormClosing, the form then closes without saving.
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then
            Exit Sub
        End If

        ' WarifuImage is rebuilt on every save. SELECT * INTO copies both the columns and the
        ' current rows of PPImg from the mdb file named by the data folder and mdb name. The
        ' layout rows below are then appended after those copied rows.
        If PF_TABLEEXISTS("WarifuImage", 2, Nothing, False) = False Then
            PD_SQLWORK = "SELECT * INTO WarifuImage FROM PPImg In '" + PD_SYSTEM_SETTING.sDataFolder + PD_SYSTEM_SETTING.sMdbName + ".mdb'"
            Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
            ' The AutoNo identity primary key is added only when the copied table lacks it, so a
            ' PPImg that already carries the column does not cause a duplicate-column error.
            If PF_TABLE_FIELDCHECK("WarifuImage", "AutoNo", 2, Nothing) = False Then
                PD_SQLWORK = "Alter Table WarifuImage add Column AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
            End If
        Else
            ' SELECT INTO cannot target an existing table, so the old WarifuImage is dropped
            ' before it is recreated the same way as in the branch above.
            PD_SQLWORK = "Drop TABLE WarifuImage"
            Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
            PD_SQLWORK = "SELECT * INTO WarifuImage FROM PPImg In '" + PD_SYSTEM_SETTING.sDataFolder + PD_SYSTEM_SETTING.sMdbName + ".mdb'"
            Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
            If PF_TABLE_FIELDCHECK("WarifuImage", "AutoNo", 2, Nothing) = False Then
                PD_SQLWORK = "Alter Table WarifuImage add Column AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY"
                Call PF_EXECUTENONQUERY(PD_SQLWORK, 2, False)
            End If
        End If

        ' The auxiliary connection is opened here if it is closed and is closed again after the
        ' insert loop, so it stays open for every row's INSERT.
        If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then
            PDCONNECTION_HOJYO.Open()
        End If


        '明細フォーマットの保存
        I_LAYER = 0
        ' The column list is built once and reused for every row. Each row's VALUES text must
        ' supply its values in exactly this column order, so adding or moving a column means
        ' editing both this list and the value sequence below.
        sSQLSTRING = "INSERT INTO WarifuImage (ImgSect,ImgTop,ImgLeft,ImgHeight,ImgWidth,ImgFontName,ImgFontSize,ImgType,ImgDataNo,ImgLine,"
        sSQLSTRING += "ImgAlign,ImgHenpei,ImgKakudo,ImgBold,ImgText,ImgColor,ImgPich,ImgHuka,ImgSiki,ImgBarType,ImgBarHeight,ImgBarElementWidth,ImgBarBlackRatio,"
        sSQLSTRING += "ImgBarWidth,ImgBarBarRatio,ImgBarCharGap,ImgBarRotate,ImgBarCheckSet,ImgBarMessageSet,ImgBarCharHeight,ImgBarCharWidth,"
        sSQLSTRING += "ImgBarCode128Start,ImgBarItfShowBearer,ImgBarNw7Checksum,ImgBarFlatHeight,ImgBarStartStop,ImgBarYubinPoint,ImgBarQRModel,ImgBarQRVersion,"
        sSQLSTRING += "ImgBarQRLevel,ImgBarQRMask,ImgFormat,ImgItalic,ImgUnderL,ImgStrike,ImgBmpFile,ImgBmpHeight,ImgBmpWidth,"
        sSQLSTRING += "ImgAutoSet,ImgAutoWidth,ImgAutoLines,ImgAutoBegin,ImgGraphicType,ImgGraphicFill,ImgGraphicLine,ImgGraphicColor,ImgGraphicSlope,ImgLock,ImgZOrder,"
        sSQLSTRING += "ImgTransparent) "
        sSQLSTRING_VALUES = ""

        ' Rows are written in the order they sit in the DataTable. Only rows not marked CtlDelete
        ' are inserted.
        For Each O_REC In S_DATATABLE_FORMAT.Rows

            '削除データは保存しない
            If CBool(O_REC("CtlDelete")) = True Then
                Continue For
            End If

            ' Size filter: a row with zero or negative height or width is skipped. The exception
            ' is type 7 with graphic type 0, which is kept unless both are non-positive. Example:
            ' type 7, graphic 0, height 0, width 50 is saved; type 1 with the same sizes is
            ' skipped.
            If CSng(O_REC(PD_IMAGEDATA_HEIGHT)) <= 0 OrElse CSng(O_REC(PD_IMAGEDATA_WIDTH)) <= 0 Then
                If CInt(O_REC(PD_IMAGEDATA_TYPE)) = 7 AndAlso CInt(O_REC(PD_IMAGEDATA_GRAPHICTYPE)) = 0 Then
                    If CSng(O_REC(PD_IMAGEDATA_HEIGHT)) <= 0 AndAlso CSng(O_REC(PD_IMAGEDATA_WIDTH)) <= 0 Then
                        Continue For
                    End If
                Else
                    Continue For
                End If
            End If

            ' Each row starts a fresh VALUES clause, so no text carries over from the previous
            ' row.
            sSQLSTRING_VALUES = "Values("
            ' A negative top is clamped to 0 and written back into the DataTable row itself, so
            ' the in-memory layout is corrected as well as the saved one.
            If CSng(O_REC(PD_IMAGEDATA_TOP)) < 0 Then
                O_REC(PD_IMAGEDATA_TOP) = 0
            End If
            ' A DBNull section is replaced with 0 before CInt, which would otherwise throw on
            ' DBNull.
            If System.DBNull.Value Is O_REC(PD_IMAGEDATA_SECTION) Then
                O_REC(PD_IMAGEDATA_SECTION) = 0
            End If

            ' Numeric values are joined to the SQL text with the & operator, so they appear as
            ' plain literals in the current culture's number format.
            sSQLSTRING_VALUES += CInt(O_REC(PD_IMAGEDATA_SECTION)) & ","
            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_TOP)) & ","
            ' A negative left is clamped to 0 and stored back into the row, the same way as the
            ' top above.
            If CSng(O_REC(PD_IMAGEDATA_LEFT)) < 0 Then
                O_REC(PD_IMAGEDATA_LEFT) = 0
            End If

            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_LEFT)) & ","
            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_HEIGHT)) & ","
            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_WIDTH)) & ","
            ' The font is held in the row as a Font object. Its name, size and style flags feed
            ' several columns further down.
            O_FONT = CType(O_REC(PD_IMAGEDATAwFont), System.Drawing.Font)
            ' A GDI vertical font is recorded by putting '@' in front of the family name. Single
            ' quotes are doubled in both branches so the name stays one SQL string literal.
            If O_FONT.GdiVerticalFont = True Then
                sSQLSTRING_VALUES += "'@" & O_FONT.Name.Replace("'", "''") & "',"
            Else
                sSQLSTRING_VALUES += "'" & O_FONT.Name.Replace("'", "''") & "',"
            End If
            ' Size is taken from the Font in the font's own unit, not from any row column.
            sSQLSTRING_VALUES += O_FONT.Size & ","
            sSQLSTRING_VALUES += CInt(O_REC(PD_IMAGEDATA_TYPE)) & ","
            sSQLSTRING_VALUES += CInt(O_REC(PD_IMAGEDATA_DATANO)) & ","
            sSQLSTRING_VALUES += CInt(O_REC(PD_IMAGEDATA_LINENO)) & ","
            ' CByte throws OverflowException on values outside 0 to 255. Any such value in a CByte
            ' column ends the save part-way, leaving the rows already inserted in the table.
            sSQLSTRING_VALUES += CByte(O_REC(PD_IMAGEDATA_ALIGN)) & ","
            sSQLSTRING_VALUES += CInt(O_REC("ImgHenpei")) & ","
            sSQLSTRING_VALUES += CInt(O_REC(PD_IMAGEDATA_KAKUDO)) & ","
            ' Boolean values render as the words True or False when joined to the string.
            sSQLSTRING_VALUES += O_FONT.Bold & ","
            sSQLSTRING_VALUES += "'" & O_REC(PD_IMAGEDATA_TEXT).ToString.Replace("'", "''") & "',"
            O_COLOR = CType(O_REC(PD_IMAGEDATAwFontColor), System.Drawing.Color)
            ' The colour is stored as its signed 32-bit ARGB value. For example, opaque red gives
            ' -65536.
            sSQLSTRING_VALUES += O_COLOR.ToArgb & ","
            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_PICH)) & ","
            ' ImgHuka holds the begin and end strings joined by "/~/". For example, "(" and ")"
            ' become "(/~/)". Anything reading the column must split on that same separator.
            sSQLSTRING_VALUES += "'" & O_REC(PD_IMAGEDATAwStringBegin).ToString.Replace("'", "''") & "/~/" & O_REC(PD_IMAGEDATAwStringEnd).ToString.Replace("'", "''") & "',"
            sSQLSTRING_VALUES += "'" & O_REC(PD_IMAGEDATA_SIKI).ToString.Replace("'", "''") & "',"
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarType")) & ","
            sSQLSTRING_VALUES += CSng(O_REC("ImgBarHeight")) & ","

            ' ImgBarElementWidth is first converted as Single. If that throws, it is retried as
            ' Integer before being appended.
            Try
                sSQLSTRING_VALUES += CSng(O_REC("ImgBarElementWidth")) & ","
            Catch ex As Exception
                sSQLSTRING_VALUES += CInt(O_REC("ImgBarElementWidth")) & ","
            End Try
            sSQLSTRING_VALUES += CSng(O_REC("ImgBarBlackRatio")) & ","
            sSQLSTRING_VALUES += CSng(O_REC("ImgBarWidth")) & ","
            sSQLSTRING_VALUES += CSng(O_REC("ImgBarBarRatio")) & ","
            sSQLSTRING_VALUES += CSng(O_REC("ImgBarCharGap")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarRotate")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarCheckSet")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarMessageSet")) & ","
            sSQLSTRING_VALUES += CSng(O_REC("ImgBarCharHeight")) & ","
            sSQLSTRING_VALUES += CSng(O_REC("ImgBarCharWidth")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarCode128Start")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarItfShowBearer")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarNw7Checksum")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarFlatHeight")) & ","
            ' Text columns are quoted, with embedded single quotes doubled.
            sSQLSTRING_VALUES += "'" & O_REC("ImgBarStartStop").ToString.Replace("'", "''") & "',"
            sSQLSTRING_VALUES += CInt(O_REC("ImgBarYubinPoint")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarQRModel")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarQRVersion")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarQRLevel")) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgBarQRMask")) & ","
            sSQLSTRING_VALUES += "'" & O_REC("ImgFormat").ToString.Replace("'", "''") & "',"
            ' Italic, underline and strikeout come from the Font object, like bold above, not from
            ' row columns.
            sSQLSTRING_VALUES += O_FONT.Italic & ","
            sSQLSTRING_VALUES += O_FONT.Underline & ","
            sSQLSTRING_VALUES += O_FONT.Strikeout & ","
            sSQLSTRING_VALUES += "'" & O_REC(PD_IMAGEDATA_BITMAPFILE).ToString.Replace("'", "''") & "',"
            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_BITMAPHEIGHT)) & ","
            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_BITMAPWIDTH)) & ","
            sSQLSTRING_VALUES += CByte(O_REC(PD_IMAGEDATA_AUTOSET)) & ","
            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_AUTOWIDTH)) & ","
            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_AUTOLINES)) & ","
            sSQLSTRING_VALUES += "'" & O_REC("ImgAutoBegin").ToString.Replace("'", "''") & "',"
            sSQLSTRING_VALUES += CByte(O_REC(PD_IMAGEDATA_GRAPHICTYPE)) & ","
            sSQLSTRING_VALUES += CByte(O_REC("ImgGraphicFill")) & ","
            sSQLSTRING_VALUES += CSng(O_REC(PD_IMAGEDATA_GRAPHICLINE)) & ","
            sSQLSTRING_VALUES += CInt(O_REC("ImgGraphicColor")) & ","
            sSQLSTRING_VALUES += CByte(O_REC(PD_IMAGEDATA_GRAPHICSLOPE)) & ","
            sSQLSTRING_VALUES += CBool(O_REC("ImgLock")) & ","
            ' I_LAYER is set to 0 before the loop and never changed, so ImgZOrder is 0 for every
            ' inserted row.
            sSQLSTRING_VALUES += I_LAYER & ","
            sSQLSTRING_VALUES += CBool(O_REC("ImgTransparent")) & ")"
            ' Each row is executed as its own INSERT statement, so rows inserted before a failing
            ' row remain in the table.
            Call PF_EXECUTENONQUERY(sSQLSTRING & sSQLSTRING_VALUES, 2, True)
        Next

        ' Closes the connection only when it is open. An exception thrown inside the loop would
        ' skip this close.
        If PDCONNECTION_HOJYO.State = ConnectionState.Open Then
            PDCONNECTION_HOJYO.Close()
        End If

        ' Clearing the edit flag stops FormClosing from saving again.
        S_EDITCHECK = False

    End Sub
    '==============================================================================
    ' 処 理 名：フォームが閉じるイベントの処理
    ' 処理説明：(03) 終了する。
    ' 入    力：sender.FormClosingEventArgs
    ' 出    力：
    ' 備    考：
    '==============================================================================
    Private Sub dRSectionWarifuFormat_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A zero paper height lets the form close with no save prompt at all.
        If S_PAPERSIZE_HEIGHT = 0 Then
            Exit Sub
        End If

        ' Saving is offered only when an edit has been flagged. Otherwise the form closes
        ' silently.
        If S_EDITCHECK = True Then

            '更新保存処理へ
            S_RET_SAVE()
        End If
    End Sub

    '==============================================================================
    ' 処 理 名：キー入力の処理
    ' 処理説明：方向キーが押された時の処理
    ' 入    力：sender.KeyEventArgs
    ' 出    力：
    ' 備    考：
    '==============================================================================
    Private Sub PS_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Handles key releases for the layout editor. C_CHECK records whether any live row is
        ' selected.
        Dim O_REC As DataRow
        Dim O_RECS() As DataRow
        Dim C_CHECK As Boolean
        C_CHECK = False

        ' The branches select on the key alone. Most of them also require e.Modifiers to equal
        ' Keys.Control exactly, so Ctrl+Shift with the same key does nothing.
        Select Case e.KeyCode
            Case Keys.Subtract
                If e.Modifiers = Keys.Control Then  'Controlキーが押されている
                    '縮小処理
                    If S_RATE > 0.2 Then
                        ' Zoom-out steps S_RATE down by 0.2 only while it is above 0.2. The paper,
                        ' the control sizes and the drawn strings are then refreshed in that
                        ' order.
                        S_RATE -= 0.2
                        Call S_PAPERDISPLAY()
                        Call S_RESIZECONTROL()
                        S_PICTURE_STRING()
                    End If
                End If
            Case Keys.Add
                If e.Modifiers = Keys.Control Then  'Controlキーが押されている
                    '拡大処理
                    If S_RATE < 2 Then
                        ' Zoom-in steps S_RATE up by 0.2 only while it is below 2, with the same
                        ' redraw sequence as zoom-out.
                        S_RATE += 0.2
                        Call S_PAPERDISPLAY()
                        Call S_RESIZECONTROL()
                        S_PICTURE_STRING()
                    End If
                End If
            ' Delete, C and X share a pre-check that at least one non-deleted row is selected.
            ' Without a selection, none of them runs.
            Case Keys.Delete, Keys.C, Keys.X

                ' The scan stops at the first selected live row, since one is enough to allow the
                ' action.
                For Each O_REC In S_DATATABLE_FORMAT.Rows
                    '削除データは処理の対象外
                    If CBool(O_REC("CtlDelete")) = True Then
                        Continue For

                    End If
                    '選択状態でなければ処理の対象外
                    If CBool(O_REC("CtlSelect")) = True Then
                        C_CHECK = True
                        Exit For
                    End If
                Next

                '選択データがあれば処理
                If C_CHECK = True Then
                    ' Delete works with no modifier. Copy and cut run only with Control alone held
                    ' down.
                    If e.KeyCode = Keys.Delete Then
                        '削除処理へ
                        Call S_RET_DELETE()
                    Else
                        If e.Modifiers = Keys.Control Then  'Controlキーが押されている
                            Select Case e.KeyCode
                                Case Keys.C
                                    Call S_RET_COPY()
                                Case Keys.X
                                    Call S_RET_CUT()
                            End Select
                        End If
                    End If
                End If
            Case Keys.V
                If e.Modifiers = Keys.Control Then  'Controlキーが押されている
                    ' Paste runs only after something has been copied or cut, which is when
                    ' PD_DATATABLE_COPY is set.
                    If Not PD_DATATABLE_COPY Is Nothing Then
                        Call S_RET_PASTING()
                    End If
                End If
            Case Keys.Z
                If e.Modifiers = Keys.Control Then  'Controlキーが押されている
                    ' Undo and redo are passed on to S_RET_UNDO and S_RET_REDO with no selection
                    ' check.
                    Call S_RET_UNDO()   '元に戻す
                End If
            Case Keys.Y
                If e.Modifiers = Keys.Control Then  'Controlキーが押されている
                    Call S_RET_REDO()
                End If
            ' An arrow key release commits the pending offsets S_SNGMOVEX and S_SNGMOVEY to the
            ' selection. The key-repeat counter and S_MOV are reset first.
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                '初期化
                S_KEYDOWNCOUNT = 0
                S_MOV = 0.0!   'ＵＤキーの移動距離
                Dim sngRatioX As Single         'スライド比率Ｘ方向
                Dim sngRatioY As Single         'スライド比率Ｙ方向
                ' These ratios convert report coordinates to screen pixels at the current zoom.
                ' For example, PD_PIXELSMM_X = 0.25 and S_RATE = 1 give a ratio of 4, so 10 report
                ' units become 40 pixels.
                sngRatioX = 1 / PD_PIXELSMM_X * S_RATE
                sngRatioY = 1 / PD_PIXELSMM_Y * S_RATE
                Dim R_LEFT As Single
                Dim R_TOP As Single
                Dim P_LEFT As Integer
                Dim P_TOP As Integer
                Dim intLrBef As Integer
                Dim intTbBef As Integer
                Dim sngPrLr As Single
                Dim sngPrTb As Single
                Dim PIB_CONTROL As PictureBox
                Dim I_TYPE As Integer
                R_LEFT = 0
                R_TOP = 0
                P_LEFT = 0
                P_TOP = 0
                intLrBef = 0
                intTbBef = 0
                I_TYPE = 0

                ' Only rows that are not deleted, not locked and selected are moved. Locked items
                ' stay in place even when selected.
                O_RECS = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
                ' With nothing to move, the pending offsets are discarded so they cannot be
                ' applied to a later selection.
                If O_RECS.Length = 0 Then
                    S_SNGMOVEX = 0
                    S_SNGMOVEY = 0
                    Exit Sub
                End If
                ' The undo snapshot is taken before any row is changed, and only when there is
                ' something to move.
                Call S_REC_UNDOREDO()
                For Each O_REC In O_RECS
                    '当該レコードをオブジェクトにセット
                    R_TOP = CSng(O_REC(PD_IMAGEDATA_TOP))
                    R_TOP += S_SNGMOVEY
                    If R_TOP < 0 Then
                        R_TOP = 0
                    End If
                    O_REC(PD_IMAGEDATA_TOP) = R_TOP   'テーブルをセット
                    R_LEFT = CSng(O_REC(PD_IMAGEDATA_LEFT))
                    R_LEFT += S_SNGMOVEX
                    If R_LEFT < 0 Then
                        R_LEFT = 0
                    End If
                    O_REC(PD_IMAGEDATA_LEFT) = R_LEFT 'テーブルをセット
                    ' The row holds its own PictureBox, which is repositioned to match the new
                    ' report coordinates.
                    PIB_CONTROL = CType(O_REC(PD_IMAGEDATAwCtlObj), PictureBox)

                    I_TYPE = CInt(O_REC(PD_IMAGEDATA_TYPE))

                    '帳票座標から画面座標へ変換
                    Select Case I_TYPE
                        ' Types 11 and 12 are placed without the paper margins. All other types
                        ' are shifted by the left and top margins. For example, margin 10, left 20
                        ' and ratio 4 give 120 pixels, while type 11 gives 80.
                        Case 11, 12
                            P_LEFT = CInt(R_LEFT * sngRatioX)
                            P_TOP = CInt(R_TOP * sngRatioY)
                        Case Else
                            P_LEFT = CInt((S_PAPERMARGIN_LEFT + R_LEFT) * sngRatioX)
                            P_TOP = CInt((S_PAPERMARGIN_TOP + R_TOP) * sngRatioY)
                    End Select
                    ' The pixel shift between the new and old box positions is kept so the
                    ' selection handles can be moved by the same amount. CInt rounds halves to the
                    ' nearest even number.
                    intLrBef = P_LEFT - PIB_CONTROL.Left
                    intTbBef = P_TOP - PIB_CONTROL.Top

                    'キーよって移動
                    PIB_CONTROL.Visible = False
                    PIB_CONTROL.Left = P_LEFT
                    PIB_CONTROL.Top = P_TOP
                    ' The pixel position is also stored in the row, so the row's screen and report
                    ' coordinates stay in step.
                    O_REC(PD_IMAGEDATAwCtlTop) = P_TOP
                    O_REC(PD_IMAGEDATAwCtlLeft) = P_LEFT
                    PIB_CONTROL.Refresh()
                    PIB_CONTROL.Visible = True

                    ' Handles are looked up in S_MAINPICTUREBOX by a prefix plus the box's name. A
                    ' missing handle comes back as Nothing, and the resulting exception is
                    ' swallowed, so the remaining handles of that row are left unmoved.
                    Try
                        Select Case I_TYPE
                            Case 0, 1, 2, 3, 4, 5, 21 To 29
                                ' Plain text (bar type 0, align below 4) has two handles: top and
                                ' bottom when rotated 90 or 270 degrees, left and right otherwise.
                                ' Barcodes, and text with align 4 or more, use the eight PtBc
                                ' handles.
                                If CByte(O_REC("ImgBarType")) = 0 AndAlso CByte(O_REC(PD_IMAGEDATA_ALIGN)) < 4 Then
                                    If CInt(O_REC(PD_IMAGEDATA_KAKUDO)) = 90 OrElse CInt(O_REC(PD_IMAGEDATA_KAKUDO)) = 270 Then
                                        Dim O_CT As Control
                                        O_CT = S_MAINPICTUREBOX.Controls("PtStTC" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtStBC" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                    Else
                                        Dim O_CT As Control
                                        O_CT = S_MAINPICTUREBOX.Controls("PtStCL" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtStCR" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                    End If
                                Else
                                    Dim O_CT As Control

                                    O_CT = S_MAINPICTUREBOX.Controls("PtBcTL" & PIB_CONTROL.Name.ToString)
                                    O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                    O_CT = Nothing
                                    O_CT = S_MAINPICTUREBOX.Controls("PtBcTC" & PIB_CONTROL.Name.ToString)
                                    O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                    O_CT = Nothing
                                    O_CT = S_MAINPICTUREBOX.Controls("PtBcTR" & PIB_CONTROL.Name.ToString)
                                    O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                    O_CT = Nothing
                                    O_CT = S_MAINPICTUREBOX.Controls("PtBcCL" & PIB_CONTROL.Name.ToString)
                                    O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                    O_CT = Nothing
                                    O_CT = S_MAINPICTUREBOX.Controls("PtBcCR" & PIB_CONTROL.Name.ToString)
                                    O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                    O_CT = Nothing
                                    O_CT = S_MAINPICTUREBOX.Controls("PtBcBL" & PIB_CONTROL.Name.ToString)
                                    O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                    O_CT = Nothing
                                    O_CT = S_MAINPICTUREBOX.Controls("PtBcBC" & PIB_CONTROL.Name.ToString)
                                    O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                    O_CT = Nothing
                                    O_CT = S_MAINPICTUREBOX.Controls("PtBcBR" & PIB_CONTROL.Name.ToString)
                                    O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                    O_CT = Nothing
                                End If
                            ' Type 7 with graphic type 0 uses the eight PtLn handles. Every other
                            ' graphic type uses the PtBx set.
                            Case 7
                                Select Case CByte(O_REC(PD_IMAGEDATA_GRAPHICTYPE))
                                    Case 0
                                        Dim O_CT As Control
                                        O_CT = S_MAINPICTUREBOX.Controls("PtLnTL" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtLnTC" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtLnTR" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtLnCL" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtLnCR" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtLnBL" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtLnBC" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtLnBR" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                    Case Else
                                        Dim O_CT As Control

                                        O_CT = S_MAINPICTUREBOX.Controls("PtBxTL" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtBxTC" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtBxTR" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtBxCL" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtBxCR" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtBxBL" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtBxBC" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                        O_CT = S_MAINPICTUREBOX.Controls("PtBxBR" & PIB_CONTROL.Name.ToString)
                                        O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                        O_CT = Nothing
                                End Select
                            ' Types 11 and 12 move the same eight PtBx handles as the non-line
                            ' graphics.
                            Case 11, 12
                                Dim O_CT As Control

                                O_CT = S_MAINPICTUREBOX.Controls("PtBxTL" & PIB_CONTROL.Name.ToString)
                                O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                O_CT = Nothing
                                O_CT = S_MAINPICTUREBOX.Controls("PtBxTC" & PIB_CONTROL.Name.ToString)
                                O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                O_CT = Nothing
                                O_CT = S_MAINPICTUREBOX.Controls("PtBxTR" & PIB_CONTROL.Name.ToString)
                                O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                O_CT = Nothing
                                O_CT = S_MAINPICTUREBOX.Controls("PtBxCL" & PIB_CONTROL.Name.ToString)
                                O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                O_CT = Nothing
                                O_CT = S_MAINPICTUREBOX.Controls("PtBxCR" & PIB_CONTROL.Name.ToString)
                                O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                O_CT = Nothing
                                O_CT = S_MAINPICTUREBOX.Controls("PtBxBL" & PIB_CONTROL.Name.ToString)
                                O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                O_CT = Nothing
                                O_CT = S_MAINPICTUREBOX.Controls("PtBxBC" & PIB_CONTROL.Name.ToString)
                                O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                O_CT = Nothing
                                O_CT = S_MAINPICTUREBOX.Controls("PtBxBR" & PIB_CONTROL.Name.ToString)
                                O_CT.Location = New System.Drawing.Point((O_CT.Left + intLrBef), (O_CT.Top + intTbBef))
                                O_CT = Nothing
                        End Select
                    Catch ex As Exception
                        '未定義のタイプ
                    End Try
                    PIB_CONTROL = Nothing
                Next
                ' The offsets are reset after being applied once, so a later key release does not
                ' move the items again. The strings are then redrawn at their new places.
                S_SNGMOVEX = 0
                S_SNGMOVEY = 0
                S_PICTURE_STRING()

        End Select
    End Sub
    '==============================================================================
    ' 処 理 名：システムフォントの取得
    ' 処理説明：システムフォントの取得
    ' 入    力：
    ' 出    力：
    ' 備    考：
    '==============================================================================
    Private Sub S_FONTLIST()

        ' Builds the list of installed font family names that the editor uses.
        Dim HGraphics As Graphics
        Dim InstalledFontCollection As System.Drawing.Text.InstalledFontCollection
        Dim FontFamily() As FontFamily
        Dim FamilyMember As FontFamily

        HGraphics = Me.CreateGraphics

        ' InstalledFontCollection lists the font families installed on the system. Their names are
        ' added in the order that Families returns them.
        InstalledFontCollection = New System.Drawing.Text.InstalledFontCollection
        FontFamily = InstalledFontCollection.Families
        Dim I_CNT As Integer
        ' A new ArrayList is created on each call, so calling again replaces the list rather than
        ' appending duplicate names.
        PD_FONTARRAY = New ArrayList
        I_CNT = 0
        For Each FamilyMember In FontFamily
            PD_FONTARRAY.Add(FamilyMember.Name.ToString)
        Next

        HGraphics.Dispose()
    End Sub

End Class
