' Registers and edits a form's printer settings: it loads the form's row joined with one
' printer-setting row, shows printer, paper, margin, imposition, label and rotation values, and on
' OK writes them to the database and copies them into CS_DataRows for the caller. The caller sets
' CS_Syori (0 new form, 1 update, 2 extra setting for an existing form), CS_FormNo, CS_SettingNo
' and CS_Menu before the form loads, because DsPrintFormNew_Load builds its query and picks its
' title from them. One PrintDocument, S_Doc, carries the chosen printer and page settings between
' the printer combo, the driver's property sheet and the add-paper dialog. buttonOK_Click reads
' the DEVMODE from S_Doc and saves it as DriverData. Table names switch from the PP to the PL
' family on the menu code MS8201 or on CS_Menu, and sizes are shown in millimetres converted from
' the hundredths of an inch that System.Drawing.Printing uses.
Option Explicit On
Option Strict On
Imports System.Data.OleDb
Imports basXML
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Security.Permissions
Imports System.Globalization

Partial Public Class DsPrintFormNew
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Message structure shared by the message boxes in Load, TxtBox_LostFocus and
    ''' textFormNo_Validating; buttonOK_Click declares a local of the same name, which hides this
    ''' field inside that method.
    ''' </summary>
    Private sMsg As New basXML.PD_XML_MSGBOX_TYPE
    ' キー押下時
    <UIPermission(SecurityAction.Demand, Window:=UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Enter without Ctrl or Alt acts like Tab: plain Enter moves focus forward and Shift+Enter
        ' moves it back, since ProcessTabKey takes True for forward. Returning True keeps the key
        ' from reaching the default button, so Enter never presses OK; every other key goes to the
        ' base handler.
        If ((keyData And Keys.KeyCode) = Keys.Return) AndAlso ((keyData And (Keys.Control Or Keys.Alt)) = Keys.None) Then
            Me.ProcessTabKey(Not ((keyData And Keys.Shift) = Keys.Shift))
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
    ' プロパティ---------------------------------------------------
    ' フォームモードプロパティ
    ' フォーム番号プロパティ
    Public Property CS_FormNo As Integer = 0
    ''' <summary>
    ''' In modes 1 and 2, CS_FormNo and CS_FormName are shown in disabled boxes and replace the
    ''' values loaded from the row; in mode 1, CS_FormNo is also the key of the UPDATE.
    ''' </summary>
    Public Property CS_FormName As String = ""
    ''' <summary>
    ''' Chooses which printer-setting row Load joins to the form; after an insert in modes 0 and 2
    ''' it holds the newly assigned number, so the caller can read it back.
    ''' </summary>
    Public Property CS_SettingNo As Integer
    ''' <summary>
    ''' Processing mode read by Load and buttonOK_Click: 0 inserts a new form with its first
    ''' setting, 1 updates setting CS_SettingNo, 2 adds another setting to an existing form.
    ''' </summary>
    Public Property CS_Syori As Byte = 0
    ''' <summary>
    ''' In Load, 2 selects the PL tables just as the menu code MS8201 does; in an update, 1 forces
    ''' PPPrinter and 2 forces PLPrinter whatever the menu code is.
    ''' </summary>
    Public Property CS_Menu As Byte = 0

    ' サブフォームの参照
    Public Property CS_DataRows As DataRow

    ''' <summary>
    ''' Checks the required boxes in order, reads the current driver DEVMODE, saves according to
    ''' CS_Syori, then copies every screen value into CS_DataRows and closes with OK. A failed check
    ''' shows a message, focuses the box and returns with the dialog still open, so nothing is
    ''' written. Numeric boxes go through SqlInt and SqlNum while the SQL is built, so text that
    ''' does not parse throws before any statement runs.
    ''' </summary>
    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        ' プロパティにセット
        ' セット データ追加（追加ボタン）時
        Dim wFORMSETTINGNO As Integer = 0
        Dim wSQLTABLE As String = ""
        Dim sMsg As basXML.PD_XML_MSGBOX_TYPE
        sMsg = New basXML.PD_XML_MSGBOX_TYPE

        ' The form number must be neither blank nor the text "0"; the name, printer and paper name
        ' boxes must not be blank.
        If Me.textFormNo.Text = "" Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                              Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("textFormNo"),
                              "MsgBox" & basXML.PF_XMLSTRING_INDEX("Null"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Me.textFormNo.Focus()
            Exit Sub
        End If
        If Me.textFormNo.Text = "0" Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                              Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("textFormNo"),
                              "MsgBox" & basXML.PF_XMLSTRING_INDEX("Zero"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Me.textFormNo.Focus()
            Exit Sub
        End If
        If Me.textFormName.Text = "" Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                              Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("textFormName"),
                              "MsgBox" & basXML.PF_XMLSTRING_INDEX("Null"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Me.textFormName.Focus()
            Exit Sub
        End If

        If Me.comboPrinter.Text = "" Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                              Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("comboPrinter"),
                              "MsgBox" & basXML.PF_XMLSTRING_INDEX("Null"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Me.comboPrinter.Focus()
            Exit Sub
        End If
        If Me.textPaperSize.Text = "" Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                              Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("textPaperSize"),
                              "MsgBox" & basXML.PF_XMLSTRING_INDEX("Null"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Me.textPaperSize.Focus()
            Exit Sub
        End If
        ' Stays Nothing when winspool is missing, and the block after End Select then stores that
        ' Nothing in CS_DataRows("DriverData").
        Dim DriverData As Byte()

        Dim Dev1 As IntPtr = IntPtr.Zero
        Dim Dev2 As IntPtr = IntPtr.Zero
        Dim Dev3 As IntPtr = IntPtr.Zero
        Dim Dev4 As IntPtr = IntPtr.Zero
        Dim Dev5 As IntPtr = IntPtr.Zero
        ' Hex literal prefix for the DEVMODE bytes. After the copy it holds two hex digits per
        ' byte, so bytes 01 and A0 give "0x01A0", and it goes into the SQL unquoted. If the driver
        ' could not be read, it stays the bare prefix.
        Dim wStrData As String = "0x"
        ' The outer Try catches only DllNotFoundException. The inner Finally releases both DEVMODE
        ' copies and the printer handle even when a call throws or OpenPrinter fails.
        Try
        Try
            Dim pname As String = S_Doc.PrinterSettings.PrinterName.ToString()

            ' Each GetHdevmode call returns a new global memory handle holding the DEVMODE for
            ' S_Doc's printer and page settings. Two separate copies are taken and locked, and
            ' Finally unlocks and frees each one.
            Dev1 = S_Doc.PrinterSettings.GetHdevmode(S_Doc.DefaultPageSettings)
            Dev5 = S_Doc.PrinterSettings.GetHdevmode(S_Doc.DefaultPageSettings)
            Dev2 = GlobalLock(Dev1)
            Dev4 = GlobalLock(Dev5)
            ' If OpenPrinter fails, the dialog stays open without saving; Finally still runs and
            ' hands ClosePrinter the zero handle.
            If Not OpenPrinter(pname, Dev3, IntPtr.Zero) Then
                Exit Sub
            Else
                Dim sz As Integer
                ' With null buffers and mode 0, DocumentProperties returns the byte size of the
                ' driver's full DEVMODE, private part included. DriverData is sized to exactly
                ' that, and the copy reads that many bytes from the second locked copy.
                ' LoadPrinterSetting later checks the stored length against this same size.
                sz = DocumentProperties(Me.Handle, Dev3, pname, IntPtr.Zero, IntPtr.Zero, 0)
                ReDim DriverData(sz - 1)
                System.Runtime.InteropServices.Marshal.Copy(Dev4, DriverData, 0, sz)
                wStrData = wStrData & BitConverter.ToString(DriverData).Replace("-", "")
                ' Under system kind 3, the raw bytes also go onto the caller's row at once.
                If BasConst.PD_SYSTEM_SETTING.sSyskbn = 3 Then
                    Me.CS_DataRows.Item("DriverData") = DriverData
                End If
            End If
        Finally
            GlobalUnlock(Dev1)
            GlobalFree(Dev1)
            GlobalUnlock(Dev5)
            GlobalFree(Dev5)
            ClosePrinter(Dev3)
        End Try
        Catch ex As DllNotFoundException
            ' No winspool on this host (Mono, whose GetHdevmode is not implemented either): the setting is saved
            ' with empty driver data, and printing applies its named paper, tray and orientation.
        End Try

        ' Modes 0 and 2 insert a new printer-setting row. Mode 1 either only edits CS_DataRows
        ' (system kind 3) or runs an UPDATE. The block after End Select runs in every mode.
        Select Case Me.CS_Syori
            Case 0, 2 ' 登録時 データ追加時
                ' Only a new form gets a form-table row and its own image table; mode 2 reuses the
                ' ones that already exist.
                If Me.CS_Syori = 0 Then
                    ' テーブル追加
                    wSQLTABLE = "PPTable"
                    ' The menu code MS8201 switches each table in this method from the PP family
                    ' to the PL family.
                    If BasConst.PD_SYORI.sMenuRet = "MS8201" Then
                        wSQLTABLE = "PLTable"
                    End If
                    ' The name is quoted with its single quotes doubled, so A'B is written as
                    ' 'A''B'; the number passes through SqlInt.
                    BasConst.PD_SQLWORK = "Insert Into " & wSQLTABLE & " (FormNo,FormName) " &
                                          "Values(" & SqlInt(Me.textFormNo.Text) & ",'" & Replace(Me.textFormName.Text, "'", "''") & "')"
                    basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 0, False)
                    ' A form table that the drop job copied (SELECT INTO, which keeps no defaults, as in Jet) gives the new form
                    ' none: it gets the template's, without which it would not print (OutputPrinter), its print would stop at
                    ' FormPcnt or LinkageSetting and the designer's 機能設定 would not open (Class).
                    FormTableUpdate("Update " & wSQLTABLE & " Set OutputPrinter = True, FormPcnt = 0, LinkageSetting = 0, Class = '1234567890' Where FormNo = ?", Integer.Parse(Me.textFormNo.Text))

                    ' The image table is copied with SELECT INTO under the base name plus the form
                    ' number padded to five digits: form 12 gives PPImg00012, or PLImg00012 under
                    ' MS8201. Numbers above 99999 simply give longer names.
                    wSQLTABLE = "PPImg"
                    If BasConst.PD_SYORI.sMenuRet = "MS8201" Then
                        wSQLTABLE = "PLImg"
                    End If
                    BasConst.PD_SQLWORK = "SELECT * INTO " & wSQLTABLE & Format(Integer.Parse(Me.textFormNo.Text), "00000") &
                                          " FROM " & wSQLTABLE
                    basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 0, False)
                    '登録したフォームのImageテーブルにAutoNoフィールドを追加する
                    If Not basOledb.PF_TABLE_FIELDCHECK(wSQLTABLE & Format(Integer.Parse(Me.textFormNo.Text), "00000"), "AutoNo", 0, Nothing) Then
                        ' The field check makes the ALTER run only when the copied table has no
                        ' AutoNo column, so a copy that already has one is left as it is.
                        BasConst.PD_SQLWORK = "Alter Table " & wSQLTABLE & Format(Integer.Parse(Me.textFormNo.Text), "00000") & " add Column AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY"
                        basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 0, False)
                    End If
                End If

                wSQLTABLE = "PPPrinter"
                If BasConst.PD_SYORI.sMenuRet = "MS8201" Then
                    wSQLTABLE = "PLPrinter"
                End If

                ' The new setting number is one above the highest one in use for this form, or 1
                ' when the form has none; settings 1, 2 and 4 give 5. The count comes back as text
                ' and is compared with "0".
                BasConst.PD_SQLWORK = "SELECT Count(SettingNo) AS Cnt FROM " & wSQLTABLE & " WHERE PFormNo=" & SqlInt(Me.textFormNo.Text)
                If "0" = basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 0, False) Then
                    wFORMSETTINGNO = 1
                Else
                    BasConst.PD_SQLWORK = "SELECT Max(SettingNo) AS Cnt FROM " & wSQLTABLE & " WHERE PFormNo=" & SqlInt(Me.textFormNo.Text)
                    wFORMSETTINGNO = CInt(basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 0, False)) + 1
                End If
                ' Exposes the assigned number to the caller, and the INSERT below writes the same
                ' value.
                CS_SettingNo = wFORMSETTINGNO

                ' データ更新
                BasConst.PD_SQLWORK = "Insert Into " & wSQLTABLE & " " & vbCrLf
                ' The column list and the value list below must stay in the same order, with 24
                ' entries in each; every value is appended further down in column order.
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & " (" & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  PFormNo, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  PFormName, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  SettingNo, " & vbCrLf 'SettingNo追加
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  PrinterName, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  PaperName, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  SourceName, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  MarginTop, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  MarginLeft, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  Landscape, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  PaperHeight, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  PaperWidht, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  ImpositionVartical, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  ImpositionHorizontal, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  LabelSizeHeight, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  LabelSizeWidth, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  SpacingVartical, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  SpacingHorizontal, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  Rotation, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  DefaultCheck, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  GridLine, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  ImpositionCourse, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  Kushizashi, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  Kumisu, " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  DriverData " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & " ) " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "Values " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & " (" & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlInt(Me.textFormNo.Text) & ", " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  '" & Replace(Me.textFormName.Text, "'", "''") & "', " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & wFORMSETTINGNO & ", " & vbCrLf 'SettingNo追加
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  '" & Replace(Me.comboPrinter.Text, "'", "''") & "', " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  '" & Replace(Me.textPaperSize.Text, "'", "''") & "', " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  '" & Replace(Me.textPaperSource.Text, "'", "''") & "', " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlNum(Me.textMarginTop.Text) & ", " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlNum(Me.textMarginLeft.Text) & ", " & vbCrLf

                ' Landscape is stored as 0 when the portrait radio is checked and as 1 otherwise;
                ' Load and LoadPrinterSetting read it back the same way.
                If Me.radioVartical.Checked Then
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  0, " & vbCrLf
                Else
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  1, " & vbCrLf
                End If

                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlNum(Me.textPaperHeight.Text) & ", " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlNum(Me.textPaperWidth.Text) & ", " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlInt(Me.textImpositionVartical.Text) & ", " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlInt(Me.textImpositionHorizontal.Text) & ", " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlNum(Me.textLabelSizeHeight.Text) & ", " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlNum(Me.textLabelSizeWidth.Text) & ", " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlNum(Me.textLabelSpacingVartical.Text) & ", " & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlNum(Me.textLabelSpacingHorizontal.Text) & ", " & vbCrLf
                ' The rotation value is the checked radio's name from its 14th character, just
                ' after the 13 characters of "radioRotation": radioRotation90 gives 90 and
                ' radioRotation0 gives 0. Every control in groupRotation must be a RadioButton for
                ' the loop cast, and exactly one must be checked, or the value list loses an
                ' entry.
                For Each wBTN1 As RadioButton In groupRotation.Controls

                    If wBTN1.Checked = True Then
                        BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & Mid(wBTN1.Name, 14) & ", " & vbCrLf
                    End If
                Next

                ' DefaultCheck: the first setting of a new form becomes its default, while a
                ' setting added in mode 2 does not.
                If Me.CS_Syori = 0 Then
                    ' 新規作成はデフォルトに設定
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  True, " & vbCrLf
                Else
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  False, " & vbCrLf
                End If
                ' GridLine passes through SqlNum, so a blank box throws here; Load and
                ' textGridLine_LostFocus normally fill it with 10.00.
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlNum(Me.textGridLine.Text) & ", " & vbCrLf
                ' ImpositionCourse is 1 for top to bottom and 0 for left to right, the same values
                ' Load reads back.
                If Me.radioTopBottom.Checked Then
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  1, " & vbCrLf
                Else
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  0, " & vbCrLf
                End If
                ' Boolean.ToString gives True or False, which is written unquoted as a boolean
                ' literal.
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & Me.checkKushizashi.Checked.ToString & ", " & vbCrLf

                '組数（空白の場合１を設定）

                If "" = Me.textKumisu.Text Then
                    ' A blank kumisu counts as one set; any other text must parse as an integer.
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  1, " & vbCrLf
                Else
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & SqlInt(Me.textKumisu.Text) & ", " & vbCrLf
                End If
                ' The last value is the hex DriverData literal, with no comma after it because it
                ' closes the list.
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "  " & wStrData & vbCrLf
                BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & " )"

                basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 0, False)
                ' With kushizashi checked, FormPcnt is set to 1 on this form's row of the form table.
                If Me.checkKushizashi.Checked Then
                    wSQLTABLE = "PPTable"
                    If BasConst.PD_SYORI.sMenuRet = "MS8201" Then
                        wSQLTABLE = "PLTable"
                    End If
                    FormTableUpdate("Update " & wSQLTABLE & " Set FormPcnt = 1 Where FormNo = ?", Integer.Parse(Me.textFormNo.Text))
                End If
            ' Mode 1 changes the existing setting identified by CS_FormNo and CS_SettingNo.
            Case 1 ' データ更新（更新ボタン）時
                ' Under system kind 3 nothing is written to the database here: the values only go
                ' onto CS_DataRows, with typed numbers, a Boolean and the raw DEVMODE bytes where
                ' this branch sets them.
                If BasConst.PD_SYSTEM_SETTING.sSyskbn = 3 Then
                    wFORMSETTINGNO = CS_SettingNo
                    wSQLTABLE = "PPPrinter"
                    If BasConst.PD_SYORI.sMenuRet = "MS8201" Then
                        wSQLTABLE = "PLPrinter"
                    End If

                    Me.CS_DataRows.Item("PrinterName") = Me.comboPrinter.Text
                    Me.CS_DataRows.Item("PaperName") = Me.textPaperSize.Text
                    Me.CS_DataRows.Item("SourceName") = Me.textPaperSource.Text
                    Me.CS_DataRows.Item("MarginTop") = Me.textMarginTop.Text
                    Me.CS_DataRows.Item("MarginLeft") = Me.textMarginLeft.Text
                    If Me.radioVartical.Checked Then
                        Me.CS_DataRows.Item("Landscape") = 0
                    Else
                        Me.CS_DataRows.Item("Landscape") = 1
                    End If
                    ' CInt on the one-decimal millimetre text rounds it, so 296.9 becomes 297, and
                    ' blank text throws.
                    Me.CS_DataRows.Item("PaperHeight") = CInt(Me.textPaperHeight.Text)
                    Me.CS_DataRows.Item("PaperWidht") = CInt(Me.textPaperWidth.Text)
                    Me.CS_DataRows.Item("ImpositionVartical") = Me.textImpositionVartical.Text
                    Me.CS_DataRows.Item("ImpositionHorizontal") = Me.textImpositionHorizontal.Text
                    If Me.radioTopBottom.Checked Then
                        Me.CS_DataRows.Item("ImpositionCourse") = 1
                    Else
                        Me.CS_DataRows.Item("ImpositionCourse") = 0
                    End If

                    Me.CS_DataRows.Item("LabelSizeHeight") = Me.textLabelSizeHeight.Text
                    Me.CS_DataRows.Item("LabelSizeWidth") = Me.textLabelSizeWidth.Text
                    Me.CS_DataRows.Item("SpacingVartical") = Me.textLabelSpacingVartical.Text
                    Me.CS_DataRows.Item("SpacingHorizontal") = Me.textLabelSpacingHorizontal.Text

                    For Each wBTN1 As RadioButton In groupRotation.Controls
                        If wBTN1.Checked = True Then
                            Me.CS_DataRows.Item("Rotation") = Mid(wBTN1.Name, 14)
                        End If
                    Next
                    Me.CS_DataRows.Item("GridLine") = Me.textGridLine.Text
                    Me.CS_DataRows.Item("Kushizashi") = Me.checkKushizashi.Checked
                    If "" = Me.textKumisu.Text Then
                        Me.CS_DataRows.Item("Kumisu") = 1
                    Else
                        Me.CS_DataRows.Item("Kumisu") = Me.textKumisu.Text
                    End If
                    Me.CS_DataRows.Item("DriverData") = DriverData
                Else
                    ' The UPDATE targets the same setting that Load joined through CS_SettingNo.
                    wFORMSETTINGNO = CS_SettingNo
                    wSQLTABLE = "PPPrinter"
                    If BasConst.PD_SYORI.sMenuRet = "MS8201" Then
                        wSQLTABLE = "PLPrinter"
                    End If
                    ' CS_Menu overrides the menu code here: 1 forces PPPrinter, 2 forces
                    ' PLPrinter, and any other value keeps the choice made just above.
                    Select Case CS_Menu
                        Case 1
                            wSQLTABLE = "PPPrinter"
                        Case 2
                            wSQLTABLE = "PLPrinter"
                    End Select
                    ' データ更新
                    BasConst.PD_SQLWORK = "Update " & wSQLTABLE & " " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "Set PrinterName = '" & Replace(Me.comboPrinter.Text, "'", "''") & "', " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    PaperName = '" & Replace(Me.textPaperSize.Text, "'", "''") & "', " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    SourceName = '" & Replace(Me.textPaperSource.Text, "'", "''") & "'," & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    MarginTop = " & SqlNum(Me.textMarginTop.Text) & ", " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    MarginLeft = " & SqlNum(Me.textMarginLeft.Text) & ", " & vbCrLf

                    If Me.radioVartical.Checked Then
                        BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    Landscape = 0, " & vbCrLf
                    Else
                        BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    Landscape = 1, " & vbCrLf
                    End If

                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    PaperHeight = " & SqlNum(Me.textPaperHeight.Text) & ", " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    PaperWidht = " & SqlNum(Me.textPaperWidth.Text) & ", " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    ImpositionVartical = " & SqlInt(Me.textImpositionVartical.Text) & ", " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    ImpositionHorizontal = " & SqlInt(Me.textImpositionHorizontal.Text) & ", " & vbCrLf
                    If Me.radioTopBottom.Checked Then
                        BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    ImpositionCourse = 1," & vbCrLf
                    Else
                        BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    ImpositionCourse = 0," & vbCrLf
                    End If
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    LabelSizeHeight = " & SqlNum(Me.textLabelSizeHeight.Text) & ", " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    LabelSizeWidth = " & SqlNum(Me.textLabelSizeWidth.Text) & ", " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    SpacingVartical = " & SqlNum(Me.textLabelSpacingVartical.Text) & ", " & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    SpacingHorizontal = " & SqlNum(Me.textLabelSpacingHorizontal.Text) & ", " & vbCrLf
                    For Each wBTN1 As RadioButton In groupRotation.Controls
                        If wBTN1.Checked = True Then
                            BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    Rotation = " & Mid(wBTN1.Name, 14) & "," & vbCrLf
                        End If
                    Next
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    GridLine = " & SqlNum(Me.textGridLine.Text) & "," & vbCrLf
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    Kushizashi = " & Me.checkKushizashi.Checked.ToString & "," & vbCrLf

                    '組数（空白の場合１を設定）

                    If "" = Me.textKumisu.Text Then
                        BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    Kumisu = 1, " & vbCrLf
                    Else
                        BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    Kumisu = " & SqlInt(Me.textKumisu.Text) & ", " & vbCrLf
                    End If

                    ' DriverData is always replaced with the hex literal, so a run where the
                    ' driver could not be read writes only the bare "0x" prefix.
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "    DriverData = " & wStrData & " " & vbCrLf
                    ' The row is keyed by CS_FormNo and the setting number, not by the form-number
                    ' box, which is disabled in this mode.
                    BasConst.PD_SQLWORK = BasConst.PD_SQLWORK & "Where PFormNo=" & CStr(Me.CS_FormNo) & " And SettingNo=" & CStr(wFORMSETTINGNO)
                    basOledb.PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 0, False)
                    'データをデフォルトに変更した場合
                    BasConst.PD_SQLWORK = "Select DefaultCheck From " & wSQLTABLE & " Where PFormNo=" & CStr(Me.CS_FormNo) & " And SettingNo=" & CStr(wFORMSETTINGNO)
                    ' The DefaultCheck query is saved before wSQLTABLE is reused for the
                    ' form-table update just below.
                    Dim wDEFAULTSQL As String = BasConst.PD_SQLWORK
                    If Me.checkKushizashi.Checked Then
                        wSQLTABLE = "PPTable"
                        ' Here CS_Menu = 2 also selects PLTable, just as it selected PLPrinter
                        ' above.
                        If BasConst.PD_SYORI.sMenuRet = "MS8201" Or Me.CS_Menu = 2 Then
                            wSQLTABLE = "PLTable"
                        End If
                        FormTableUpdate("Update " & wSQLTABLE & " Set FormPcnt = 1 Where FormNo = ?", Me.CS_FormNo)
                    End If
                    ' If this setting is the form's default, the printer and paper cells of the
                    ' matching row in the grid of the open MDI child named fSPset are refreshed,
                    ' so that list shows the new values without reloading. Only the first
                    ' CS_DATAGRIDVIEW in that child and the first row with the same FormNo are
                    ' changed. Any exception is shown in a message box, and the save still
                    ' finishes.
                    If "True" = basOledb.PF_EXECUTESCALAR(wDEFAULTSQL, 0, False) Then
                        Try
                            Dim pERETSETTING As Form
                            For Each pERETSETTING In FMMain.MdiChildren
                                If pERETSETTING.Name = "fSPset" Then
                                    For Each uC1 As Control In pERETSETTING.Controls
                                        If TypeOf (uC1) Is CS_DATAGRIDVIEW Then
                                            Dim uCt1 As CS_DATAGRIDVIEW = DirectCast(uC1, CS_DATAGRIDVIEW)
                                            For wROWINDEX As Integer = 0 To uCt1.Rows.Count - 1
                                                ' The grid's FormNo cell and CS_FormNo are compared
                                                ' as text.
                                                If uCt1.Rows(wROWINDEX).Cells("FormNo").Value.ToString = Me.CS_FormNo.ToString Then
                                                    uCt1.Rows(wROWINDEX).Cells("PrinterName").Value = Me.comboPrinter.Text
                                                    uCt1.Rows(wROWINDEX).Cells("PaperName").Value = Me.textPaperSize.Text
                                                    Exit For
                                                End If
                                            Next
                                            uCt1 = Nothing
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                        Catch ex As Exception
                            MsgBox(Err.Description)
                        End Try
                    End If
                End If

        End Select
        ' 変更データセット
        Me.CS_DataRows.Item("FormNo") = Integer.Parse(Me.textFormNo.Text)
        ' Runs in every mode and hands the screen values back through CS_DataRows. Most are stored
        ' as the box text, FormNo and the paper sizes as integers, and DriverData as the bytes
        ' that were read or Nothing.
        Me.CS_DataRows.Item("FormName") = Me.textFormName.Text
        Me.CS_DataRows.Item("PrinterName") = Me.comboPrinter.Text
        Me.CS_DataRows.Item("PaperName") = Me.textPaperSize.Text
        Me.CS_DataRows.Item("SourceName") = Me.textPaperSource.Text
        Me.CS_DataRows.Item("MarginTop") = Me.textMarginTop.Text
        Me.CS_DataRows.Item("MarginLeft") = Me.textMarginLeft.Text
        If Me.radioVartical.Checked Then
            Me.CS_DataRows.Item("Landscape") = 0
        Else
            Me.CS_DataRows.Item("Landscape") = 1
        End If
        Me.CS_DataRows.Item("PaperHeight") = CInt(Me.textPaperHeight.Text)
        Me.CS_DataRows.Item("PaperWidht") = CInt(Me.textPaperWidth.Text)
        Me.CS_DataRows.Item("ImpositionVartical") = Me.textImpositionVartical.Text
        Me.CS_DataRows.Item("ImpositionHorizontal") = Me.textImpositionHorizontal.Text
        If Me.radioTopBottom.Checked Then
            Me.CS_DataRows.Item("ImpositionCourse") = 1
        Else
            Me.CS_DataRows.Item("ImpositionCourse") = 0
        End If

        Me.CS_DataRows.Item("LabelSizeHeight") = Me.textLabelSizeHeight.Text
        Me.CS_DataRows.Item("LabelSizeWidth") = Me.textLabelSizeWidth.Text
        Me.CS_DataRows.Item("SpacingVartical") = Me.textLabelSpacingVartical.Text
        Me.CS_DataRows.Item("SpacingHorizontal") = Me.textLabelSpacingHorizontal.Text
        For Each wBTN1 As RadioButton In groupRotation.Controls
            If wBTN1.Checked = True Then
                Me.CS_DataRows.Item("Rotation") = Mid(wBTN1.Name, 14)
            End If
        Next
        Me.CS_DataRows.Item("GridLine") = Me.textGridLine.Text
        ' Stored as the text True or False, which replaces the Boolean the kind-3 branch put on
        ' the row.
        Me.CS_DataRows.Item("Kushizashi") = Me.checkKushizashi.Checked.ToString
        If "" = Me.textKumisu.Text Then
            Me.CS_DataRows.Item("Kumisu") = 1
        Else
            Me.CS_DataRows.Item("Kumisu") = Me.textKumisu.Text
        End If
        ' Nothing when winspool was missing; otherwise the same bytes that went into the SQL as
        ' hex.
        Me.CS_DataRows.Item("DriverData") = DriverData


        ' フォームを閉じる
        Me.DialogResult = DialogResult.OK
    End Sub


    ' SQL に埋め込む整数値の文字列
    Private Shared Function SqlInt(ByVal value As String) As String
        ' Parses with the current culture and writes with the invariant one, so the SQL gets plain
        ' digits: " 12 " becomes 12. Blank or non-integer text throws FormatException, and a value
        ' too large for Integer throws OverflowException, out to the caller.
        Return Integer.Parse(value).ToString(CultureInfo.InvariantCulture)
    End Function

    ' SQL に埋め込む数値の文字列
    Private Shared Function SqlNum(ByVal value As String) As String
        ' Decimal keeps the typed digits exactly, and invariant output uses a dot. In a culture
        ' whose decimal separator is a comma, 12,5 is written as 12.5, so it cannot split the
        ' comma-separated SQL value list. Blank text throws.
        Return Decimal.Parse(value).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Runs an update of a form table whose one parameter (?) is the form number.</summary>
    Private Sub FormTableUpdate(ByVal sSql As String, ByVal iFormNo As Integer)
        ' Sends the form number as an OleDb parameter instead of joining it into the text; OleDb
        ' matches "?" by position, so the single value fills the single placeholder. The shared
        ' connection must be closed on entry, because it is opened here and closed after the
        ' statement.
        Using wCMD As New OleDbCommand(sSql, BasConst.PD_connection_DATA)
            wCMD.Parameters.AddWithValue("?", iFormNo)
            BasConst.PD_connection_DATA.Open()
            wCMD.ExecuteNonQuery()
            BasConst.PD_connection_DATA.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Leaves the database and CS_DataRows untouched; the caller sees Cancel.
    ''' </summary>
    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        ' フォームを閉じる
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ' DocumentProperties のモード定数
    Private Const DM_OUT_BUFFER As Integer = 2
    ''' <summary>
    ''' DocumentProperties mode flags combine bitwise. buttonProperty_Click passes 2 Or 4 Or 8 = 14
    ''' to read a DEVMODE in, show the driver's dialog and write the result out. DM_PROMPT and
    ''' DM_IN_PROMPT share the value 4, and the sizing call uses mode 0, which sets none of them.
    ''' </summary>
    Private Const DM_PROMPT As Integer = 4
    Private Const DM_IN_PROMPT As Integer = 4
    Private Const DM_IN_BUFFER As Integer = 8

