' Handles the format designer's right-click menu and two of its commands, font and positioning. A
' right mouse-up on the main picture box opens the menu, and each item's Tag string goes through
' one dispatcher to its handler. The font and position handlers work on the same rows of
' S_DATATABLE_FORMAT: those not deleted, not locked and selected. Each handler first reduces the
' selection to the values every row shares and opens a dialog seeded with them. If the user
' accepts, it records an undo step, writes the result to every selected row, redraws the strings
' and sets S_EDITCHECK.
Imports SyreVex.basDGV
Imports VB = Microsoft.VisualBasic
Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A left release redraws the picture box and frees the cursor. A right release shows the popup
    ''' menu at the pointer's screen position.
    ''' </summary>
    Private Sub MainPictureBox_MouseUp(sender As Object, e As MouseEventArgs)
        Select Case e.Button
            Case MouseButtons.Left
                S_MAINPICTUREBOX.Refresh()
                ' An empty rectangle removes any cursor clipping, so the pointer can move over the
                ' whole screen again.
                Cursor.Clip = New Rectangle

            Case MouseButtons.Right
                'メニューの表示
                Me.popMenu.Show(Cursor.Position)
        End Select
    End Sub
    '*********************************************************************************
    '　機能　：　PopMenuクリック時処理
    '　引数　：　sender 
    '　戻り値：　なし
    '*********************************************************************************
    Sub Fncmenu_Click(ByVal Sender As Object, ByVal eventArgs As System.EventArgs)

        ' The command is chosen by the item's Tag, not its text. A Tag of Nothing throws here,
        ' before SfunctionRet's error handler is active.
        SfunctionRet(DirectCast(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub
    '*******************************************************
    '   機能: メニュークリック時の処理
    '   引数: strRetSyori       :呼び出し元
    '   戻値: なし
    '*******************************************************
    Private Sub SfunctionRet(Optional ByVal strRetSyori As String = Nothing)
        ' An error raised in any handler called below, unless that handler catches it, jumps to
        ' Err_ and is shown as a message box instead of leaving the menu event.
        On Error GoTo Err_

        ' A Tag that matches no case, and "Other", do nothing.
        Select Case strRetSyori
            Case "Printer"         ' プリンタ
                SretPrinter()

            Case "Function"        ' 機能
                ' The same menu item opens a different handler depending on whether list setting
                ' mode is on.
                If S_LISTSETTING Then
                    SretListSection()
                Else
                    SretFunction()
                End If

            Case "ItemAdd"         ' 項目追加
                SretItemadd()

            Case "Line"            ' 線追加
                ' Line, Rectangle and Circle share one handler, which receives the tag to know
                ' which shape to add.
                SretGraphic(strRetSyori)

            Case "Rectangle"       ' 規程追加
                SretGraphic(strRetSyori)

            Case "Circle"          ' 円追加
                SretGraphic(strRetSyori)

            Case "TestItemName"    ' テスト印刷(項目名のみ)
                ' SretTestprint takes no argument, so S_TEST must be set before the call: False
                ' for the item-name print, True for the max-digit print.
                S_TEST = False
                SretTestprint()

            Case "TestMaxDigit"    ' テスト印刷(枠一杯を基準)
                S_TEST = True
                SretTestprint()

            Case "ImageAdd"        ' 画像追加
                SretImageadd()

            Case "OutSide"        ' 範囲外処理
                SretOutside()

            Case "Other"        ' その他

            Case "Font"         ' フォント選択
                SretFont()

            Case "Positioning"  '  位置指定
                SretPositioning()

            Case "Extension"    '  拡張
                SretExtension()

            Case "AlignTop"     '  上揃え
                SretAlignTop()

            Case "AlignBottom"  '  下揃え
                SretAlignBottom()

            Case "AlignUpDown"  '  上下中央
                SretAlignUpDown()

            Case "AlignLeft"    '  左揃え
                SretAlignLeft()

            Case "AlignRight"   '  右揃え
                SretAlignRight()

            Case "AlignLeftRight"   '  左右中央
                SretAlignLeftRight()

            Case "StringAdd"    '  文字列追加
                SretStringadd()

            Case "Format"       '  フォーマット
                SretFormat()

            Case "Calculation"       '  計算
                SretCalculation()

            Case "ImageSetting"     '  画像設定
                SretImagesetting()

            Case "Barcode"     '  バーコード
                SretBarcode()

            Case "Rear"     '  Front,Rear
                SretRear()

            Case "Delete"   '  削除
                SretDelete()

            Case "GraphicSetting"
                SretGraphicSetting()

            Case "ItemChange"
                SretItemCange()

            Case "LabelEdit"
                SretLabeledit()

            Case "Copy"        ' コピー
                SretCopy()

            Case "Pasting"     ' 貼り付け
                SretPasting()

            Case "Cut"          ' 切り取り
                SretCut()

            Case "Save"        ' 保存
                SretSave()

            Case "Lock"         ' 移動禁止
                ' Lock and UnLock share one handler, told apart only by the Boolean.
                SretLock(True)

            Case "UnLock"         ' 移動許可
                SretLock(False)

            Case "Dummy"         ' ダミー
                SretDummy()

            Case "Expansion"     ' 拡大
                SretExpansion()

            Case "Shrinking"     ' 縮小
                SretShrinking()

            Case "PerPageSet"   '改頁有り
                ' Page break on and off pass 1 and 0 to the same handler.
                SretPerpage(1)

            Case "PerPageReset"   '改頁無し
                SretPerpage(0)

            Case "Close"        ' 閉じる
                ' The form is closed and then disposed through the base class, so nothing else
                ' should run on it after this case.
                Close()
                MyBase.Dispose()

        End Select
        Exit Sub

Err_:
        ' Only the message text is shown. The error is cleared and the menu command simply ends.
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Collects the font and color of every selected row, seeds a FontDialog with the values they
    ''' all share and, on acceptance, applies the chosen font and color to each row.
    ''' </summary>
    Private Sub SretFont()
        ' Each bolX flag starts True, meaning "all rows agree so far". A row that differs from the
        ' first clears it, and a cleared flag is never set again.
        Dim bolColor As Boolean = True
        Dim defFont As Font = PD_FONT_PRINT
        Dim mesFont As Font = Nothing
        Dim temFontNAME As String = ""
        Dim bolFontNAME As Boolean = True
        Dim temFontSIZE As Single = Nothing
        Dim bolFontSIZE As Boolean = True
        Dim temFontItalic As Boolean = False
        Dim bolFontItalic As Boolean = True
        Dim temFontBold As Boolean = False
        Dim bolFontBold As Boolean = True
        Dim temFontUnderline As Boolean = False
        Dim bolFontUnderline As Boolean = True
        Dim temFontStrikeout As Boolean = False
        Dim bolFontStrikeout As Boolean = True
        Dim temFontVertical As Boolean = False
        Dim bolFontVertical As Boolean = True
        Dim preFontColor As Color = Color.Black

        '選択されたコントロールを検索
        Dim thisROWs() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")

        ' With no selected, unlocked row, no dialog opens.
        If thisROWs.Length = 0 Then
            Exit Sub
        End If

        '選択されたコントロールをループ

        For Each thisROW As DataRow In thisROWs
            mesFont = DirectCast(thisROW.Item(PD_IMAGEDATAwFont), Font)
            ' temFontNAME is still empty only for the first row, which becomes the reference.
            ' Later rows only compare and clear flags.
            If temFontNAME = "" Then
                temFontNAME = mesFont.Name
                temFontSIZE = mesFont.SizeInPoints
                temFontItalic = mesFont.Italic
                temFontBold = mesFont.Bold
                temFontUnderline = mesFont.Underline
                temFontStrikeout = mesFont.Strikeout
                temFontVertical = mesFont.GdiVerticalFont
                preFontColor = DirectCast(thisROW.Item(PD_IMAGEDATAwFontColor), Color)
            Else
                If bolFontNAME AndAlso temFontNAME <> mesFont.Name Then bolFontNAME = False
                If bolFontSIZE AndAlso temFontSIZE <> mesFont.SizeInPoints Then bolFontSIZE = False
                If bolFontItalic AndAlso temFontItalic <> mesFont.Italic Then bolFontItalic = False
                If bolFontBold AndAlso temFontBold <> mesFont.Bold Then bolFontBold = False
                If bolFontUnderline AndAlso temFontUnderline <> mesFont.Underline Then bolFontUnderline = False
                If bolFontStrikeout AndAlso temFontStrikeout <> mesFont.Strikeout Then bolFontStrikeout = False
                If bolFontVertical AndAlso temFontVertical <> mesFont.GdiVerticalFont Then bolFontVertical = False
                If bolColor AndAlso preFontColor <> DirectCast(thisROW.Item(PD_IMAGEDATAwFontColor), Color) Then bolColor = False
            End If
        Next

        '一致しないパラメータは既定値に戻す
        If Not bolFontNAME Then temFontNAME = PD_FONT_PRINT.Name
        If Not bolFontSIZE Then temFontSIZE = PD_FONT_PRINT.SizeInPoints
        If Not bolFontItalic Then temFontItalic = PD_FONT_PRINT.Italic
        If Not bolFontBold Then temFontBold = PD_FONT_PRINT.Bold
        If Not bolFontUnderline Then temFontUnderline = PD_FONT_PRINT.Underline
        If Not bolFontStrikeout Then temFontStrikeout = PD_FONT_PRINT.Strikeout
        If Not bolFontVertical Then temFontVertical = PD_FONT_PRINT.GdiVerticalFont
        If Not bolColor Then preFontColor = Color.Black
        ' Only name and size go into the constructor. The styles are added below one at a time,
        ' each step building a new Font from the last. Example: if both rows are bold but only one
        ' is italic, the seed is bold, and italic comes from PD_FONT_PRINT.
        defFont = New Font(temFontNAME, temFontSIZE)

        'Fontチェック
        If "" <> temFontNAME AndAlso _
            Not PD_FONTARRAY.Contains(temFontNAME.Replace("@", "")) Then

            ' The "@" that marks a vertical font is removed before the name is looked up in
            ' PD_FONTARRAY. An unknown name only raises a warning from the XML message table, and
            ' the dialog still opens.
            With basXML.PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, _
                                      "PopMenu", _
                                      "Item" & basXML.PF_XMLSTRING_INDEX("Font"), _
                                      "MsgBox" & basXML.PF_XMLSTRING_INDEX("FontNothing"), _
                                      Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' The font name is put in front of the message text so the warning names the
                ' missing font.
                MsgBox(temFontNAME & .sMSGTEXT, .sMSGSTYLE, .sMSGTITLE)
            End With
        End If
        If temFontItalic Then
            defFont = New Font(defFont, defFont.Style Or FontStyle.Italic)
        End If
        If temFontBold Then
            defFont = New Font(defFont, defFont.Style Or FontStyle.Bold)
        End If
        If temFontUnderline Then
            defFont = New Font(defFont, defFont.Style Or FontStyle.Underline)
        End If
        If temFontStrikeout Then
            defFont = New Font(defFont, defFont.Style Or FontStyle.Strikeout)
        End If
        If temFontVertical Then
            ' Vertical text is asked for by prefixing "@" to the face name, keeping the size and
            ' style built above.
            defFont = New Font("@" _
                               & defFont.Name, defFont.Size, defFont.Style)
        End If

        'フォントダイアログ表示設定
        Dim Fd As New FontDialog

        With Fd
            .ShowColor = True                        '色を指定する
            .Font = defFont                        'フォントの初期値を選択項目のフォントにする
            .Color = preFontColor
            .AllowVectorFonts = False                'ベクタフォントの選択を許可しない
            .AllowVerticalFonts = True              '縦書きフォントの表示
            .ScriptsOnly = False
        End With

        ' vbCancel and DialogResult.Cancel both have the value 2, so any result other than Cancel
        ' applies the font.
        If Fd.ShowDialog <> vbCancel Then

            Dim idxCTLD As Integer = Nothing
            Dim idxCTLO As Integer = Nothing
            Dim ImgClass As PictureBox

            ' The undo state is recorded before any row changes, so undo restores the fonts in
            ' place before the dialog.
            SrecUndoRedo()

            For Each thisROW As DataRow In thisROWs
                ' Every row gets the dialog's full font and color, so properties that were mixed
                ' before are overwritten too.
                thisROW.Item(PD_IMAGEDATAwFont) = Fd.Font
                thisROW.Item(PD_IMAGEDATAwFontColor) = Fd.Color
                ' The target is resized for the new font before the selection marker is moved to
                ' match it.
                STagetResize(thisROW)
                CSMarkerPictureBox_Move(thisROW)
            Next

            ' The strings are redrawn once after all rows are updated, not once per row.
            SpictureString()

            S_EDITCHECK = True
        End If
        ' The dialog is disposed whether it was accepted or cancelled.
        Fd.Dispose()
    End Sub
    ''' <summary>
    ''' Finds the top and left position that all selected rows share, shows it in the dSPoint dialog
    ''' and moves every row to the position entered there.
    ''' </summary>
    Private Sub SretPositioning()

        '選択されたコントロールを検索
        Dim ThisRows() As DataRow = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")

        If ThisRows.Length = 0 Then
            Exit Sub
        End If
        Dim EcheckCount As Integer = 0
        Dim EcheckTop As Boolean = True
        Dim EcheckLeft As Boolean = True
        ' Set True by any Image or Freename row and never cleared inside the loop. It reaches the
        ' dialog only when exactly one row is selected.
        Dim singlePointBackImg As Boolean = False
        Dim ThisTop As Single = Nothing
        Dim ThisLeft As Single = Nothing
        '選択されたコントロールをループ

        For Each ThisROW As DataRow In ThisRows
            EcheckCount += 1
            ThisLeft = DirectCast(ThisROW.Item(PD_IMAGEDATA_LEFT), Single)
            ThisTop = DirectCast(ThisROW.Item(PD_IMAGEDATA_TOP), Single)
            Select Case DirectCast(ThisROW.Item(PD_IMAGEDATA_TYPE), Integer)
                Case VP.CtlID.Image, VP.CtlID.Freename  '背景扱いの種類
                    singlePointBackImg = True
                Case Else
            End Select

            If 1 = EcheckCount Then
                ' AndAlso binds tighter than OrElse, so this reads: background type, or (not list
                ' setting and section 1). Such a row is shown without the paper margin.
                If singlePointBackImg OrElse Not S_LISTSETTING AndAlso DirectCast(ThisROW.Item(PD_IMAGEDATA_SECTION), Integer) = 1 Then
                    singlePointBackImg = True
                    PD_PRINTIMAGE_SET.sRECTTOP = ThisTop
                    PD_PRINTIMAGE_SET.sRECTLEFT = ThisLeft
                Else
                    ' Example: with a top margin of 100 and a stored top of 200, the dialog
                    ' reference is 300.
                    PD_PRINTIMAGE_SET.sRECTTOP = ThisTop + S_PAPERMARGIN_TOP
                    PD_PRINTIMAGE_SET.sRECTLEFT = ThisLeft + S_PAPERMARGIN_LEFT

                End If
            Else
                ' Later rows are taken by the first row's rule, without the margin for a background
                ' type or section 1 outside list setting. Any difference marks that axis as mixed.
                Dim NoMargin As Boolean = VP.CtlID.Image = DirectCast(ThisROW.Item(PD_IMAGEDATA_TYPE), Integer) OrElse VP.CtlID.Freename = DirectCast(ThisROW.Item(PD_IMAGEDATA_TYPE), Integer) _
                    OrElse Not S_LISTSETTING AndAlso DirectCast(ThisROW.Item(PD_IMAGEDATA_SECTION), Integer) = 1
                ' Example: if the first row gives 300 and a later background-type row stores 300
                ' raw, they match and top stays shared. A stored 250 would make top mixed.
                If PD_PRINTIMAGE_SET.sRECTTOP <> If(NoMargin, ThisTop, ThisTop + S_PAPERMARGIN_TOP) Then EcheckTop = False
                If PD_PRINTIMAGE_SET.sRECTLEFT <> If(NoMargin, ThisLeft, ThisLeft + S_PAPERMARGIN_LEFT) Then EcheckLeft = False

            End If

        Next

        ' -999 marks an axis whose rows disagree. The write loop below leaves such an axis
        ' untouched.
        If Not EcheckTop Then PD_PRINTIMAGE_SET.sRECTTOP = -999
        If Not EcheckLeft Then PD_PRINTIMAGE_SET.sRECTLEFT = -999

        ' More than one row never counts as a single background item, even if every row is an
        ' Image.
        If 1 <> EcheckCount Then singlePointBackImg = False


        ' The margins are scaled by 0.1 for the dialog, which shows them as mm. The positions are
        ' passed unscaled.
        Dim frmsinglePoint As dSPoint = New dSPoint With {.singlePointLeft = PD_PRINTIMAGE_SET.sRECTLEFT,
                                                          .singlePointTop = PD_PRINTIMAGE_SET.sRECTTOP,
                                                          .csMarginTop = S_PAPERMARGIN_TOP * 0.1F, '余白の値、mm
                                                          .csMarginLeft = S_PAPERMARGIN_LEFT * 0.1F, '余白の値、mm
                                                          .csBackImge = singlePointBackImg, '単独なら背景、不明
                                                          .Tag = Text}

        With frmsinglePoint
            If DialogResult.OK = .ShowDialog() Then
                Dim ImgClass As PictureBox

                SrecUndoRedo()

                Dim PutTop As Single = .singlePointTop
                Dim PutLeft As Single = .singlePointLeft
                ' The screen position is taken from the dialog value before the margin is removed,
                ' and all rows share it. CInt rounds to the nearest value, with halves going to
                ' even. Example: a top of 30 with PD_PIXELSMM_Y 3 and S_RATE 2 gives 20 pixels.
                Dim VputTop As Integer = CInt(PutTop / PD_PIXELSMM_Y * S_RATE)
                Dim VputLeft As Integer = CInt(PutLeft / PD_PIXELSMM_X * S_RATE)
                ' The margin is removed only from a real value, so the -999 marker survives the
                ' checks below.
                If PutTop <> -999 Then PutTop -= S_PAPERMARGIN_TOP
                If PutLeft <> -999 Then PutLeft -= S_PAPERMARGIN_LEFT

                For Each thisROW As DataRow In ThisRows
                    ImgClass = DirectCast(thisROW.Item(PD_IMAGEDATAwCtlObj), PictureBox)
                    If PutTop <> -999 Then
                        ' Image and Freename rows get the margin added back, so they store the
                        ' dialog value as entered. Every other row, section 1 included, stores it
                        ' minus the margin.
                        If VP.CtlID.Image = DirectCast(thisROW.Item(PD_IMAGEDATA_TYPE), Integer) _
                           OrElse VP.CtlID.Freename = DirectCast(thisROW.Item(PD_IMAGEDATA_TYPE), Integer) Then
                            thisROW.Item(PD_IMAGEDATA_TOP) = PutTop + S_PAPERMARGIN_TOP
                        Else
                            thisROW.Item(PD_IMAGEDATA_TOP) = PutTop
                        End If
                        ' The picture box and the row's wCtlTop column are kept at the same pixel
                        ' value.
                        ImgClass.Top = VputTop
                        thisROW.Item(PD_IMAGEDATAwCtlTop) = VputTop
                    End If
                    If PutLeft <> -999 Then
                        If VP.CtlID.Image = DirectCast(thisROW.Item(PD_IMAGEDATA_TYPE), Integer) _
                            OrElse VP.CtlID.Freename = DirectCast(thisROW.Item(PD_IMAGEDATA_TYPE), Integer) Then
                            thisROW.Item(PD_IMAGEDATA_LEFT) = PutLeft + S_PAPERMARGIN_LEFT
                        Else
                            thisROW.Item(PD_IMAGEDATA_LEFT) = PutLeft
                        End If
                        ImgClass.Left = VputLeft
                        thisROW.Item(PD_IMAGEDATAwCtlLeft) = VputLeft
                    End If
                    ImgClass = Nothing
                    ' The marker follows the row after both axes are updated.
                    CSMarkerPictureBox_Move(thisROW)
                Next

                ' Strings are redrawn once and the edit flag is set only when the dialog returned
                ' OK.
                SpictureString()
                S_EDITCHECK = True

            End If

        End With

    End Sub

End Class
