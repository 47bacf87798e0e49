' Saves the card layout held in PD_CARD_CONTROL to the SMCARDFORM table and opens the dSCMultiple
' dialog for reference-window and grid settings. Saving disposes the controls in S_CONT, resets
' rectangle borders, empties the table and inserts one row per used slot. It then reads the rows
' back, ordered by position, into PD_ORIG_CONTROL, dividing sizes by PD_PIXELSMM_X/Y and taking
' IME mode, mask and data type from PD_DATATABLE_MASKALL. The reference methods pass a slot's
' window geometry to the dialog divided by the pixel factors. The grid method reserves slot 999,
' and when the dialog returns OK it adds a transparent rectangle tagged 999 to S_CONT.
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.PowerPacks


Partial Public Class fSCset
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 書式保存処理
    ''' </summary>
    Private Sub S_RET_SAVE()

        ' Holds the Insert column list, which is reused as the prefix of every row's statement.
        Dim sBuffer As String

        ' Answering No to the confirmation returns before anything is disposed or deleted.
        If MsgBoxResult.No = PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Run"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing) Then Exit Sub

        Console.WriteLine("START:" & Date.Now)

        ' Names are collected first and disposed in a second loop because disposing a control
        ' removes it from Controls, which would shift the indexes inside a single loop.
        If 0 < Me.S_CONT.Controls.Count Then
            Dim strBuffer(Me.S_CONT.Controls.Count - 1) As String
            For I = 0 To Me.S_CONT.Controls.Count - 1
                strBuffer(I) = Me.S_CONT.Controls(I).Name
            Next
            For I = 0 To strBuffer.Length - 1
                Me.S_CONT.Controls(strBuffer(I)).Dispose()
            Next
        End If

        ' Each rectangle's border goes back to its slot's stored color, which removes the
        ' PD_TARGETCOLOR highlight that S_RET_REFERENCE uses to find the selection; each Tag must
        ' parse as a slot index from 0 to 999.
        For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
            Dim shpRect As PowerPacks.RectangleShape = Nothing
            If TypeOf itmShp Is PowerPacks.RectangleShape = True Then
                shpRect = CType(itmShp, PowerPacks.RectangleShape)
                shpRect.BorderColor = PD_CARD_CONTROL(CInt(shpRect.Tag.ToString())).sBORDERCOLOR
                shpRect = Nothing
            End If
        Next

        Console.WriteLine("Delete:" & Date.Now)

        ' The table is emptied and rebuilt, so rows for slots that are no longer used disappear.
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        PD_SQLWORK = "Delete * From SMCARDFORM"
        PD_command_DATA.CommandText = PD_SQLWORK
        PD_command_DATA.ExecuteNonQuery()
        sBuffer = "Insert Into SMCARDFORM(CtlType, CtlDataNo,CtlMaxDigit,CtlTop,CtlLeft,CtlHeight,CtlWidth,CtlFontName,CtlFontSize,CtlFontBold,CtlFontItalic,CtlFontUnderLine,CtlFontStrike,CtlForeColor,CtlBackColor,CtlBorderWidth,CtlBorderColor,CtlTabIndex,CtlAlign,CtlText,CtlMultiLineDigit,CtlMultiLineLine,CtlReferenceTop,CtlReferenceLeft,CtlReferenceHeight,CtlReferenceWidth,CtlReferenceFontName,CtlReferenceFontSize,CtlGridWindowTop,CtlGridWindowLeft,CtlGridColumnWidth,CtlGridRowHeight,CtlGridFontName,CtlGridFontSize) "
        Dim sValue As String = ""

        Console.WriteLine("SQL:" & Date.Now)

        ' Slots 0 to 999 are scanned, and only those with sUSE True are written, including slot
        ' 999 once S_RET_GRIDSET has marked it.
        For intC As Integer = 0 To 999
            If PD_CARD_CONTROL(intC).sUSE = True Then

                sValue = "Values("
                With PD_CARD_CONTROL(intC)
                    sValue = sValue & .sTYPE & ","
                    sValue = sValue & .sDATANO & ","
                    sValue = sValue & .sMAXDIGIT & ","
                    sValue = sValue & .sCTLTOP & ","
                    sValue = sValue & .sCTLLEFT & ","
                    sValue = sValue & .sCTLHEIGHT & ","
                    sValue = sValue & .sCTLWIDTH & ","
                    sValue = sValue & "'" & .sFONT.Name & "',"
                    sValue = sValue & .sFONT.Size & ","
                    ' Booleans are written as their True/False text and read back with CType to
                    ' Boolean.
                    sValue = sValue & .sFONT.Bold.ToString & ","
                    sValue = sValue & .sFONT.Italic.ToString & ","
                    sValue = sValue & .sFONT.Underline.ToString & ","
                    sValue = sValue & .sFONT.Strikeout.ToString & ","
                    ' Colors are stored as signed ARGB integers, for example opaque white gives
                    ' -1, and are rebuilt later with Color.FromArgb.
                    sValue = sValue & .sFORECOLOR.ToArgb & ","
                    sValue = sValue & .sBACKCOLOR.ToArgb & ","
                    sValue = sValue & .sBORDERWIDTH & ","
                    sValue = sValue & .sBORDERCOLOR.ToArgb & ","
                    sValue = sValue & .sTABINDEX & ","
                    sValue = sValue & .sALIGN & ","
                    ' CtlText is the only value bound as a parameter; OleDb binds by position, so
                    ' this placeholder receives the @CtlText value added below.
                    sValue = sValue & "?,"
                    sValue = sValue & .sMULTILINEDIGIT & ","
                    sValue = sValue & .sMULTILINELINE & ","
                    ' 19 times the pixel factor is subtracted before storage, e.g. with
                    ' PD_PIXELSMM_Y = 4 a reference top of 100 is stored as 24.
                    sValue = sValue & (.sREFERENCETOP - (19 * PD_PIXELSMM_Y)) & ","
                    sValue = sValue & (.sREFERENCELEFT - (19 * PD_PIXELSMM_X)) & ","
                    sValue = sValue & .sREFERENCEHEIGHT & ","
                    sValue = sValue & .sREFERENCEWIDTH & ","
                    ' Without a reference font, the main font's name and size are stored instead,
                    ' so these columns always get a value.
                    If .sREFERENCEFONT IsNot Nothing Then
                        sValue = sValue & "'" & .sREFERENCEFONT.Name & "',"
                        sValue = sValue & .sREFERENCEFONT.Size & ","
                    Else
                        sValue = sValue & "'" & .sFONT.Name & "',"
                        sValue = sValue & .sFONT.Size & ","
                    End If
                    ' 4.752 is subtracted from the grid window position, e.g. a top of 10 is
                    ' stored as 5.248.
                    sValue = sValue & (.sGRIDWINDOWTOP - 4.752F) & ","
                    sValue = sValue & (.sGRIDWINDOWLEFT - 4.752F) & ","
                    ' The column-width value is stored as quoted text.
                    sValue = sValue & "'" & .sGRIDCOLUMNWIDTH & "',"
                    sValue = sValue & .sGRIDROWHEIGHT & ","
                    ' Without a grid font, the main font fills the grid font columns, in the same
                    ' way as the reference font.
                    If .sGRIDFONT IsNot Nothing Then
                        sValue = sValue & "'" & .sGRIDFONT.Name & "',"
                        sValue = sValue & .sGRIDFONT.Size & ")"
                    Else
                        sValue = sValue & "'" & .sFONT.Name & "',"
                        sValue = sValue & .sFONT.Size & ")"
                    End If
                    PD_command_DATA.CommandText = sBuffer & sValue
                    ' Clearing before each row keeps exactly one parameter for the single
                    ' placeholder, and a Nothing text is sent as an empty string.
                    PD_command_DATA.Parameters.Clear()
                    PD_command_DATA.Parameters.AddWithValue("@CtlText", If(.sTEXT, ""))
                    PD_command_DATA.ExecuteNonQuery()
                End With
            End If
        Next
        ' Cleared again so that later commands on the shared PD_command_DATA carry no leftover
        ' parameter.
        PD_command_DATA.Parameters.Clear()

        Console.WriteLine("DIM:" & Date.Now)

        Dim int_Cnt As Integer

        ' Rows come back ordered by top and then left, so PD_ORIG_CONTROL indexes follow screen
        ' position, not slot numbers.
        PD_SQLWORK = "Select * From SMCARDFORM Order By CtlTop,CtlLeft"
        PDADAPTER_DATA = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)

        PD_DATATABLE_FORM = New DataTable
        PDADAPTER_DATA.Fill(PD_DATATABLE_FORM)

        ' With no rows this gives an empty array and the loop below does not run.
        ReDim PD_ORIG_CONTROL(PD_DATATABLE_FORM.Rows.Count - 1)
        int_Cnt = 0
        With PD_DATATABLE_FORM
            For I = 0 To .Rows.Count - 1

                PD_ORIG_CONTROL(I).sTEXT = .Rows(I).Item("CtlText").ToString
                PD_ORIG_CONTROL(I).sFONT = New System.Drawing.Font(.Rows(I).Item("CtlFontName").ToString, CType(.Rows(I).Item("CtlFontSize").ToString, Single))
                ' Styles are OR-ed one at a time onto the current font, so any combination of
                ' bold, italic, strikeout and underline builds up.
                If CType(.Rows(I).Item("CtlFontBold"), Boolean) = True Then PD_ORIG_CONTROL(I).sFONT = New Font(PD_ORIG_CONTROL(I).sFONT, PD_ORIG_CONTROL(I).sFONT.Style Or FontStyle.Bold)
                If CType(.Rows(I).Item("CtlFontItalic"), Boolean) = True Then PD_ORIG_CONTROL(I).sFONT = New Font(PD_ORIG_CONTROL(I).sFONT, PD_ORIG_CONTROL(I).sFONT.Style Or FontStyle.Italic)
                If CType(.Rows(I).Item("CtlFontStrike"), Boolean) = True Then PD_ORIG_CONTROL(I).sFONT = New Font(PD_ORIG_CONTROL(I).sFONT, PD_ORIG_CONTROL(I).sFONT.Style Or FontStyle.Strikeout)
                If CType(.Rows(I).Item("CtlFontUnderLine"), Boolean) = True Then PD_ORIG_CONTROL(I).sFONT = New Font(PD_ORIG_CONTROL(I).sFONT, PD_ORIG_CONTROL(I).sFONT.Style Or FontStyle.Underline)
                ' The save stored slot values as they were, so dividing here gives PD_ORIG_CONTROL
                ' scaled values, e.g. CtlLeft 200 with PD_PIXELSMM_X = 4 gives 50.
                PD_ORIG_CONTROL(I).sCTLLEFT = CType(.Rows(I).Item("CtlLeft").ToString, Single) / PD_PIXELSMM_X
                PD_ORIG_CONTROL(I).sCTLTOP = CType(.Rows(I).Item("CtlTop").ToString, Single) / PD_PIXELSMM_Y
                PD_ORIG_CONTROL(I).sCTLHEIGHT = CType(.Rows(I).Item("CtlHeight").ToString, Single) / PD_PIXELSMM_Y
                PD_ORIG_CONTROL(I).sCTLWIDTH = CType(.Rows(I).Item("CtlWidth").ToString, Single) / PD_PIXELSMM_X
                PD_ORIG_CONTROL(I).sFORECOLOR = Color.FromArgb(.Rows(I).Item("CtlForeColor").ToString)
                PD_ORIG_CONTROL(I).sBACKCOLOR = Color.FromArgb(.Rows(I).Item("CtlBackColor").ToString)
                PD_ORIG_CONTROL(I).sBORDERWIDTH = CType(.Rows(I).Item("CtlBorderWidth").ToString, Single) / PD_PIXELSMM_X
                PD_ORIG_CONTROL(I).sBORDERCOLOR = Color.FromArgb(.Rows(I).Item("CtlBorderColor").ToString)
                ' The data number is kept in int_Cnt because it also selects a row of
                ' PD_DATATABLE_MASKALL below.
                int_Cnt = CInt(.Rows(I).Item("CtlDataNo").ToString)
                PD_ORIG_CONTROL(I).sALIGN = CInt(.Rows(I).Item("CtlAlign").ToString)
                PD_ORIG_CONTROL(I).sDATANO = int_Cnt
                PD_ORIG_CONTROL(I).sGRIDCOLUMNWIDTH = .Rows(I).Item("CtlGridColumnWidth").ToString
                PD_ORIG_CONTROL(I).sGRIDROWHEIGHT = CType(.Rows(I).Item("CtlGridRowHeight").ToString, Integer)
                PD_ORIG_CONTROL(I).sGRIDWINDOWLEFT = CType(.Rows(I).Item("CtlGridWindowLeft").ToString, Single) / PD_PIXELSMM_X
                ' The grid window was stored less 4.752, so a saved top of 10 with PD_PIXELSMM_Y =
                ' 4 comes back as 5.248 / 4 = 1.312.
                PD_ORIG_CONTROL(I).sGRIDWINDOWTOP = CType(.Rows(I).Item("CtlGridWindowTop").ToString, Single) / PD_PIXELSMM_Y
                PD_ORIG_CONTROL(I).sGRIDFONT = New System.Drawing.Font(.Rows(I).Item("CtlGridFontName").ToString, CType(.Rows(I).Item("CtlGridFontSize").ToString, Single))
                PD_ORIG_CONTROL(I).sMAXDIGIT = CType(.Rows(I).Item("CtlMaxDigit").ToString, Integer)
                PD_ORIG_CONTROL(I).sMULTILINEDIGIT = CType(.Rows(I).Item("CtlMultiLineDigit").ToString, Integer)
                PD_ORIG_CONTROL(I).sMULTILINELINE = CType(.Rows(I).Item("CtlMultiLineLine").ToString, Integer)
                ' The reference position was stored less 19 times the factor, so a slot left of
                ' 200 with factor 4 is stored as 124 and reads back as 31, which is 19 below 200 /
                ' 4.
                PD_ORIG_CONTROL(I).sREFERENCELEFT = CType(.Rows(I).Item("CtlReferenceLeft").ToString, Single) / PD_PIXELSMM_X
                PD_ORIG_CONTROL(I).sREFERENCETOP = CType(.Rows(I).Item("CtlReferenceTop").ToString, Single) / PD_PIXELSMM_Y
                PD_ORIG_CONTROL(I).sREFERENCEFONT = New System.Drawing.Font(.Rows(I).Item("CtlReferenceFontName").ToString, CType(.Rows(I).Item("CtlReferenceFontSize").ToString, Single))
                PD_ORIG_CONTROL(I).sTYPE = CType(.Rows(I).Item("CtlType").ToString, Integer)
                PD_ORIG_CONTROL(I).sTABINDEX = CType(.Rows(I).Item("CtlTabIndex").ToString, Integer)
                PD_ORIG_CONTROL(I).sUSE = True

                ' Types 0, 100 and 110 get no IME, mask or data-type settings.
                Select Case PD_ORIG_CONTROL(I).sTYPE
                    Case 0, 100, 110
                    Case Else
                        ' Data numbers 0 and 501 take a fixed IME value without using the mask
                        ' table; any other number n reads row n - 1, so data number 1 maps to row
                        ' 0.
                        Select Case int_Cnt
                            Case 0, 501
                                PD_ORIG_CONTROL(I).sIMEMODE = "オフ"
                            Case Else
                                PD_ORIG_CONTROL(I).sIMEMODE = PD_DATATABLE_MASKALL.Rows(int_Cnt - 1).Item("F_Ime").ToString
                                PD_ORIG_CONTROL(I).sFORMATSTRING = PD_DATATABLE_MASKALL.Rows(int_Cnt - 1).Item("F_InputMask").ToString
                                ' The F_Type text chooses the codes: the numeric type gives data
                                ' type 1 and mask 2, the date type 2 and 3, the date-time type 4
                                ' and 3.
                                Select Case PD_DATATABLE_MASKALL.Rows(int_Cnt - 1).Item("F_Type").ToString
                                    Case "数値"
                                        PD_ORIG_CONTROL(I).sDATATYPE = 1
                                        PD_ORIG_CONTROL(I).sINPUTMASK = 2
                                    Case "日付"
                                        PD_ORIG_CONTROL(I).sDATATYPE = 2
                                        PD_ORIG_CONTROL(I).sINPUTMASK = 3
                                        ' In VB, comparing a string to Nothing is also true for an
                                        ' empty string, so a blank F_InputMask gets this default
                                        ' format.
                                        If PD_ORIG_CONTROL(I).sFORMATSTRING = Nothing Then PD_ORIG_CONTROL(I).sFORMATSTRING = "yyyy/MM/dd"
                                    Case "日時"
                                        PD_ORIG_CONTROL(I).sDATATYPE = 4
                                        PD_ORIG_CONTROL(I).sINPUTMASK = 3
                                        If PD_ORIG_CONTROL(I).sFORMATSTRING = Nothing Then PD_ORIG_CONTROL(I).sFORMATSTRING = "yyyy/MM/dd HH:mm:ss"
                                    Case Else
                                        ' Other types keep sINPUTMASK as it was and keep the
                                        ' format string read from F_InputMask.
                                        PD_ORIG_CONTROL(I).sDATATYPE = 0
                                End Select
                        End Select
                End Select
            Next
        End With
        ' The connection is closed before PF_EXECUTESCALAR runs its own count query.
        If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()
        ' sOriginalLine is set when at least one saved row has type 110.
        If 0 < CInt(PF_EXECUTESCALAR("Select Count([CtlType]) As CT From SMCARDFORM Where CtlType=110", 0, False)) Then
            PD_SYSTEM_SETTING.sOriginalLine = True
        Else
            PD_SYSTEM_SETTING.sOriginalLine = False
        End If
        ' Clearing S_CHANGE marks the layout as saved.
        S_CHANGE = False
        Console.WriteLine("END:" & Date.Now)
        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX("Save"), "MsgBox" & PF_XMLSTRING_INDEX("Complete"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' グリッドの参照画面ダイアログを開く処理
    ''' </summary>
    ''' <param name="intDataNo"></param>
    Private Sub S_RET_GRIDREFERENCE(ByVal intDataNo As Integer)
        ' -1 means no slot has been found; the scan stops at the first slot whose sDATANO equals
        ' intDataNo.
        Dim intTag As Integer
        intTag = -1
        For I = 0 To 999
            If PD_CARD_CONTROL(I).sDATANO = intDataNo Then
                intTag = I
                Exit For
            End If
        Next
        ' -1 is the not-found value, so the dialog is not opened when no slot matches.
        If intTag = -1 Then Exit Sub
        'グリッドの参照画面ダイアログを開く
        Dim frmDial As New dSCMultiple
        frmDial.FormOwnerForm = Me

        '処理区分を設定
        frmDial.customSyori = 1

        'Tagを設定
        frmDial.customTag = intTag

        'フォーム上のTagをデータ項目名にセットする(デフォルト)
        frmDial.intDataNo = PD_CARD_CONTROL(intTag).sDATANO

        'フォーム上の ウィンドウTop,Left をuserform.top,leftにセットする(デフォルト)
        frmDial.intWindowTop = CInt(PD_CARD_CONTROL(intTag).sREFERENCETOP / PD_PIXELSMM_Y)
        ' Values are divided by the pixel factors and rounded by CInt, which rounds halves to
        ' even, e.g. 30 / 4 = 7.5 becomes 8.
        frmDial.intWindowLeft = CInt(PD_CARD_CONTROL(intTag).sREFERENCELEFT / PD_PIXELSMM_X)

        'フォントをセットする
        frmDial.FontSet = PD_CARD_CONTROL(intTag).sREFERENCEFONT

        '書式の Height, Width をセットする
        frmDial.intWindowHeight = CInt(PD_CARD_CONTROL(intTag).sREFERENCEHEIGHT / PD_PIXELSMM_Y)
        ' Height and width are converted with the same divide-and-round step as top and left.
        frmDial.intWindowWidth = CInt(PD_CARD_CONTROL(intTag).sREFERENCEWIDTH / PD_PIXELSMM_X)


        'グリッドの参照画面ダイアログを開く
        frmDial.ShowDialog(Me)

        'データの更新  Top,Left,Height,Width,Font
        PD_CARD_CONTROL(intTag).sREFERENCELEFT = frmDial.intWindowLeft * PD_PIXELSMM_X
        ' Values are multiplied back whatever the dialog result, so a rounded value changes, e.g.
        ' 30 becomes 8 × 4 = 32.
        PD_CARD_CONTROL(intTag).sREFERENCETOP = frmDial.intWindowTop * PD_PIXELSMM_Y
        PD_CARD_CONTROL(intTag).sREFERENCEFONT = frmDial.FontSet
        PD_CARD_CONTROL(intTag).sREFERENCEHEIGHT = frmDial.intWindowHeight * PD_PIXELSMM_Y
        PD_CARD_CONTROL(intTag).sREFERENCEWIDTH = frmDial.intWindowWidth * PD_PIXELSMM_X

        'データの変更フラグをセットする
        S_CHANGE = True
        ' S_CHANGE is set before this, even if nothing was edited in the dialog.
        frmDial.Dispose()
    End Sub

    ''' <summary>
    ''' 参照項目開始処理
    ''' </summary>
    Private Sub S_RET_REFERENCE()
        ' Fills the dialog from the first rectangle whose border is PD_TARGETCOLOR, which marks
        ' the selected item.
        Dim itemTAG As Integer = 0
        Dim int_dataNo = 0
        Dim frmDial As New dSCMultiple
        For Each itmShp As PowerPacks.Shape In S_CONT.Shapes
            Dim shpRect As PowerPacks.RectangleShape = Nothing
            If TypeOf itmShp Is PowerPacks.RectangleShape = True Then
                shpRect = CType(itmShp, PowerPacks.RectangleShape)
                If shpRect.BorderColor = PD_TARGETCOLOR Then
                    itemTAG = CInt(shpRect.Tag.ToString())
                    frmDial.intDataNo = PD_CARD_CONTROL(itemTAG).sDATANO
                    frmDial.intWindowTop = CInt(PD_CARD_CONTROL(itemTAG).sREFERENCETOP / PD_PIXELSMM_Y)
                    frmDial.intWindowLeft = CInt(PD_CARD_CONTROL(itemTAG).sREFERENCELEFT / PD_PIXELSMM_X)
                    frmDial.FontSet = PD_CARD_CONTROL(itemTAG).sREFERENCEFONT
                    frmDial.intWindowHeight = CInt(PD_CARD_CONTROL(itemTAG).sREFERENCEHEIGHT / PD_PIXELSMM_Y)
                    frmDial.intWindowWidth = CInt(PD_CARD_CONTROL(itemTAG).sREFERENCEWIDTH / PD_PIXELSMM_X)

                    frmDial.FormOwnerForm = Me
                    frmDial.Custom_SCONT = S_CONT
                    frmDial.customSyori = 1
                    ' customTag holds the same slot index as itemTAG.
                    frmDial.customTag = CType(shpRect.Tag, Integer)
                    Exit For
                End If
                shpRect = Nothing
            End If
        Next
        ' The dialog opens even when no rectangle matched, with its own defaults, and this method
        ' copies nothing back into PD_CARD_CONTROL.
        frmDial.ShowDialog()
        frmDial.Dispose()

    End Sub

    ''' <summary>
    ''' グリッドの設定をする
    ''' </summary>
    Private Sub S_RET_GRIDSET()
        ' Slot 999 is reserved for the grid and the dialog starts with data number 0.
        Dim frm As New dSCMultiple
        frm.intDataNo = 0           'デフォルトのデータNo
        'PD_CARD_CONTROL初期値は構造体なのでNullにしない
        '(Shapeの指示子は指定なしにする)
        PD_CARD_CONTROL(999).sTYPE = 100
        PD_CARD_CONTROL(999).sUSE = True
        ' The grid window position is divided by the pixel factors and rounded to whole numbers
        ' for the dialog.
        frm.intWindowTop = CInt(PD_CARD_CONTROL(999).sGRIDWINDOWTOP / PD_PIXELSMM_Y)
        frm.intWindowLeft = CInt(PD_CARD_CONTROL(999).sGRIDWINDOWLEFT / PD_PIXELSMM_X)
        frm.FontSet = PD_CARD_CONTROL(999).sGRIDFONT
        frm.FormOwnerForm = Me
        frm.Custom_SCONT = S_CONT
        frm.intOwnWidth = S_PANELWIDTH
        frm.intOwnHeight = S_PANELHEIGHT
        ' Only on OK does S_BMPLINE take the dialog's bitmap and the grid shape get created.
        If DialogResult.OK = frm.ShowDialog() Then
            S_BMPLINE = frm.BMPIMAGE
            Dim itmShp As New PowerPacks.RectangleShape
            With itmShp
                ' Transparent border and selection colors leave the shape invisible while it still
                ' takes mouse and key events through the same handlers as other shapes.
                .Name = "CTL" & 999
                .BackColor = Color.White
                .BackStyle = PowerPacks.BackStyle.Transparent
                .BorderColor = Color.Transparent
                .BorderWidth = 1
                .BorderStyle = DashStyle.Solid
                .SelectionColor = Color.Transparent
                ' Top is fixed at 0 and the left edge comes from slot 999's sCTLLEFT divided by
                ' the X factor.
                .Location = New Point(CType(PD_CARD_CONTROL(999).sCTLLEFT / PD_PIXELSMM_X, Integer), 0)
                .Size = New Size(CInt(PD_CARD_CONTROL(999).sCTLWIDTH / PD_PIXELSMM_X), CInt(PD_CARD_CONTROL(999).sCTLHEIGHT / PD_PIXELSMM_Y))
                ' Tag 999 links the shape to its slot, so S_RET_SAVE can reset its border from
                ' slot 999.
                .Tag = 999
            End With
            itmShp.Parent = S_CONT

            AddHandler itmShp.MouseDown, AddressOf itmShp_MouseDown
            AddHandler itmShp.PreviewKeyDown, AddressOf S_PICT_PreviewKeyDown
            ' The picture is redrawn after the grid bitmap and shape are in place.
            S_RET_PICPRINT()
            S_PICT.Refresh()
        Else
            ' Cancelling clears the grid bitmap but leaves slot 999 marked as used.
            S_BMPLINE = Nothing
        End If
        frm.Dispose()

    End Sub

End Class
