Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.CompilerServices
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    '------------ローカル変数定義------------

    '帳票の余白の・・・

    '-----------現行ラベル処理------2014/01/09
    Private Sub S_RET_IMAGESETTING()                'イメージの設定を行う

        ' Uses the same filter as the other commands, so deleted or locked items are never edited
        ' even when selected.
        Dim SW_DATAEXIST() As DataRow
        SW_DATAEXIST = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        ' Returns before any dialog, so with nothing selected the user sees nothing.
        If SW_DATAEXIST.Length = 0 Then Exit Sub
        '-------------------------------
        Dim scon As Integer                                                 'ループに使用
        '構造体の初期値の設定
        scon = 0
        ' Each flag stays True only while every selected row matches the first row in that
        ' property.
        Dim sData_Type As Boolean                                           'データタイプ
        sData_Type = True
        Dim sDATA_ALIGN As Boolean                                          '文字寄せ
        sDATA_ALIGN = True
        Dim sDATA_ANGLE As Boolean
        sDATA_ANGLE = True
        Dim sDATA_BITMAPHEIGHT As Boolean
        sDATA_BITMAPHEIGHT = True
        Dim sDATA_BITMAPWIDTH As Boolean
        sDATA_BITMAPWIDTH = True
        Dim sRECTHEIGHT As Boolean                                          '縦幅
        sRECTHEIGHT = True
        Dim sRECTWIDTH As Boolean                                           '横幅
        sRECTWIDTH = True
        '構造体の初期値を取得
        For Each SW_EXIST As DataRow In SW_DATAEXIST
            scon += 1
            ' The first row seeds PD_PRINTIMAGE_SET and later rows are compared against it after
            ' casting to the struct's field types; sAUTOSET is only taken from the first row and
            ' never compared.
            If scon = 1 Then
                PD_PRINTIMAGE_SET.sDATATYPE = SW_EXIST.Item(PD_IMAGEDATA_TYPE)
                PD_PRINTIMAGE_SET.sALIGNMENT = SW_EXIST.Item(PD_IMAGEDATA_ALIGN)
                PD_PRINTIMAGE_SET.sANGLE = SW_EXIST.Item(PD_IMAGEDATA_KAKUDO)
                PD_PRINTIMAGE_SET.sIMAGEHEIGHT = SW_EXIST.Item(PD_IMAGEDATA_BITMAPHEIGHT)
                PD_PRINTIMAGE_SET.sIMAGEWIDTH = SW_EXIST.Item(PD_IMAGEDATA_BITMAPWIDTH)
                PD_PRINTIMAGE_SET.sAUTOSET = SW_EXIST.Item(PD_IMAGEDATA_AUTOSET)
                PD_PRINTIMAGE_SET.sRECTWIDTH = SW_EXIST.Item(PD_IMAGEDATA_WIDTH)
                PD_PRINTIMAGE_SET.sRECTHEIGHT = SW_EXIST.Item(PD_IMAGEDATA_HEIGHT)
            Else
                If PD_PRINTIMAGE_SET.sDATATYPE <> CInt(SW_EXIST.Item(PD_IMAGEDATA_TYPE)) Then
                    sData_Type = False
                End If
                If PD_PRINTIMAGE_SET.sALIGNMENT <> CByte(SW_EXIST.Item(PD_IMAGEDATA_ALIGN)) Then
                    sDATA_ALIGN = False
                End If
                If PD_PRINTIMAGE_SET.sANGLE <> CInt(SW_EXIST.Item(PD_IMAGEDATA_KAKUDO)) Then
                    sDATA_ANGLE = False
                End If
                If PD_PRINTIMAGE_SET.sIMAGEHEIGHT <> CSng(SW_EXIST.Item(PD_IMAGEDATA_BITMAPHEIGHT)) Then
                    sDATA_BITMAPHEIGHT = False
                End If
                If PD_PRINTIMAGE_SET.sIMAGEWIDTH <> CSng(SW_EXIST.Item(PD_IMAGEDATA_BITMAPWIDTH)) Then
                    sDATA_BITMAPWIDTH = False
                End If
                If PD_PRINTIMAGE_SET.sRECTHEIGHT <> CSng(SW_EXIST.Item(PD_IMAGEDATA_HEIGHT)) Then
                    sRECTHEIGHT = False
                End If
                If PD_PRINTIMAGE_SET.sRECTWIDTH <> CSng(SW_EXIST.Item(PD_IMAGEDATA_WIDTH)) Then
                    sRECTWIDTH = False
                End If
            End If
        Next SW_EXIST
        ' A mixed property is replaced by a marker value (255 for type, 9 for alignment, -1 for
        ' the rest). For example, two selected items with angles 0 and 90 leave sANGLE = -1 while
        ' dSImage is shown.
        If False = sData_Type Then
            PD_PRINTIMAGE_SET.sDATATYPE = 255
        End If
        If False = sDATA_ALIGN Then
            PD_PRINTIMAGE_SET.sALIGNMENT = 9
        End If
        If False = sDATA_ANGLE Then
            PD_PRINTIMAGE_SET.sANGLE = -1
        End If
        If False = sDATA_BITMAPHEIGHT Then
            PD_PRINTIMAGE_SET.sIMAGEHEIGHT = -1
        End If
        If False = sDATA_BITMAPWIDTH Then
            PD_PRINTIMAGE_SET.sIMAGEWIDTH = -1
        End If
        If False = sRECTHEIGHT Then
            PD_PRINTIMAGE_SET.sRECTHEIGHT = -1
        End If
        If False = sRECTWIDTH Then
            PD_PRINTIMAGE_SET.sRECTWIDTH = -1
        End If
        '初期値表示する設定の変更
        Dim dSImage As New dSImage
        dSImage.Tag = Me.Text
        ' On cancel no row is changed, but PD_PRINTIMAGE_SET keeps the values loaded above.
        If System.Windows.Forms.DialogResult.OK <> dSImage.ShowDialog() Then Exit Sub

        ' The undo snapshot is taken only after OK and before any row is written.
        S_REC_UNDOREDO()

        '初期値をデータに設定していく
        Dim hcon As Integer = 0
        Dim wcon As Integer = 0
        ' Converts control pixels back to stored units. For example, with PD_PIXELSMM_X = 0.5 and
        ' S_RATE = 2, sing1 is 0.25, so a 200-pixel-wide box stores 50.
        Dim sing1 As Single = PD_PIXELSMM_X / S_RATE
        Dim sing2 As Single = PD_PIXELSMM_Y / S_RATE
        For Each SW_EXIST As DataRow In SW_DATAEXIST
            ' Type and bitmap height and width are skipped while still at their marker value, so
            ' each row keeps its own. Alignment, angle and autoset are copied to every row as they
            ' stand.
            If Not (255 = PD_PRINTIMAGE_SET.sDATATYPE) Then
                SW_EXIST.Item(PD_IMAGEDATA_TYPE) = PD_PRINTIMAGE_SET.sDATATYPE
            End If
            SW_EXIST.Item(PD_IMAGEDATA_ALIGN) = PD_PRINTIMAGE_SET.sALIGNMENT
            SW_EXIST.Item(PD_IMAGEDATA_KAKUDO) = PD_PRINTIMAGE_SET.sANGLE
            If Not (-1 = PD_PRINTIMAGE_SET.sIMAGEHEIGHT) Then
                SW_EXIST.Item(PD_IMAGEDATA_BITMAPHEIGHT) = PD_PRINTIMAGE_SET.sIMAGEHEIGHT
            End If
            If Not (-1 = PD_PRINTIMAGE_SET.sIMAGEWIDTH) Then
                SW_EXIST.Item(PD_IMAGEDATA_BITMAPWIDTH) = PD_PRINTIMAGE_SET.sIMAGEWIDTH
            End If
            SW_EXIST.Item(PD_IMAGEDATA_AUTOSET) = PD_PRINTIMAGE_SET.sAUTOSET
            ' When sAUTOSET is 4, the rectangle size from the dialog is not written and the row
            ' keeps its own until the resize below.
            If Not (4 = PD_PRINTIMAGE_SET.sAUTOSET) Then
                SW_EXIST.Item(PD_IMAGEDATA_HEIGHT) = PD_PRINTIMAGE_SET.sRECTHEIGHT
                SW_EXIST.Item(PD_IMAGEDATA_WIDTH) = PD_PRINTIMAGE_SET.sRECTWIDTH
            End If
            'リサイズ・再設定
            S_TARGETRESIZE(SW_EXIST)            'リサイズ・リストの再構成
            'Moveイベントの設定
            CSMarkerPictureBox_Move(SW_EXIST)
            ' After S_TARGETRESIZE the control's real pixel size is read back. The stored pixel
            ' size and the width/height columns are then recomputed from it, replacing whatever
            ' was written above.
            With DirectCast(SW_EXIST(PD_IMAGEDATAwCtlObj), PictureBox)
                hcon = .Height
                wcon = .Width
            End With

            SW_EXIST.Item(PD_IMAGEDATAwCtlHeight) = hcon
            SW_EXIST.Item(PD_IMAGEDATAwCtlWidth) = wcon

            SW_EXIST.Item(PD_IMAGEDATA_WIDTH) = wcon * sing1
            SW_EXIST.Item(PD_IMAGEDATA_HEIGHT) = hcon * sing2
        Next SW_EXIST
        ' Refreshes the picture display and flags the layout as edited, as every completed command
        ' here does.
        S_PICTURE_STRING()
        S_EDITCHECK = True
    End Sub
    ''' <summary>
    ''' Sends each selected item to the back and raises its ImgZOrder by one, e.g. 3 becomes 4.
    ''' </summary>
    Private Sub S_RET_REAR()
        Dim SW_DATAEXIST() As DataRow
        SW_DATAEXIST = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        If SW_DATAEXIST.Length = 0 Then Exit Sub

        S_REC_UNDOREDO()

        For Each SW_EXIST As DataRow In SW_DATAEXIST
            SW_EXIST.Item("ImgZOrder") = CInt(SW_EXIST.Item("ImgZOrder")) + 1
            ' SendToBack runs in row order, so the last selected row processed ends up rearmost
            ' among the selection.
            DirectCast(SW_EXIST.Item(PD_IMAGEDATAwCtlObj), PictureBox).SendToBack()
        Next SW_EXIST
        S_PICTURE_STRING()
        S_EDITCHECK = True
    End Sub
    '------------------- Edit Delete ------------------
    Private Sub S_RET_DELETE()
        Dim SW_DATAEXIST() As DataRow
        '------ 既存データを検索
        SW_DATAEXIST = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True")
        '------ 選択データが見つからない時
        If SW_DATAEXIST.Length = 0 Then Exit Sub
        ' Confirmation text comes from the XML message file; answering No leaves before the undo
        ' snapshot.
        If vbNo = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "PopMenu", _
                               "Item" & PF_XMLSTRING_INDEX("Delete"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), _
                               Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

        Dim ctlx As PictureBox
        S_REC_UNDOREDO()
        '------ 該当項目を削除
        For Each SW_EXIST As DataRow In SW_DATAEXIST
            '------ 削除項目をTrue
            SW_EXIST.Item("CtlDelete") = True
            'マーカー削除
            CSMarkerPictureBox_Delete(SW_EXIST)
            '------ CtlをVisible = Falsを設定
            ctlx = DirectCast(SW_EXIST.Item(PD_IMAGEDATAwCtlObj), PictureBox)
            ' Rows are only flagged CtlDelete and their control hidden, not removed, so the
            ' CtlDelete = False filters in every command skip them from now on.
            ctlx.Visible = False
            ' Detaching the mouse and key handlers stops the hidden control from reacting or
            ' starting a drag.
            RemoveHandler ctlx.MouseDown, AddressOf CSFormatPictureBox_MouseDown                            '2012/02/17
            RemoveHandler ctlx.MouseUp, AddressOf CSFormatPictureBox_MouseUp                                '2015/01/22
            RemoveHandler ctlx.MouseMove, AddressOf CSFormatPictureBox_MouseMove                            '2012/02/17
            RemoveHandler ctlx.PreviewKeyDown, AddressOf PS_PreviewKeyDown

            ctlx = Nothing
        Next SW_EXIST
        S_PICTURE_STRING()
        S_EDITCHECK = True
    End Sub
    '------------------- Edit Labeledit ------------------
    Private Sub S_RET_LABELEDIT()
        '------ Cntrol情報取り込み
        '------ 既存データを検索
        Dim SW_DATAEXIST() As DataRow
        ' Adds ImgType = 0 to the usual filter, so only items of that type are edited here.
        SW_DATAEXIST = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlSelect = True And ImgLock = False And ImgType = 0")


        '------ 選択データが見つからない時
        If SW_DATAEXIST.Length = 0 Then Exit Sub
        ' Only the first matching row's text seeds the dialog, even when several are selected.
        For Each SW_EXIST As DataRow In SW_DATAEXIST
            PD_PRINTIMAGE_SET.sTEXT = SW_EXIST.Item(PD_IMAGEDATA_TEXT).ToString
            Exit For
        Next SW_EXIST
        '------ 初期値表示する設定の変更
        Dim dSLabel As New dSLabel
        dSLabel.Tag = Me.Text
        dSLabel.strLabelText = PD_PRINTIMAGE_SET.sTEXT
        ' Undo is recorded only when the dialog returns OK.
        If System.Windows.Forms.DialogResult.OK = dSLabel.ShowDialog() Then
            S_REC_UNDOREDO()
            '------ 初期値をデータに設定していく
            For Each SW_EXIST As DataRow In SW_DATAEXIST
                ' The same text goes to every selected row, and the digit column gets its byte
                ' count under P_SJis rather than its character count.
                SW_EXIST.Item(PD_IMAGEDATA_TEXT) = dSLabel.strLabelText
                'ラベルの時の処理
                '２バイト計算
                SW_EXIST.Item(PD_IMAGEDATAwDigit) = P_SJis.GetByteCount(dSLabel.strLabelText)
                'リサイズ・リストの再構成
                S_TARGETRESIZE(SW_EXIST)
                'Moveイベントの設定
                CSMarkerPictureBox_Move(SW_EXIST)
                ' Resizing may change the control's bounds, so all four are copied back into the
                ' row.
                With DirectCast(SW_EXIST(PD_IMAGEDATAwCtlObj), PictureBox)
                    SW_EXIST.Item(PD_IMAGEDATAwCtlLeft) = .Left
                    SW_EXIST.Item(PD_IMAGEDATAwCtlTop) = .Top
                    SW_EXIST.Item(PD_IMAGEDATAwCtlWidth) = .Width
                    SW_EXIST.Item(PD_IMAGEDATAwCtlHeight) = .Height
                End With
            Next SW_EXIST
            S_PICTURE_STRING()
            S_EDITCHECK = True
        End If
    End Sub

    ''' <summary>
    ''' dSFieldAdd receives the form, main picture box, panel, margins and the shared table, so
    ''' adding the item happens inside that dialog. This method takes no undo snapshot and only
    ''' refreshes when OK is returned.
    ''' </summary>
    Private Sub S_RET_ITEMADD()
        Dim objSRFA As New dSFieldAdd

        With objSRFA
            .Custom_FORM = Me                       '選択可能
            .Custom_PictureBox = S_MAINPICTUREBOX
            .Custom_PANL = picBox
            .Text = Me.Text
            .csMarginLeft = S_PAPERMARGIN_LEFT_P
            .csMarginTop = S_PAPERMARGIN_TOP_P
            .csDATATABLE_ADDITEM = S_DATATABLE_FORMAT

            .ShowDialog(Me)
            If .DialogResult = DialogResult.OK Then
                S_PICTURE_STRING()
                S_EDITCHECK = True
            End If
        End With
    End Sub
    '-------------- CntrolのMouseDownイベント---------------2011/09/20
    Private Sub CSFormatPictureBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the left button selects or starts a drag.
        If Not System.Windows.Forms.MouseButtons.Left = e.Button Then
            Exit Sub
        End If
        '2014/10/22 複数選択の移動(コントロール押された場合)
        Dim PHACHECK As Boolean = False
        '2014/10/22
        '------ Original Value設定
        Dim ctlTemp As PictureBox = DirectCast(sender, PictureBox)                                                  '2012/04/23
        Dim pn As Point = Cursor.Position()
        ' Screen position at press time, the reference point for measuring drag distance.
        S_ORIGINALPOINT = Cursor.Position
        Console.WriteLine("S_ORIGINALPOINT(X=" & S_ORIGINALPOINT.X & "/Y=" & S_ORIGINALPOINT.Y & ")")
        '------ Original Control取得
        Dim SW_DATAEXIST() As DataRow
        ' Finds the clicked control's row by name. PHACHECK records whether it was already
        ' selected before this click, which decides whether others are cleared and markers added.
        SW_DATAEXIST = S_DATATABLE_FORMAT.Select("CtlDelete = False And CtlName = '" & ctlTemp.Name.ToString & "'")
        If True = SW_DATAEXIST(0).Item(PD_IMAGEDATAwCtlSelect) Then
            PHACHECK = True
        End If

        ' MouseMoveイベントの設定
        RemoveHandler ctlTemp.MouseMove, AddressOf CSFormatPictureBox_MouseMove
        ' Removing first keeps exactly one MouseMove handler on the control, since RemoveHandler
        ' does nothing when none is attached.
        AddHandler ctlTemp.MouseMove, AddressOf CSFormatPictureBox_MouseMove

        Dim scon As Integer = 0
        Dim WK As String = Nothing
        Dim wWB As String = Nothing
        Dim wH As String = Nothing

        ' The clicked control's name, used in the filters below to tell it apart from the rest of
        ' the selection.
        S_MOUSEDOWN = ctlTemp.Name

        '2014/10/22追記
        If Not PHACHECK Then
            '選択中のオブジェクト削除
            If Not Windows.Forms.Control.ModifierKeys = Keys.Control Then
                ' Clicking an unselected item without Ctrl clears every other selection, its
                ' MouseMove handler and markers. The check is exact equality, so Ctrl combined
                ' with Shift or Alt also clears.
                SW_DATAEXIST = S_DATATABLE_FORMAT.Select("CtlDelete = False And ImgLock = False And CtlSelect = True And CtlName <> '" & S_MOUSEDOWN & "'")
                If 0 < SW_DATAEXIST.Length Then
                    For Each SW_EXIST As DataRow In SW_DATAEXIST
                        With DirectCast(SW_EXIST.Item(PD_IMAGEDATAwCtlObj), PictureBox)
                            RemoveHandler .MouseMove, AddressOf CSFormatPictureBox_MouseMove
                        End With
                        SW_EXIST.Item(PD_IMAGEDATAwCtlSelect) = False
                        CSMarkerPictureBox_Delete(SW_EXIST)
                    Next SW_EXIST
                End If
            End If
        End If

        '選択中データを選択したコントロール(start)
        SW_DATAEXIST = S_DATATABLE_FORMAT.Select("CtlName = '" & S_MOUSEDOWN & "'")
        ' This lookup does not filter on CtlDelete and returns silently if the name is not found.
        If 0 = SW_DATAEXIST.Length Then Exit Sub
        For Each SW_EXIST As DataRow In SW_DATAEXIST
            SW_EXIST.Item("CtlSelect") = True
            ' A locked item is still marked selected, but it gets no bring-to-front, drag origin
            ' or markers.
            If SW_EXIST.Item("ImgLock") = True Then
                Exit Sub
            End If
            With DirectCast(SW_EXIST(PD_IMAGEDATAwCtlObj), PictureBox)
                .BringToFront()
                S_ORIGINALNAME = .Name
                ' Holds the click offset inside the control, not its size.
                S_ORIGINALSIZE = New Size(e.X, e.Y)
            End With
            '選択中データを選択したコントロール(end)

            If False = PHACHECK Then
                ' Markers are added only for a newly selected item, because an already selected
                ' one has them.
                CSMarkerPictureBox_AddNew(SW_EXIST)
            End If
            ' Only the first row with this name is handled.
            Exit For
        Next SW_EXIST
    End Sub
End Class
