' Page-setup dialog for a caller-supplied PrintDocument: the user picks an installed printer, can
' open the printer driver's own property dialog, and edits the top and left margins in
' millimetres. On Load, the document's printer, paper source, paper size, orientation and paper
' dimensions are copied into the controls. Lengths are converted from the document's hundredths of
' an inch to millimetres by multiplying by 0.254. Choosing another printer or confirming the
' driver dialog writes into the document at once and refreshes the fields. The margins are written
' back, divided by 0.254, only when OK passes its empty-field checks, and they are kept at or
' above the printer's hard margins.
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing

Public Class dRSectionWarifuPageSetting
#Region "変数定義・WinAPI関連"


    ''' <summary>
    ''' Holds the message text, style and title shown when control setup fails on Load;
    ''' buttonOK_Click declares its own local of the same name instead of using this one.
    ''' </summary>
    Dim sMsg As PD_XML_MSGBOX_TYPE = New PD_XML_MSGBOX_TYPE

    Public Property customPaperName As String = ""
    ''' <summary>
    ''' The document this dialog edits in place. Assign it before showing the form to edit an
    ''' existing document; otherwise Load shows a new document on the default printer. Printer
    ''' changes and driver-dialog results are applied to it immediately, so Cancel doesn't undo
    ''' them; only the margin values wait for OK.
    ''' </summary>
    Public Property customPrintDocument As PrintDocument = New PrintDocument
    ' 定数宣言
    Const DM_OUT_BUFFER = 2
    ''' <summary>
    ''' DocumentProperties mode flags. buttonProperty_Click combines DM_OUT_BUFFER, DM_IN_PROMPT and
    ''' DM_IN_BUFFER as 2 Or 4 Or 8 = 14: read the input DEVMODE, show the driver dialog, and write
    ''' the result to the output buffer. DM_PROMPT has the same value as DM_IN_PROMPT.
    ''' </summary>
    Const DM_PROMPT = 4
    Const DM_IN_PROMPT = 4
    Const DM_IN_BUFFER = 8

    ' Windows APIの宣言
    Private Declare Unicode Function OpenPrinter Lib "winspool.drv" Alias "OpenPrinterW" (ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    Private Declare Unicode Function ClosePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As Boolean
    ''' <summary>
    ''' Takes a printer handle and two DEVMODE pointers and returns 1 when the user confirms the
    ''' driver dialog; buttonProperty_Click treats any other result as no change.
    ''' </summary>
    Private Declare Unicode Function DocumentProperties Lib "winspool.Drv" Alias "DocumentPropertiesW" (ByVal hWnd As IntPtr, ByVal hPrinter As IntPtr, <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String, ByVal pDevModeOutput As IntPtr, ByVal pDevModeInput As IntPtr, ByVal fMode As Integer) As Integer

    ''' <summary>
    ''' Turns the HGLOBAL handles from GetHdevmode into DEVMODE pointers for DocumentProperties and
    ''' releases them afterwards.
    ''' </summary>
    Private Declare Auto Function GlobalLock Lib "kernel32" (ByVal hmem As IntPtr) As IntPtr
    Private Declare Auto Function GlobalFree Lib "kernel32" (ByVal hmem As IntPtr) As Integer
    Private Declare Auto Function GlobalUnlock Lib "kernel32" (ByVal hMem As IntPtr) As Integer
#End Region

    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
        ' Enter without Ctrl or Alt acts like Tab: focus moves forward, or backward when Shift is
        ' also held. Returning True keeps the key from reaching the base dialog-key handling.
        If (keyData And Keys.KeyCode) = Keys.Enter Then
            If (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
                'SHIFTも押されていた時は、逆順とする
                ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)

                'イベントを処理済みにする
                Return True
            End If
        End If

        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Stops at the first empty required field, shows its XML-defined message and focuses that
    ''' control. Otherwise it converts the margin boxes from millimetres back to hundredths of an
    ''' inch, for example "10.00" / 0.254 = 39.37, stored as 39. Setting DialogResult to OK closes
    ''' the modal form.
    ''' </summary>
    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click

        Dim lR As Integer = 0
        Dim Result = ""
        Dim sMsg As PD_XML_MSGBOX_TYPE = New PD_XML_MSGBOX_TYPE '表示メッセージ設定

        ' チェック処理

        'プリンタ名称（comboPrinter）
        If comboPrinter.Text = "" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboPrinter"), "MsgBox" & PF_XMLSTRING_INDEX("Null"))
            comboPrinter.Focus()
            Exit Sub
        End If
        '用紙サイズ（textPaperSize）
        If textPaperSize.Text = "" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("textPaperSize"), "MsgBox" & PF_XMLSTRING_INDEX("Null"))
            textPaperSize.Focus()
            Exit Sub
        End If

        ' Only Top and Left are written; Bottom and Right keep whatever the document already had.
        customPrintDocument.DefaultPageSettings.Margins.Top = CInt(textMarginTop.Text / 0.254F)  '余白上
        customPrintDocument.DefaultPageSettings.Margins.Left = CInt(textMarginLeft.Text / 0.254F)  '余白左
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dRSectionWarifuPageSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The title is read from the run-message XML by form name. PF_FORMCONTROLSET fills the
        ' controls and ToolTip1 from the same file; a False result only shows an error, and
        ' loading continues.
        Me.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text").InnerText '画面タイトル

        Me.Font = PD_FONT_POPUP    'フォントを設定

        If PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1) = False Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" & PF_XMLSTRING_INDEX("FormControlSetErr"))
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" + Me.Name + ")")
        End If


        ' Only TextBoxes that are direct children of a GroupBox on the form are examined. The
        ' margin boxes therefore get their handlers only while they sit inside a group box.
        For Each target As Control In Me.Controls
            If TypeOf target Is GroupBox Then
                ' Target GroupBox配下の全てのControlを監視します。
                For Each tag As Control In target.Controls
                    If TypeOf tag Is TextBox Then
                        Dim tb As TextBox = CType(tag, TextBox)

                        'イベント設定
                        Select Case tb.Name
                            Case "textMarginTop", "textMarginLeft"
                                AddHandler tb.KeyPress, AddressOf textControl_KeyPress
                                AddHandler tb.LostFocus, AddressOf txtBox_LostFocus
                        End Select
                    End If
                Next
            End If

        Next

        'プリンタリストを取得し、コンボボックスに設定
        Dim printer As String
        ' Fills the list with the name of every installed printer.
        comboPrinter.Items.Clear()
        'プリンタ名（comboPrinter）
        For Each printer In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            comboPrinter.Items.Add(printer)
        Next

        'コンボボックスの初期選択
        comboPrinter.SelectedItem = customPrintDocument.PrinterSettings.PrinterName.ToString()

        '給紙方法（textPaperSource）
        textPaperSource.Text = customPrintDocument.DefaultPageSettings.PaperSource.SourceName
        '用紙サイズ（textPaperSize）
        textPaperSize.Text = customPrintDocument.DefaultPageSettings.PaperSize.PaperName

        ' Converts hundredths of an inch to millimetres with two decimals: a margin of 100 gives
        ' 100 × 0.254 = "25.40".
        textMarginTop.Text = (customPrintDocument.DefaultPageSettings.Margins.Top * 0.254F).ToString("0.00") '余白上
        textMarginLeft.Text = (customPrintDocument.DefaultPageSettings.Margins.Left * 0.254F).ToString("0.00") '余白左

        With customPrintDocument.PrinterSettings
            ' Orientation is read from the document's PrinterSettings.DefaultPageSettings, while
            ' sizes come from the document's DefaultPageSettings. In landscape, the height box
            ' takes the width-axis values and the width box takes the height-axis values. Each box
            ' shows the larger of printable area and paper size, rounded to whole millimetres; for
            ' example, a paper width of 827 gives 210.06, shown as "210".
            If .DefaultPageSettings.Landscape = True Then
                radioHorizontal.Checked = True
                '印刷可能な最大域
                '用紙設定を取得
                With customPrintDocument.DefaultPageSettings
                    If .PrintableArea.Width > .PaperSize.Width Then
                        textPaperHeight.Text = (.PrintableArea.Width * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ
                    Else
                        textPaperHeight.Text = (.PaperSize.Width * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ
                    End If

                    If .PrintableArea.Height > .PaperSize.Height Then
                        textPaperWidth.Text = (.PrintableArea.Height * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                    Else
                        textPaperWidth.Text = (.PaperSize.Height * 0.254F).ToString("0") ' 選択中の用紙・横(物理値)ミリ
                    End If
                End With

            Else
                ' Portrait maps height to height and width to width, using the same larger-of
                ' rule.
                radioVartical.Checked = True
                '印刷可能な最大域
                '用紙設定を取得
                With customPrintDocument.DefaultPageSettings
                    If .PrintableArea.Height > .PaperSize.Height Then
                        textPaperHeight.Text = (.PrintableArea.Height * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ
                    Else
                        textPaperHeight.Text = (.PaperSize.Height * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ
                    End If

                    If .PrintableArea.Width > .PaperSize.Width Then
                        textPaperWidth.Text = (.PrintableArea.Width * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                    Else
                        textPaperWidth.Text = (.PaperSize.Width * 0.254F).ToString("0") ' 選択中の用紙・横(物理値)ミリ
                    End If
                End With

            End If
        End With

    End Sub

    ''' <summary>
    ''' Runs only when the chosen name differs from the document's printer, so the SelectedItem
    ''' assignment in Load changes nothing here. Assigning PrinterName switches the document to the
    ''' new printer, and source, size and margins are then re-read from it. The margins reset to the
    ''' printer's hard margins rather than keeping the user's values.
    ''' </summary>
    Private Sub comboPrinter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboPrinter.SelectedIndexChanged

        Dim isLandscape As Boolean = True
        If customPrintDocument.PrinterSettings.PrinterName <> comboPrinter.Text Then

            'プリンタ名の変更をチェックしながら処理を行う
            With customPrintDocument
                .PrinterSettings.PrinterName = comboPrinter.Text
                '給紙方法（textPaperSource）プリンタ設定より
                textPaperSource.Text = .DefaultPageSettings.PaperSource.SourceName.ToString()
                '用紙サイズ（textPaperSize）プリンタ設定より
                textPaperSize.Text = .DefaultPageSettings.PaperSize.PaperName.ToString()

                '余白上　余白左
                textMarginTop.Text = (.DefaultPageSettings.HardMarginY * 0.254).ToString("0.00")
                textMarginLeft.Text = (.DefaultPageSettings.HardMarginX * 0.254).ToString("0.00")

                ' isLandscape is never reassigned from True. Case Not isLandscape therefore
                ' matches portrait (Landscape = False) and Case Else matches landscape; each
                ' branch fills the paper sizes with the same larger-of rule used on Load.
                Select Case .DefaultPageSettings.Landscape

                    Case Not isLandscape


                        radioVartical.Checked = True
                        '印刷可能な最大域
                        '用紙設定を取得
                        With .DefaultPageSettings
                            If .PrintableArea.Height > .PaperSize.Height Then
                                textPaperHeight.Text = (.PrintableArea.Height * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ
                            Else
                                textPaperHeight.Text = (.PaperSize.Height * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ
                            End If
                            If .PrintableArea.Width > .PaperSize.Width Then
                                textPaperWidth.Text = (.PrintableArea.Width * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                            Else
                                textPaperWidth.Text = (.PaperSize.Width * 0.254F).ToString("0") ' 選択中の用紙・横(物理値)ミリ
                            End If
                        End With
                    Case Else
                        radioHorizontal.Checked = True
                        With .DefaultPageSettings
                            '印刷可能な最大域
                            '用紙設定を取得
                            If .PrintableArea.Width > .PaperSize.Width Then
                                textPaperHeight.Text = (.PrintableArea.Width * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                            Else
                                textPaperHeight.Text = (.PaperSize.Width * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                            End If

                            If .PrintableArea.Height > .PaperSize.Height Then
                                textPaperWidth.Text = (.PrintableArea.Height * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ
                            Else
                                textPaperWidth.Text = (.PaperSize.Height * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ
                            End If
                        End With
                End Select
            End With
        End If

    End Sub

    ''' <summary>
    ''' Opens the driver's property dialog for the document's current printer. If the user confirms,
    ''' the edited DEVMODE is loaded back into the document and every field is refreshed.
    ''' </summary>
    Private Sub buttonProperty_Click(sender As Object, e As EventArgs) Handles buttonProperty.Click
        If vbNullString = comboPrinter.Text Then
            ' Null入力チェック
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboPrinter"), "MsgBox" & PF_XMLSTRING_INDEX("Null"))
            Exit Sub
        End If

        'DEVMODE構造体格納用
        Dim pDevBufOut As IntPtr = System.IntPtr.Zero
        Dim pDevBufIn As IntPtr = System.IntPtr.Zero

        'ハンドル格納
        Dim phPrinter As IntPtr = System.IntPtr.Zero
        Dim hDevBufIn As IntPtr = System.IntPtr.Zero
        Dim hDevMode As IntPtr = System.IntPtr.Zero

        Try
            'プリンタ名
            Dim strPrinterName As String = Me.customPrintDocument.PrinterSettings.PrinterName

            'DEVMODE構造体用のメモリ確保
            hDevMode = Me.customPrintDocument.PrinterSettings.GetHdevmode(customPrintDocument.DefaultPageSettings)
            ' GetHdevmode is called twice to get two independent DEVMODE copies, one read by
            ' DocumentProperties and one written by it. The caller owns both handles, so the
            ' Finally block frees them.
            hDevBufIn = Me.customPrintDocument.PrinterSettings.GetHdevmode(customPrintDocument.DefaultPageSettings)
            'DEVMODE構造体の取得
            pDevBufOut = GlobalLock(hDevMode)
            ' pDevBufOut is passed as the input buffer and pDevBufIn receives the output, so after
            ' a confirmed dialog pDevBufIn holds the user's choices.
            pDevBufIn = GlobalLock(hDevBufIn)

            'プリンタのオープン
            If OpenPrinter(strPrinterName, phPrinter, IntPtr.Zero) = True Then
                '②プリンターのプロパティ表示
                If DocumentProperties(Me.Handle(), phPrinter, strPrinterName, pDevBufIn, pDevBufOut, DM_OUT_BUFFER Or DM_IN_PROMPT Or DM_IN_BUFFER) = 1 Then
                    ' プロパティ設定データを取得する。
                    Me.customPrintDocument.PrinterSettings.SetHdevmode(pDevBufIn)
                    ' Both PrinterSettings and DefaultPageSettings take the new DEVMODE, so later
                    ' reads of paper size, source and orientation reflect the driver dialog.
                    Me.customPrintDocument.DefaultPageSettings.SetHdevmode(pDevBufIn)

                    ' The current margin texts are kept. Each is raised to the printer's hard
                    ' margin only when it is smaller; for example, a HardMarginX of 25 gives 6.35
                    ' mm.
                    textPaperSize.Text = Me.customPrintDocument.DefaultPageSettings.PaperSize.PaperName.ToString()
                    '余白左（textMarginLeft）
                    If textMarginLeft.Text < CInt(Me.customPrintDocument.DefaultPageSettings.HardMarginX.ToString()) * 0.254F Then
                        textMarginLeft.Text = Format(Me.customPrintDocument.DefaultPageSettings.HardMarginX * 0.254F, "0.00")
                    End If
                    '余白上（textMarginTop）
                    If textMarginTop.Text < CInt(Me.customPrintDocument.DefaultPageSettings.HardMarginY.ToString()) * 0.254F Then
                        textMarginTop.Text = Format(Me.customPrintDocument.PrinterSettings.DefaultPageSettings.HardMarginY * 0.254F, "0.00")
                    End If
                    '給紙方法（textPaperSource）
                    textPaperSource.Text = Me.customPrintDocument.DefaultPageSettings.PaperSource.SourceName.ToString()

                    ' 向き
                    If Me.customPrintDocument.DefaultPageSettings.Landscape = True Then
                        radioHorizontal.Checked = True

                        '印刷可能な最大域
                        '用紙設定を取得
                        With customPrintDocument.DefaultPageSettings
                            ' For RawKind 256, and for RawKind 257 when Kind is Custom, each
                            ' dimension is rebuilt as hard margin + printable-area offset +
                            ' printable-area extent on that axis. Other papers use PaperSize
                            ' directly. As on Load, landscape feeds the height box from the
                            ' X/width axis.
                            If .PaperSize.RawKind = 256 Then
                                '用紙｛物理値｝縦サイズ
                                textPaperHeight.Text = ((.HardMarginX + .PrintableArea.X + .PrintableArea.Width) * 0.254F).ToString("0")  '選択中の用紙・縦(物理値)ミリ

                                '用紙｛物理値｝横サイズ
                                textPaperWidth.Text = ((.HardMarginY + .PrintableArea.Y + .PrintableArea.Height) * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                            ElseIf .PaperSize.RawKind = 257 AndAlso .PaperSize.Kind = PaperKind.Custom Then
                                '用紙｛物理値｝縦サイズ
                                textPaperHeight.Text = ((.HardMarginX + .PrintableArea.X + .PrintableArea.Width) * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ

                                '用紙｛物理値｝横サイズ
                                textPaperWidth.Text = ((.HardMarginY + .PrintableArea.Y + .PrintableArea.Height) * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                            Else
                                '用紙｛物理値｝縦サイズ
                                textPaperHeight.Text = (.PaperSize.Width * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ

                                '用紙｛物理値｝横サイズ
                                textPaperWidth.Text = (.PaperSize.Height * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                            End If
                        End With
                    Else
                        radioVartical.Checked = True

                        '印刷可能な最大域
                        '用紙設定を取得
                        With customPrintDocument.DefaultPageSettings
                            ' Portrait uses the same three cases without swapping the axes.
                            If .PaperSize.RawKind = 256 Then
                                '用紙｛物理値｝縦サイズ
                                textPaperHeight.Text = ((.HardMarginY + .PrintableArea.Y + .PrintableArea.Height) * 0.254F).ToString("0")  '選択中の用紙・縦(物理値)ミリ

                                '用紙｛物理値｝横サイズ
                                textPaperWidth.Text = ((.HardMarginX + .PrintableArea.X + .PrintableArea.Width) * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                            ElseIf .PaperSize.RawKind = 257 AndAlso .PaperSize.Kind = PaperKind.Custom Then
                                '用紙｛物理値｝縦サイズ
                                textPaperHeight.Text = ((.HardMarginY + .PrintableArea.Y + .PrintableArea.Height) * 0.254F).ToString("0")   '選択中の用紙・縦(物理値)ミリ

                                '用紙｛物理値｝横サイズ
                                textPaperWidth.Text = ((.HardMarginX + .PrintableArea.X + .PrintableArea.Width) * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                            Else
                                '用紙｛物理値｝縦サイズ
                                textPaperHeight.Text = (.PaperSize.Height * 0.254F).ToString("0") '選択中の用紙・縦(物理値)ミリ

                                '用紙｛物理値｝横サイズ
                                textPaperWidth.Text = (.PaperSize.Width * 0.254F).ToString("0") '選択中の用紙・横(物理値)ミリ
                            End If
                        End With
                    End If

                End If
            Else
                ' Returning here still runs the Finally block, so the DEVMODE handles are released
                ' even when the printer can't be opened.
                Exit Sub
            End If

        Finally
            'ハンドル開放
            GlobalUnlock(hDevMode)
            ' Each handle is unlocked before it is freed, and the printer handle is closed last.
            GlobalFree(hDevMode)
            GlobalUnlock(hDevBufIn)
            GlobalFree(hDevBufIn)
            ClosePrinter(phPrinter)
        End Try
    End Sub

    ''' <summary>
    ''' Attached in Load only to the two margin boxes. The key is discarded whenever PF_KEYPRESS
    ''' returns True for the DEC_NO check.
    ''' </summary>
    Private Sub textControl_KeyPress(sender As Object, e As KeyPressEventArgs)
        Select Case DirectCast(sender, TextBox).Name
            Case "textMarginTop", "textMarginLeft"
                If PF_KEYPRESS(PD_TYPECHECK.DEC_NO, e.KeyChar) Then e.Handled = True '数値に特化

        End Select
    End Sub

    '****************************************************************************
    'PURPOSE(目的): フォーカスの喪失時発生するイベント
    'INPUT(入力) : e = イベントのデータを格納しているクラス
    'RETURN(戻り): "なし"
    '****************************************************************************
    Private Sub txtBox_LostFocus(sender As Object, e As EventArgs)
        ' A margin below the printer's hard margin is raised to it; otherwise the text is
        ' reformatted to two decimals. For example, a HardMarginY of 17 gives 17 × 0.254 = 4.318,
        ' so entering 2 becomes "4.32" and entering 5 becomes "5.00". An empty box becomes "0.00",
        ' because AndAlso skips CDbl before the comparison.
        Select Case DirectCast(sender, TextBox).Name
            Case "textMarginTop"
                If textMarginTop.Text <> vbNullString AndAlso CDbl(textMarginTop.Text) < CInt(Me.customPrintDocument.PrinterSettings.DefaultPageSettings.HardMarginY.ToString()) * 0.254F Then
                    textMarginTop.Text = (CInt(Me.customPrintDocument.PrinterSettings.DefaultPageSettings.HardMarginY.ToString()) * 0.254F).ToString("0.00")
                Else
                    '小数点以下2位補正
                    With DirectCast(sender, TextBox)
                        If .Text <> vbNullString Then
                            .Text = String.Format("{0:##0.00}", CSng(.Text))
                        Else
                            .Text = "0.00"
                        End If
                    End With
                End If

            Case "textMarginLeft"

                ' Applies the same rule as the top margin, using HardMarginX.
                If textMarginLeft.Text <> vbNullString AndAlso CDbl(textMarginLeft.Text) < CInt(Me.customPrintDocument.PrinterSettings.DefaultPageSettings.HardMarginX.ToString()) * 0.254F Then
                    textMarginLeft.Text = (CInt(Me.customPrintDocument.PrinterSettings.DefaultPageSettings.HardMarginX.ToString()) * 0.254F).ToString("0.00")
                Else
                    '小数点以下2位補正
                    With DirectCast(sender, TextBox)
                        If .Text <> vbNullString Then
                            .Text = String.Format("{0:##0.00}", CSng(.Text))
                        Else
                            .Text = "0.00"
                        End If
                    End With
                End If
        End Select

    End Sub

End Class