#Region "Windows API..."

    ' プリンタのオープン
    <System.Runtime.InteropServices.DllImport("winspool.drv", EntryPoint:="OpenPrinterW", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Unicode, ExactSpelling:=True, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)>
    Private Shared Function OpenPrinter(ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    End Function

    ' プリンタのクローズ
    <System.Runtime.InteropServices.DllImport("winspool.Drv", EntryPoint:="ClosePrinter", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Unicode, ExactSpelling:=True, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)>
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function

    ' プリンタドキュメントのプロパティサイズ
    <System.Runtime.InteropServices.DllImport("winspool.Drv", EntryPoint:="DocumentPropertiesW",
    SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Unicode,
    ExactSpelling:=True, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)>
    Private Shared Function DocumentProperties(ByVal hWnd As IntPtr, ByVal hPrinter As IntPtr,
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPTStr)>
    ByVal pDeviceName As String, ByVal pDevModeOutput As IntPtr, ByVal pDevModeInput As IntPtr,
    ByVal fMode As Integer) As Integer
    End Function

    ' メモリのロック
    <System.Runtime.InteropServices.DllImport("kernel32", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
    Private Shared Function GlobalLock(ByVal hmem As IntPtr) As IntPtr
    End Function

    ' メモリの解放
    <System.Runtime.InteropServices.DllImport("kernel32", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
    Private Shared Function GlobalFree(ByVal hmem As IntPtr) As Integer
    End Function

    ' メモリのロック解除
    <System.Runtime.InteropServices.DllImport("kernel32", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)>
    Private Shared Function GlobalUnlock(ByVal hMem As IntPtr) As Integer
    End Function

#End Region

#Region "ComboBoxコントロール..."

    ''' <summary>
    ''' The printer, paper, source and orientation the dialog is working on. Load replaces it with a
    ''' fresh document on the default printer, the printer combo, property and add-paper handlers
    ''' change it, and Closing disposes it.
    ''' </summary>
    Private S_Doc As New PrintDocument


#End Region
    ''' <summary>
    ''' Holds the rows filled in Load; CS_DataRows points at its first row, or at the new row Load
    ''' adds to it.
    ''' </summary>
    Private S_TBL As New DataTable
    ''' <summary>
    ''' The printer's hard margins in millimetres, used as the lowest value the margin boxes accept.
    ''' They stay 0, so no floor applies, until comboPrinter_SelectedIndexChanged or
    ''' ButtonAddPaper_Click sets them.
    ''' </summary>
    Private S_HardMarginX As Double
    Private S_HardMarginY As Double

    ''' <summary>
    ''' Picks the title, loads the row, wires input handlers and fills the printer list. In mode 1
    ''' it also fills every box from the row and applies the stored driver data. The imposition
    ''' handlers are attached last.
    ''' </summary>
    Private Sub DsPrintFormNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' フォームのタイトルを設定

        Dim wSQLTABLE As String = ""
        Dim sSQLWORK As String = ""
        Dim wADAPTER As OleDb.OleDbDataAdapter
        Dim dsPrinter As String = ""

        ' The title text comes from the XML message file: in mode 0 it is the List text under
        ' MS8201 or CS_Menu 2 and the New text otherwise; in any other mode it is the Edit text.
        If Me.CS_Syori = 0 Then
            If BasConst.PD_SYORI.sMenuRet = "MS8201" Or Me.CS_Menu = 2 Then
                Me.Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text" & basXML.PF_XMLSTRING_INDEX("List"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            Else
                Me.Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text" & basXML.PF_XMLSTRING_INDEX("New"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            End If
        Else
            Me.Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Form", "Text" & basXML.PF_XMLSTRING_INDEX("Edit"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        End If
        ' The LEFT JOIN on the chosen SettingNo keeps the form row even when it has no such
        ' setting, so the printer columns come back null instead of the row going missing;
        ' PC_FIELDLIST_PRNTERTBL supplies those columns.
        If BasConst.PD_SYORI.sMenuRet = "MS8201" Or Me.CS_Menu = 2 Then

            sSQLWORK = "Select PLTable.*, " & BasConst.PC_FIELDLIST_PRNTERTBL &
                                  " From PLTable" _
                                  & " Left Join (Select * From PLPrinter Where SettingNo = " & Me.CS_SettingNo.ToString & ") As Prn On PLTable.FormNo = Prn.PFormNo" _
                                  & " Where FormNo = " & Me.CS_FormNo.ToString & " "
        Else

            sSQLWORK = "Select PPTable.*, " & BasConst.PC_FIELDLIST_PRNTERTBL &
                                 " From PPTable" _
                                 & " Left Join (Select * From PPPrinter Where SettingNo = " & Me.CS_SettingNo.ToString & ") As Prn On PPTable.FormNo = Prn.PFormNo" _
                                 & " Where PPTable.FormNo = " & Me.CS_FormNo.ToString
        End If

        ' Without a row from the caller, an empty result gets a new row with ID 0, which is added
        ' and accepted, so later reads see null fields instead of a missing row. With a row from
        ' the caller, the property is replaced by the first freshly loaded row, so the query must
        ' return at least one.
        If Me.CS_DataRows Is Nothing Then
            S_TBL = New DataTable
            wADAPTER = New OleDb.OleDbDataAdapter(sSQLWORK, BasConst.PD_connection_DATA)
            wADAPTER.Fill(S_TBL)
            If S_TBL.Rows.Count = 0 Then
                ' 行作成
                Me.CS_DataRows = S_TBL.NewRow
                Me.CS_DataRows.Item("ID") = 0
                S_TBL.Rows.Add(Me.CS_DataRows)
                S_TBL.AcceptChanges()
            Else
                Me.CS_DataRows = S_TBL.Rows(0)
            End If
        Else
            S_TBL = New DataTable
            wADAPTER = New OleDb.OleDbDataAdapter(sSQLWORK, BasConst.PD_connection_DATA)
            wADAPTER.Fill(S_TBL)
            Me.CS_DataRows = S_TBL.Rows(0)
        End If

        Me.Font = BasConst.PD_FONT_POPUP
        ' If the control texts cannot be applied from the XML, an error message is shown and
        ' loading still goes on.
        If BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, Me.Name, Me, _
                                             Me.ToolTip1, Nothing) = False Then
            sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage",
                        "MsgBox" & basXML.PF_XMLSTRING_INDEX("FormControlSetErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(Me.sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
        End If
        ' textbox,Groupulのイベントセット
        For Each uC1 As Control In Controls
            ' Only text boxes that sit directly inside a GroupBox on the form are wired; the names
            ' listed get the key filter and the focus-loss formatting. textGridLine gets only the
            ' key filter, because its own LostFocus handler, which defaults to 10.00, is attached
            ' through Handles.
            If TypeOf (uC1) Is GroupBox Then
                For Each uC2 As Control In uC1.Controls
                    If TypeOf (uC2) Is TextBox Then
                        Dim u3 As TextBox = DirectCast(uC2, TextBox)
                        Select Case (u3.Name)
                            Case "textFormNo",
                                 "textImpositionHorizontal", "textImpositionVartical",
                                 "textKumisu", "textMarginTop", "textMarginLeft",
                                 "textLabelSizeHeight", "textLabelSizeWidth", "textLabelSpacingHorizontal", "textLabelSpacingVartical"
                                AddHandler uC2.KeyPress, AddressOf TextControl_KeyPress
                                AddHandler uC2.LostFocus, AddressOf TxtBox_LostFocus

                            Case "textGridLine"
                                AddHandler uC2.KeyPress, AddressOf TextControl_KeyPress
                        End Select
                        u3 = Nothing
                    End If
                Next
            End If
        Next
        ' Builds a semicolon-joined list by putting each name in front, so the combo lists the
        ' installed printers in reverse order: A then B gives ";B;A", and Substring(1) drops the
        ' leading separator. Substring needs at least one installed printer, and a printer name
        ' that contains a semicolon is split in two.
        Me.comboPrinter.Items.Clear()
        For Each DSPrint As String In PrinterSettings.InstalledPrinters
            dsPrinter = ";" & DSPrint & dsPrinter
        Next
        Me.comboPrinter.Items.AddRange(dsPrinter.Substring(1).Split(CChar(";")))

        ' A new PrintDocument starts on the system default printer, which Case Else shows and
        ' which comboPrinter_SelectedIndexChanged compares against.
        S_Doc = New PrintDocument

        Select Case Me.CS_Syori
            Case 1, 2  '更新時または追加時
                ' プロパティをセット
                Me.textFormNo.Text = Me.CS_DataRows.Item("FormNo").ToString
                ' The box ends up showing CS_FormNo, which overwrites the row value set on the
                ' line before; the name box works the same way.
                Me.textFormNo.Text = CS_FormNo.ToString
                Me.textFormNo.Enabled = False
                Me.textFormName.Text = Me.CS_DataRows.Item("FormName").ToString
                Me.textFormName.Text = Me.CS_FormName.ToString
                Me.textFormName.Enabled = False
                If Me.CS_Syori = 1 Then
                    ' If the stored printer differs from S_Doc's default printer, selecting it
                    ' raises comboPrinter_SelectedIndexChanged. That handler points S_Doc at the
                    ' printer and fills paper, source, margins and size from its defaults, and the
                    ' row values assigned below then replace most of those boxes.
                    Me.comboPrinter.SelectedItem = Me.CS_DataRows.Item("PrinterName").ToString
                    ' プリンタを設定
                    ' プリンタの存在チェック
                    If Not BasInsatu.PF_PRINTERCHECK(Me.CS_DataRows.Item("PrinterName").ToString) Then
                        ' 無い場合
                        basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
                                            "Form", "MsgBox" & basXML.PF_XMLSTRING_INDEX("PrinterNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    Else
                        ' Stored driver data is applied only to a printer that exists.
                        ' LoadPrinterSetting returns a global handle when it applied the raw
                        ' DEVMODE, and that handle is freed here after SetHdevmode has read it.
                        Me.S_Doc.PrinterSettings.PrinterName = Me.CS_DataRows.Item("PrinterName").ToString
                        Dim DevMode As IntPtr = LoadPrinterSetting(Me.S_Doc)
                        If DevMode <> IntPtr.Zero Then System.Runtime.InteropServices.Marshal.FreeHGlobal(DevMode)
                    End If


                    Me.textPaperSource.Text = Me.CS_DataRows.Item("SourceName").ToString
                    Me.textPaperSize.Text = Me.CS_DataRows.Item("PaperName").ToString
                    ' The margin and label columns must hold Single values, because a null makes
                    ' DirectCast throw and Load fails; values show two decimals, so 5 becomes
                    ' 5.00.
                    Me.textMarginTop.Text = DirectCast(Me.CS_DataRows.Item("MarginTop"), Single).ToString("0.00")
                    Me.textMarginLeft.Text = DirectCast(Me.CS_DataRows.Item("Marginleft"), Single).ToString("0.00")

                    Me.textImpositionVartical.Text = Me.CS_DataRows.Item("ImpositionVartical").ToString
                    Me.textImpositionHorizontal.Text = Me.CS_DataRows.Item("ImpositionHorizontal").ToString

                    Me.textLabelSizeHeight.Text = DirectCast(Me.CS_DataRows.Item("LabelSizeHeight"), Single).ToString("0.00")
                    Me.textLabelSizeWidth.Text = DirectCast(Me.CS_DataRows.Item("LabelSizeWidth"), Single).ToString("0.00")
                    Me.textLabelSpacingVartical.Text = DirectCast(Me.CS_DataRows.Item("SpacingVartical"), Single).ToString("0.00")
                    Me.textLabelSpacingHorizontal.Text = DirectCast(Me.CS_DataRows.Item("SpacingHorizontal"), Single).ToString("0.00")

                    ' The stored rotation text picks the radio; any value other than 90, 180 or
                    ' 270, null included, selects 0.
                    Dim Rotation As String = Me.CS_DataRows.Item("Rotation").ToString
                    Select Case Rotation
                        Case "90"
                            Me.radioRotation90.Checked = True
                        Case "180"
                            Me.radioRotation180.Checked = True
                        Case "270"
                            Me.radioRotation270.Checked = True
                        Case Else
                            Me.radioRotation0.Checked = True
                    End Select

                    ' Only "1" selects top to bottom. Any other value, including null, selects left
                    ' to right. This is the same 1 or 0 that buttonOK_Click writes.
                    Dim ImpositionCourse As String = Me.CS_DataRows.Item("ImpositionCourse").ToString
                    Select Case ImpositionCourse
                        Case "1"
                            Me.radioTopBottom.Checked = True
                        Case Else
                            Me.radioLeftRight.Checked = True
                    End Select


                    ' Paper height and width come from the printer's current default page
                    ' settings, not from the row, converted from hundredths of an inch at 0.254 mm
                    ' each. In portrait, raw kind 256 and raw kind 257 with kind Custom add hard
                    ' margin, printable offset and printable extent, so 16 + 16 + 1137 = 1169
                    ' gives 296.9; other papers use PaperSize directly, so width 827 gives 210.1.
                    ' A value other than 0 or 1 leaves both boxes as they are.
                    Dim Landscape As String = Me.CS_DataRows.Item("Landscape").ToString

                    Select Case Landscape
                        Case "0"
                            Me.radioVartical.Checked = True
                            Dim wPageSetting As PageSettings = Me.S_Doc.DefaultPageSettings.PrinterSettings.DefaultPageSettings
                            If wPageSetting.PaperSize.RawKind = 256 Then ' 用紙サイズが'ユーザー設定の時、用紙サイズが取れないので
                                Me.textPaperHeight.Text = ((wPageSetting.HardMarginY + wPageSetting.PrintableArea.Y + wPageSetting.PrintableArea.Height) * 0.254!).ToString("0.0")
                                Me.textPaperWidth.Text = ((wPageSetting.HardMarginX + wPageSetting.PrintableArea.X + wPageSetting.PrintableArea.Width) * 0.254!).ToString("0.0")
                            Else
                                If wPageSetting.PaperSize.RawKind = 257 AndAlso wPageSetting.PaperSize.Kind = PaperKind.Custom Then
                                    Me.textPaperHeight.Text = ((wPageSetting.HardMarginY + wPageSetting.PrintableArea.Y + wPageSetting.PrintableArea.Height) * 0.254!).ToString("0.0")
                                    Me.textPaperWidth.Text = ((wPageSetting.HardMarginX + wPageSetting.PrintableArea.X + wPageSetting.PrintableArea.Width) * 0.254!).ToString("0.0")
                                Else
                                    If wPageSetting.PaperSize.Kind = PaperKind.Custom Then
                                        Me.textPaperHeight.Text = (wPageSetting.PaperSize.Height * 0.254!).ToString("0.0")
                                        Me.textPaperWidth.Text = (wPageSetting.PaperSize.Width * 0.254!).ToString("0.0")
                                    Else
                                        Me.textPaperHeight.Text = (wPageSetting.PaperSize.Height * 0.254!).ToString("0.0")
                                        Me.textPaperWidth.Text = (wPageSetting.PaperSize.Width * 0.254!).ToString("0.0")
                                    End If
                                End If
                            End If

                        ' Landscape swaps the axes: height takes the X-side sum or
                        ' PaperSize.Width, and width takes the Y-side sum or PaperSize.Height, so
                        ' an 827 x 1169 sheet shows as 210.1 high and 296.9 wide.
                        Case "1"
                            Me.radioHorizontal.Checked = True
                            Dim wPageSetting As PageSettings = Me.S_Doc.DefaultPageSettings.PrinterSettings.DefaultPageSettings
                            If wPageSetting.PaperSize.RawKind = 256 Then ' 用紙サイズが'ユーザー設定の時、用紙サイズが取れないので
                                Me.textPaperHeight.Text = ((wPageSetting.HardMarginX + wPageSetting.PrintableArea.X + wPageSetting.PrintableArea.Width) * 0.254!).ToString("0.0")
                                Me.textPaperWidth.Text = ((wPageSetting.HardMarginY + wPageSetting.PrintableArea.Y + wPageSetting.PrintableArea.Height) * 0.254!).ToString("0.0")
                            Else
                                If wPageSetting.PaperSize.RawKind = 257 AndAlso wPageSetting.PaperSize.Kind = PaperKind.Custom Then

                                    Me.textPaperHeight.Text = ((wPageSetting.HardMarginX + wPageSetting.PrintableArea.X + wPageSetting.PrintableArea.Width) * 0.254!).ToString("0.0")
                                    Me.textPaperWidth.Text = ((wPageSetting.HardMarginY + wPageSetting.PrintableArea.Y + wPageSetting.PrintableArea.Height) * 0.254!).ToString("0.0")

                                Else

                                    If wPageSetting.PaperSize.Kind = PaperKind.Custom Then
                                        Me.textPaperHeight.Text = (wPageSetting.PaperSize.Width * 0.254!).ToString("0.0")
                                        Me.textPaperWidth.Text = (wPageSetting.PaperSize.Height * 0.254!).ToString("0.0")
                                    Else
                                        Me.textPaperHeight.Text = (wPageSetting.PaperSize.Width * 0.254!).ToString("0.0")
                                        Me.textPaperWidth.Text = (wPageSetting.PaperSize.Height * 0.254!).ToString("0.0")
                                    End If
                                End If
                            End If

                    End Select
                    ' A null grid line shows the default 10.00; any other value must be a Single.
                    If Me.CS_DataRows.Item("GridLine").ToString = "" Then
                        Me.textGridLine.Text = "10.00"
                    Else
                        Me.textGridLine.Text = DirectCast(Me.CS_DataRows.Item("GridLine"), Single).ToString("0.00")
                    End If
                    ' Kushizashi is off for null or the text False and on for anything else; the
                    ' kumisu box can be edited only while it is on, as in
                    ' checkKushizashi_CheckedChanged.
                    If Me.CS_DataRows.Item("Kushizashi").ToString = "" Then
                        Me.checkKushizashi.Checked = False
                    Else
                        If Me.CS_DataRows.Item("Kushizashi").ToString = "False" Then
                            Me.checkKushizashi.Checked = False
                        Else
                            Me.checkKushizashi.Checked = True
                        End If
                    End If
                    ' A null kumisu shows 1; any other value must be an Integer.
                    If Me.CS_DataRows.Item("Kumisu").ToString = "" Then
                        Me.textKumisu.Text = "1"
                    Else
                        Me.textKumisu.Text = DirectCast(Me.CS_DataRows.Item("Kumisu"), Integer).ToString
                    End If
                    If Me.checkKushizashi.Checked Then
                        Me.textKumisu.Enabled = True
                    Else
                        Me.textKumisu.Enabled = False
                    End If
                End If

            ' Mode 0, or any mode other than 1 or 2: the grid line gets its default and the
            ' default printer is selected. Because S_Doc already uses that printer, the change
            ' handler returns at once, so the paper boxes stay blank until another printer is
            ' chosen or the property sheet is used.
            Case Else
                Me.textGridLine.Text = "10.00"
                Me.comboPrinter.SelectedItem = S_Doc.PrinterSettings.PrinterName
        End Select
        ' A system setting decides whether the kushizashi and kumisu controls appear at all.
        If BasConst.PD_SYSTEM_SETTING.sKushizashi Then
            checkKushizashi.Visible = True
            labelKumisu.Visible = True
            textKumisu.Visible = True
        Else
            checkKushizashi.Visible = False
            labelKumisu.Visible = False
            textKumisu.Visible = False
        End If
        ' Picture index 0 shows left-to-right imposition and index 1 top-to-bottom.
        pictureImposition.SizeMode = PictureBoxSizeMode.Zoom
        If radioLeftRight.Checked Then
            pictureImposition.Image = ImageList1.Images(0)
        Else
            pictureImposition.Image = ImageList1.Images(1)
        End If
        ' Under MS8201 the imposition, rotation and label groups are locked.
        If BasConst.PD_SYORI.sMenuRet = "MS8201" Then 'ラベル一覧
            groupImposition.Enabled = False
            groupRotation.Enabled = False
            groupLabel.Enabled = False
        End If
        ' 面付設定
        AddHandler radioLeftRight.CheckedChanged, AddressOf radioImposition_CheckedChanged
        ' The handlers are attached only now, so setting the radios during load does not run them;
        ' the picture was set explicitly just above.
        AddHandler radioTopBottom.CheckedChanged, AddressOf radioImposition_CheckedChanged

    End Sub

    ''' <summary>
    ''' Points S_Doc at the chosen printer and tries to keep the paper and source names already on
    ''' screen. If the new printer lacks them, its defaults stay and the boxes are rewritten to show
    ''' what actually applies. Margins are raised to the printer's hard margins, and the orientation
    ''' radio and size boxes are refreshed.
    ''' </summary>
    Private Sub comboPrinter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboPrinter.SelectedIndexChanged
        Dim PrinterChj As Boolean = True

        ' Returning when the names match also keeps the selections made in Load from resetting
        ' anything while S_Doc already uses that printer.
        If S_Doc.PrinterSettings.PrinterName.ToString = Me.comboPrinter.Text Then '一致してていればチェックしない
            Exit Sub
        End If

        S_Doc.PrinterSettings.PrinterName = comboPrinter.Text 'プリンタの選択を戻す
        Dim wPaperSize As PaperSize = Nothing
        Dim wPaperSource As PaperSource = Nothing
        For Each wPaperSize In S_Doc.PrinterSettings.PaperSizes
            If wPaperSize.PaperName = textPaperSize.Text Then
                S_Doc.DefaultPageSettings.PaperSize = wPaperSize
                Exit For
            End If
        Next
        For Each wPaperSource In S_Doc.PrinterSettings.PaperSources
            If wPaperSource.SourceName.ToString = textPaperSource.Text Then
                S_Doc.DefaultPageSettings.PaperSource = wPaperSource
                Exit For
            End If
        Next
        '用紙設定後のPageSettingsDocument
        textPaperSize.Text = S_Doc.DefaultPageSettings.PaperSize.PaperName.ToString
        textPaperSource.Text = S_Doc.DefaultPageSettings.PaperSource.SourceName.ToString

        ' A margin that does not parse counts as 0 and is therefore raised to the hard margin.
        ' With HardMarginY 17 the floor is 4.318, so a top margin of 3 becomes 4.32.
        Dim subD As Double = 0
        Double.TryParse(textMarginTop.Text, subD)
        S_HardMarginY = S_Doc.DefaultPageSettings.HardMarginY * 0.254

        If subD < S_HardMarginY Then
            Me.textMarginTop.Text = S_HardMarginY.ToString("0.00")
        End If
        subD = 0
        Double.TryParse(textMarginLeft.Text, subD)
        S_HardMarginX = S_Doc.DefaultPageSettings.HardMarginX * 0.254

        If subD < S_HardMarginX Then
            Me.textMarginLeft.Text = S_HardMarginX.ToString("0.00")
        End If
        ' Landscape picks each box's source across axes: height shows PrintableArea.Width when
        ' PrintableArea.Height is greater than PaperSize.Width, and PaperSize.Width otherwise;
        ' width likewise shows PrintableArea.Height or PaperSize.Height.
        Select Case S_Doc.DefaultPageSettings.Landscape
            Case True

                radioHorizontal.Checked = True
                With S_Doc.DefaultPageSettings '余白値、用紙サイズ取得
                    '縦横逆対応

                    If .PrintableArea.Height > .PaperSize.Width Then
                        textPaperHeight.Text = (.PrintableArea.Width * 0.254!).ToString("0.0")
                    Else
                        textPaperHeight.Text = (.PaperSize.Width * 0.254!).ToString("0.0")
                    End If

                    If .PrintableArea.Width > .PaperSize.Height Then
                        textPaperWidth.Text = (.PrintableArea.Height * 0.254!).ToString("0.0")
                    Else
                        textPaperWidth.Text = (.PaperSize.Height * 0.254!).ToString("0.0")
                    End If

                End With
            Case False

                ' Portrait shows the larger value of each same-axis pair: paper 827 x 1169 with
                ' printable area 787 x 1129 shows 210.1 wide and 296.9 high.
                radioVartical.Checked = True
                With S_Doc.DefaultPageSettings '余白値、用紙サイズ取得
                    '縦横逆対応
                    If .PrintableArea.Width > .PaperSize.Width Then
                        textPaperWidth.Text = (.PrintableArea.Width * 0.254!).ToString("0.0")
                    Else
                        textPaperWidth.Text = (.PaperSize.Width * 0.254!).ToString("0.0")
                    End If

                    If .PrintableArea.Height > .PaperSize.Height Then
                        textPaperHeight.Text = (.PrintableArea.Height * 0.254!).ToString("0.0")
                    Else
                        textPaperHeight.Text = (.PaperSize.Height * 0.254!).ToString("0.0")
                    End If

                End With

        End Select
    End Sub
    ''' <summary>
    ''' Opens the driver's own property sheet on a copy of S_Doc's DEVMODE. When the user confirms,
    ''' it applies the edited DEVMODE to S_Doc and refreshes paper name, source, margins,
    ''' orientation and size from it.
    ''' </summary>
    Private Sub buttonProperty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonProperty.Click
        ' プリンタのプロパティ設定
        If comboPrinter.Text = Nothing Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                              Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("comboPrinter"),
                              "MsgBox" & basXML.PF_XMLSTRING_INDEX("Null"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Exit Sub
        End If
        ' Dev is the printer handle. Dev4 and Dev1 are two DEVMODE copies, locked into Dev2 as
        ' input and Dev3 as output, and Finally unlocks and frees both and closes the printer.
        Dim Dev As IntPtr = IntPtr.Zero
        Dim Dev1 As IntPtr = IntPtr.Zero
        Dim Dev2 As IntPtr = IntPtr.Zero
        Dim Dev3 As IntPtr = IntPtr.Zero

        Dim Dev4 As IntPtr = IntPtr.Zero

        Try
            Dim pname As String = S_Doc.PrinterSettings.PrinterName

            Dev4 = S_Doc.PrinterSettings.GetHdevmode(S_Doc.DefaultPageSettings)
            Dev1 = S_Doc.PrinterSettings.GetHdevmode(S_Doc.DefaultPageSettings)
            Dev2 = GlobalLock(Dev4)
            Dev3 = GlobalLock(Dev1)

            If Not OpenPrinter(pname, Dev, IntPtr.Zero) Then
                Exit Sub
            Else
                ' The call uses mode 14: it shows the dialog seeded from Dev2 and writes the
                ' result into Dev3, which has the same size because both copies come from the same
                ' settings. Only a return of 1, the OK result, goes on; Cancel or an error leaves
                ' S_Doc and the boxes unchanged.
                Dim wRetVal As Integer
                'プリンタのプロパティシートを表示
                'DocumentPropertiesを呼ぶ
                wRetVal = DocumentProperties(Me.Handle, Dev, pname, Dev3, Dev2, DM_OUT_BUFFER Or DM_IN_PROMPT Or DM_IN_BUFFER)
                If wRetVal <> 1 Then
                    Exit Sub
                End If
                '変更したプロパティをセット
                S_Doc.PrinterSettings.SetHdevmode(Dev3)
                ' These reads see the page settings just applied from the edited DEVMODE.
                Me.textPaperSize.Text = S_Doc.DefaultPageSettings.PaperSize.PaperName.ToString

                ' Margins below the hard margin are raised to it, so HardMarginX 25 gives 6.35.
                ' CDbl needs both margin boxes to hold numbers.
                If CDbl(Me.textMarginLeft.Text) < (S_Doc.DefaultPageSettings.HardMarginX * 0.254!) Then
                    Me.textMarginLeft.Text = (S_Doc.DefaultPageSettings.HardMarginX * 0.254!).ToString("0.00")
                End If
                If CDbl(Me.textMarginTop.Text) < (S_Doc.DefaultPageSettings.HardMarginY * 0.254!) Then
                    Me.textMarginTop.Text = (S_Doc.PrinterSettings.DefaultPageSettings.HardMarginY * 0.254!).ToString("0.00")
                End If
                Me.textPaperSource.Text = S_Doc.DefaultPageSettings.PaperSource.SourceName.ToString
                ' The size boxes follow the same rules as in Load: raw kind 256, and raw kind 257
                ' with Custom, use hard margin plus printable offset and extent, other papers use
                ' PaperSize, and landscape swaps the axes.
                If S_Doc.DefaultPageSettings.PrinterSettings.DefaultPageSettings.Landscape = True Then
                    Me.radioHorizontal.Checked = True
                    '縦横逆に対応
                    With S_Doc.DefaultPageSettings.PrinterSettings.DefaultPageSettings
                        If .PaperSize.RawKind = 256 Then ' 用紙サイズが'ユーザー設定の時、用紙サイズが取れないので
                            Me.textPaperHeight.Text = ((.HardMarginX + .PrintableArea.X + .PrintableArea.Width) * 0.254!).ToString("0.0")
                            Me.textPaperWidth.Text = ((.HardMarginY + .PrintableArea.Y + .PrintableArea.Height) * 0.254!).ToString("0.0")
                        Else
                            If .PaperSize.RawKind = 257 AndAlso .PaperSize.Kind = PaperKind.Custom Then
                                Me.textPaperHeight.Text = ((.HardMarginX + .PrintableArea.X + .PrintableArea.Width) * 0.254!).ToString("0.0")
                                Me.textPaperWidth.Text = ((.HardMarginY + .PrintableArea.Y + .PrintableArea.Height) * 0.254!).ToString("0.0")
                            Else
                                If .PaperSize.Kind = PaperKind.Custom Then
                                    Me.textPaperHeight.Text = (.PaperSize.Width * 0.254!).ToString("0.0")
                                    Me.textPaperWidth.Text = (.PaperSize.Height * 0.254!).ToString("0.0")
                                Else
                                    Me.textPaperHeight.Text = (.PaperSize.Width * 0.254!).ToString("0.0")
                                    Me.textPaperWidth.Text = (.PaperSize.Height * 0.254!).ToString("0.0")
                                End If
                            End If
                        End If
                    End With
                Else
                    Me.radioVartical.Checked = True
                    '余白値、用紙サイズ取得
                    With S_Doc.DefaultPageSettings.PrinterSettings.DefaultPageSettings
                        If .PaperSize.RawKind = 256 Then ' 用紙サイズが'ユーザー設定の時、用紙サイズが取れないので
                            Me.textPaperHeight.Text = ((.HardMarginY + .PrintableArea.Y + .PrintableArea.Height) * 0.254!).ToString("0.0")
                            Me.textPaperWidth.Text = ((.HardMarginX + .PrintableArea.X + .PrintableArea.Width) * 0.254!).ToString("0.0")
                        Else
                            If .PaperSize.RawKind = 257 AndAlso .PaperSize.Kind = PaperKind.Custom Then
                                Me.textPaperHeight.Text = ((.HardMarginY + .PrintableArea.Y + .PrintableArea.Height) * 0.254!).ToString("0.0")
                                Me.textPaperWidth.Text = ((.HardMarginX + .PrintableArea.X + .PrintableArea.Width) * 0.254!).ToString("0.0")
                            Else
                                If .PaperSize.Kind = PaperKind.Custom Then
                                    Me.textPaperHeight.Text = (.PaperSize.Height * 0.254).ToString("0.0")
                                    Me.textPaperWidth.Text = (.PaperSize.Width * 0.254!).ToString("0.0")
                                Else
                                    Me.textPaperWidth.Text = (.PaperSize.Width * 0.254!).ToString("0.0")
                                    Me.textPaperHeight.Text = (.PaperSize.Height * 0.254!).ToString("0.0")
                                End If
                            End If
                        End If
                    End With
                End If
            End If
        Finally
            ' Also runs after an OpenPrinter failure or a cancelled dialog, so both DEVMODE copies
            ' are released in every case.
            GlobalUnlock(Dev4)
            GlobalFree(Dev4)
            GlobalUnlock(Dev1)
            GlobalFree(Dev1)
            ClosePrinter(Dev)
        End Try


    End Sub

    ''' <summary>
    ''' Key filter for the numeric boxes: the first group passes 2 and the second group passes 3 to
    ''' PF_KEYPRESS, and a True result drops the key by marking it handled. Boxes not named here
    ''' accept any key.
    ''' </summary>
    Private Sub TextControl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case DirectCast(sender, TextBox).Name
            Case "textFormNo",
                 "textImpositionHorizontal", "textImpositionVartical",
                 "textKumisu"
                If BasForm.PF_KEYPRESS(2, e.KeyChar) Then e.Handled = True
            Case "textMarginTop", "textMarginLeft",
                 "textLabelSizeHeight", "textLabelSizeWidth", "textLabelSpacingHorizontal", "textLabelSpacingVartical",
                 "textGridLine"
                If BasForm.PF_KEYPRESS(3, e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Tidies numeric boxes when they lose focus: blank boxes get a default, and other text is
    ''' parsed and written back in a fixed format.
    ''' </summary>
    Private Sub TxtBox_LostFocus(ByVal sender As Object, e As EventArgs)
        Select Case DirectCast(sender, TextBox).Name
            ' Numeric text is narrowed from full-width to half-width and parsed, so 007 becomes 7.
            ' Non-numeric text shows a message and clears the box, and a blank box is left for
            ' textFormNo_Validating to refuse.
            Case "textFormNo"
                Dim textbox1 As TextBox = DirectCast(sender, TextBox)
                If textbox1.Text = Nothing Then
                    ' だめな場合の処理はフォーカス制御イベントに記述
                Else
                    If IsNumeric(textbox1.Text) = True Then
                        textbox1.Text = Integer.Parse(StrConv(textbox1.Text, VbStrConv.Narrow)).ToString
                    Else
                        sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage",
                                "Item" & basXML.PF_XMLSTRING_INDEX("textFormNo"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("NotNumeric"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        MsgBox(Me.sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
                        textbox1.Text = ""
                    End If
                End If
                textbox1 = Nothing
            ' Blank imposition counts and a blank kumisu become 1. Other text is parsed again, so
            ' 03 becomes 3, and text that Integer.Parse rejects throws.
            Case "textImpositionHorizontal", "textImpositionVartical", "textKumisu"
                Dim textbox1 As TextBox = DirectCast(sender, TextBox)
                If textbox1.Text = Nothing Then
                    textbox1.Text = "1"
                Else
                    textbox1.Text = Integer.Parse(textbox1.Text).ToString
                End If
                textbox1 = Nothing
            Case "textMarginTop"
                Dim textbox1 As TextBox
                ' A non-blank top margin below S_HardMarginY is raised to it. Otherwise a blank
                ' becomes 0.00 and any other value gets two decimals, so 2.5 becomes 2.50; a blank
                ' skips the floor and stays 0.00 even when the hard margin is larger.
                If Me.textMarginTop.Text <> "" AndAlso CDbl(Me.textMarginTop.Text) < S_HardMarginY Then
                    Me.textMarginTop.Text = S_HardMarginY.ToString("0.00")
                Else
                    textbox1 = DirectCast(sender, TextBox)
                    If textbox1.Text = Nothing Then
                        textbox1.Text = "0.00"
                    Else
                        textbox1.Text = Single.Parse(textbox1.Text).ToString("0.00")
                    End If
                    textbox1 = Nothing
                End If
            Case "textMarginLeft"
                Dim textbox1 As TextBox
                ' Same rule for the left margin, with S_HardMarginX as the floor.
                If Me.textMarginLeft.Text <> "" AndAlso CDbl(Me.textMarginLeft.Text) < S_HardMarginX Then
                    Me.textMarginLeft.Text = S_HardMarginX.ToString("0.00")
                Else
                    textbox1 = DirectCast(sender, TextBox)
                    If textbox1.Text = Nothing Then
                        textbox1.Text = "0.00"
                    Else
                        textbox1.Text = Single.Parse(textbox1.Text).ToString("0.00")
                    End If
                    textbox1 = Nothing
                End If

            ' Label sizes and spacing have no floor: a blank becomes 0.00, and 12 becomes 12.00.
            Case "textLabelSizeHeight", "textLabelSizeWidth", "textLabelSpacingHorizontal", "textLabelSpacingVartical"
                Dim textbox1 As TextBox = DirectCast(sender, TextBox)
                If textbox1.Text = Nothing Then
                    textbox1.Text = "0.00"
                Else
                    textbox1.Text = Single.Parse(textbox1.Text).ToString("0.00")
                End If
                textbox1 = Nothing
        End Select
    End Sub
    Private Sub textFormNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles textFormNo.Validating
        ' Validating keeps focus in the form-number box until it passes. A blank is refused with
        ' no message, non-numeric text is cleared with a message, and a number already used in
        ' PPTable, or PLTable under MS8201, is refused with the overlap message.
        If Me.textFormNo.Text = "" Then
            e.Cancel = True
        Else
            ' 数値チェック
            If Not IsNumeric(Me.textFormNo.Text) Then
                sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                       Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("textFormNo"),
                       "MsgBox" & basXML.PF_XMLSTRING_INDEX("NotNumeric"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                MsgBox(Me.sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Me.Name & ")")
                Me.textFormNo.Text = ""
                e.Cancel = True
            Else
                ' The narrowed text stays in the box and is also the value used in the count
                ' query.
                Me.textFormNo.Text = StrConv(Me.textFormNo.Text, VbStrConv.Narrow)
                If BasConst.PD_SYORI.sMenuRet = "MS8201" Then
                    BasConst.PD_SQLWORK = "Select Count(ID) From PLTable Where FormNo=" & StrConv(Me.textFormNo.Text, VbStrConv.Narrow)
                Else
                    BasConst.PD_SQLWORK = "Select Count(ID) From PPTable Where FormNo=" & StrConv(Me.textFormNo.Text, VbStrConv.Narrow)
                End If
                ' The count is compared as text with "0", so any count of 1 or more reports the
                ' number as taken.
                If CStr(basOledb.PF_EXECUTESCALAR(BasConst.PD_SQLWORK, 0, False)) > "0" Then
                    basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name,
                                 "Control", "Item" & basXML.PF_XMLSTRING_INDEX("textFormNo"),
                                 "MsgBox" & basXML.PF_XMLSTRING_INDEX("Overlap"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
    'プリンタの設定を反映する
    Private Function LoadPrinterSetting(ByVal FDoc As PrintDocument) As IntPtr
        ' Applies the stored setting from CS_DataRows to FDoc. It sets the printer name when one
        ' is present, then either the raw DEVMODE, or, when the stored size no longer matches the
        ' driver, only the stored paper name, source and orientation. It returns the global handle
        ' it allocated for the DEVMODE so the caller can free it, and IntPtr.Zero when none was
        ' allocated; exceptions are swallowed.
        Dim DevMode As IntPtr = IntPtr.Zero
        If "" <> CS_DataRows.Item("PrinterName").ToString Then
            FDoc.PrinterSettings.PrinterName = CS_DataRows.Item("PrinterName").ToString()
            ' A null column gives an empty string, which equals Nothing in VB string comparison,
            ' so rows without driver data skip to the end.
            If Nothing <> CS_DataRows.Item("DriverData").ToString Then
                Try
                    ' DriverData must hold a byte array; anything else makes DirectCast throw into
                    ' the empty Catch.
                    Dim Temp As Byte() = DirectCast(CS_DataRows.Item("DriverData"), Byte())
                    Dim Dev1 As IntPtr = IntPtr.Zero
                    Dim Dev2 As IntPtr = IntPtr.Zero
                    Dim Dev4 As IntPtr = IntPtr.Zero
                    Dim Dev5 As IntPtr = IntPtr.Zero
                    Dim Dev6 As IntPtr = IntPtr.Zero

                    ' As in buttonOK_Click, two DEVMODE copies are taken and locked only around
                    ' the size query. On success they and the printer handle are released right
                    ' after DocumentProperties, before the stored bytes are used.
                    Dev5 = FDoc.PrinterSettings.GetHdevmode(FDoc.DefaultPageSettings)

                    Dev6 = FDoc.PrinterSettings.GetHdevmode(FDoc.DefaultPageSettings)
                    Dev2 = GlobalLock(Dev5)
                    Dev4 = GlobalLock(Dev6)
                    If Not OpenPrinter(CS_DataRows.Item("PrinterName").ToString, Dev1, IntPtr.Zero) Then
                        Exit Function
                    Else
                        Dim sz As Integer
                        sz = DocumentProperties(Me.Handle, Dev1, CS_DataRows.Item("PrinterName").ToString, IntPtr.Zero, IntPtr.Zero, 0)
                        GlobalUnlock(Dev5)
                        GlobalFree(Dev5)
                        GlobalUnlock(Dev6)
                        GlobalFree(Dev6)
                        ClosePrinter(Dev1)

                        ' The current driver's DEVMODE size is the test: stored bytes of exactly
                        ' that length are copied into a newly allocated global block and set on
                        ' FDoc, and the block is returned to the caller.
                        If Temp.Length = sz Then
                            DevMode = System.Runtime.InteropServices.Marshal.AllocHGlobal(Temp.Length)
                            System.Runtime.InteropServices.Marshal.Copy(Temp, 0, DevMode, Temp.Length)
                            FDoc.PrinterSettings.SetHdevmode(DevMode)
                        Else
                            ' Fallback for a size mismatch: paper and source are matched by name
                            ' in the printer's lists, and a name with no match leaves the printer
                            ' default. The landscape column must hold a Byte, where 0 means
                            ' portrait.
                            Dim TempStr As String = CS_DataRows.Item("papername").ToString
                            Dim w1 As PaperSize
                            With FDoc.PrinterSettings
                                For Each w1 In .PaperSizes
                                    If w1.PaperName = TempStr Then
                                        .DefaultPageSettings.PaperSize = w1
                                        Exit For
                                    End If
                                Next
                                Dim PS As PaperSource
                                TempStr = CS_DataRows.Item("SourceName").ToString
                                For Each PS In .PaperSources
                                    If PS.SourceName = TempStr Then
                                        .DefaultPageSettings.PaperSource = PS
                                        Exit For
                                    End If
                                Next
                                If DirectCast(CS_DataRows.Item("landscape"), Byte) = 0 Then
                                    .DefaultPageSettings.Landscape = False
                                Else
                                    .DefaultPageSettings.Landscape = True
                                End If

                            End With
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If
        End If
        ' Zero unless the DEVMODE branch allocated a block.
        Return DevMode
    End Function

    Private Sub radioImposition_CheckedChanged(sender As Object, e As System.EventArgs)
        ' Shared by both imposition radios. It runs once for the radio being unchecked and once
        ' for the one being checked, and both calls end on the image that matches radioLeftRight.
        If radioLeftRight.Checked Then
            pictureImposition.Image = ImageList1.Images(0)
        Else
            pictureImposition.Image = ImageList1.Images(1)
        End If

    End Sub

    Private Sub textGridLine_LostFocus(sender As Object, e As System.EventArgs) Handles textGridLine.LostFocus
        Dim textbox1 As TextBox = DirectCast(sender, TextBox)
        ' A blank grid line becomes 10.00, the same default Load uses; other text is written back
        ' with two decimals.
        If textbox1.Text = Nothing Then
            textbox1.Text = "10.00"
        Else
            textbox1.Text = Single.Parse(textbox1.Text).ToString("0.00")
        End If
        textbox1 = Nothing
    End Sub
    '特殊紙対応
    Private Sub ButtonAddPaper_Click(sender As System.Object, e As System.EventArgs) Handles ButtonAddPaper.Click
        ' Opens DSPrinterAddPaper for the chosen printer with the current sizes; after OK it looks
        ' up the paper the dialog names.
        If "" = comboPrinter.Text Then
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                              Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("ButtonAddPaper"),
                              "MsgBox" & basXML.PF_XMLSTRING_INDEX("PrinterNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        End If
        Dim PrinterAddPaper As New DSPrinterAddPaper
        PrinterAddPaper.CsPrinterName = Me.comboPrinter.Text
        ' The width and height boxes must hold numbers, because blank text makes Single.Parse
        ' throw.
        PrinterAddPaper.CsWidth = Single.Parse(textPaperWidth.Text)
        PrinterAddPaper.CsHeight = Single.Parse(textPaperHeight.Text)

        If DialogResult.OK = PrinterAddPaper.ShowDialog() Then
            Dim PaperFlag As Boolean = False
            ' Puts S_Doc on the chosen printer before searching its paper sizes for the name the
            ' dialog returns.
            S_Doc.PrinterSettings.PrinterName = Me.comboPrinter.Text
            For Each wPaperSize As PaperSize In S_Doc.PrinterSettings.PaperSizes
                If PrinterAddPaper.CsPaperName = wPaperSize.PaperName.ToString Then
                    S_Doc.DefaultPageSettings.PaperSize = wPaperSize
                    ' 画面の内容を更新
                    With Me.S_Doc.DefaultPageSettings
                        textPaperSize.Text = .PaperSize.PaperName.ToString
                        ' The sizes are shown without swapping, so 1000 x 1500 hundredths give
                        ' 254.0 wide and 381.0 high, and the new hard margins become the floor for
                        ' the margin boxes.
                        Me.textPaperWidth.Text = (.PaperSize.Width * 0.254!).ToString("0.0")
                        Me.textPaperHeight.Text = (.PaperSize.Height * 0.254!).ToString("0.0")
                        S_HardMarginX = (.HardMarginX * 0.254!)
                        S_HardMarginY = (.HardMarginY * 0.254!)
                    End With
                    PaperFlag = True
                    Exit For
                End If
            Next
            ' If no paper has that name, a message is shown and the boxes keep their values.
            If Not PaperFlag Then
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage",
                                    Me.Name, "Control", "Item" & basXML.PF_XMLSTRING_INDEX("ButtonAddPaper"),
                                    "MsgBox" & basXML.PF_XMLSTRING_INDEX("PaperNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
        End If
        ' The modal dialog is disposed here whether or not it returned OK.
        PrinterAddPaper.Dispose()
    End Sub
    Private Sub checkKushizashi_CheckedChanged(sender As Object, e As System.EventArgs) Handles checkKushizashi.CheckedChanged
        If Me.checkKushizashi.Checked Then
            Me.textKumisu.Enabled = True
        Else
            ' Unchecking resets kumisu to 1 and locks the box, so the count saved next goes back
            ' to one set.
            Me.textKumisu.Text = "1"
            Me.textKumisu.Enabled = False
        End If
    End Sub
    Private Sub DsPrintFormNew_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Disposes the PrintDocument the whole dialog worked on; Closing runs however the dialog
        ' is closed.
        S_Doc.Dispose()

    End Sub
End Class
