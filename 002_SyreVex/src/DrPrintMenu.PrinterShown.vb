' Handles the print menu form's secondary dialogs and events. The range and pointing dialogs store
' the chosen pages in SIndexStart, SIndexEnd and SArrayID, then pass control to RetPrintGo. The
' printer dialog writes the edited row back into PD_DATATABLE_PRINTMENU and reloads ComboPrinter
' from PLPrinter or PPPrinter, depending on SListCheck. The Shown handler lays out the controls
' for list or normal mode, selects the starting grid row and only then attaches the grid and text
' box handlers. The rest zooms the picture preview on mouse clicks and owner-draws the printer
' combo as two columns.
Option Explicit On
Option Strict Off

Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form

    ' プリンターリストMap対応

    ''' <summary>印刷範囲設定</summary>
    Private Sub RetRangeSet()
        ' Seeds the range dialog from the current grid row. When its Kushizashi cell is empty, the
        ' caller's CS_IndexStart and CS_IndexEnd are offered. Otherwise the range runs from 1 to a
        ' page count rounded up to a whole number of SKumisu blocks.
        Dim drendMenu As New DrPrintMenuRange()
        'ダイアログ保存現在のセルの業務コード
        drendMenu.StartPosition = FormStartPosition.CenterParent

        If "" = PD_DATATABLE_PRINTMENU.Rows(GridFormList.CurrentRow.Index).Item("Kushizashi").ToString Then
            drendMenu.CS_Start = CS_IndexStart
            drendMenu.CS_End = CS_IndexEnd
            drendMenu.CS_Kushizashi = False
        Else
            drendMenu.CS_Start = 1
            ' Example: 25 print rows with SKumisu 2, SImpositionV 2 and SImpositionH 3 give 12
            ' rows per block, and 25/12 rounds up to 3, so CS_End is 2*3 = 6.
            drendMenu.CS_End = SKumisu * Math.Ceiling(PD_DATATABLE_PRINT.Rows.Count / (SKumisu * SImpositionV * SImpositionH))
            drendMenu.CS_Kushizashi = PD_DATATABLE_PRINTMENU.Rows(GridFormList.CurrentRow.Index).Item("Kushizashi")
        End If

        If DialogResult.OK = drendMenu.ShowDialog(Me) Then
            ' SArrayID is cleared so no ID list from an earlier pointing selection stays next to
            ' the new start and end indices. The second argument to RetPrintGo is 1 here and 2 in
            ' the pointing path.
            SArrayID = Nothing
            SIndexStart = drendMenu.CS_Start
            SIndexEnd = drendMenu.CS_End
            RetPrintGo(False, 1)
        End If

    End Sub

    ''' <summary>印刷指向設定</summary>
    Private Sub RetPointingSet()
        ' Unlike the range dialog, the pointing dialog always offers pages 1 to the rounded block
        ' count, whatever the Kushizashi cell holds.
        Dim drendMenu As New DrPrintMenuPointing()
        Dim drendMenuBase As DrPrintMenuPointing
        'ダイアログ保存現在のセルの業務コード
        drendMenu.StartPosition = FormStartPosition.CenterParent

        drendMenu.CS_Start = 1
        drendMenu.CS_End = SKumisu * Math.Ceiling(PD_DATATABLE_PRINT.Rows.Count / (SKumisu * SImpositionV * SImpositionH))
        ' drendMenuBase refers to the same dialog instance as drendMenu, so the values set above
        ' are the ones it shows.
        drendMenuBase = drendMenu
        If "" = PD_DATATABLE_PRINTMENU.Rows(GridFormList.CurrentRow.Index).Item("Kushizashi").ToString Then
            drendMenuBase.CS_Kushizashi = False
        Else
            drendMenuBase.CS_Kushizashi = PD_DATATABLE_PRINTMENU.Rows(GridFormList.CurrentRow.Index).Item("Kushizashi")
        End If
        If DialogResult.OK = drendMenuBase.ShowDialog(Me) Then
            ReDim SArrayID(drendMenuBase.CS_ArryID.Length - 1)
            SArrayID = drendMenuBase.CS_ArryID
            ' In pointing mode, the start and end become positions 0 to Length-1 within SArrayID
            ' rather than page numbers, and SSetIndex starts at the first chosen ID.
            SIndexStart = 0
            SIndexEnd = SArrayID.Length - 1
            SSetIndex = SArrayID(0)
            RetPrintGo(False, 2)
        End If
    End Sub

    ''' <summary>
    ''' 印刷直接指定ダイアログコール
    ''' </summary>
    Private Sub RetNumber(Optional ByVal strData As String = "")
        ' An empty or omitted argument returns without opening anything. Otherwise the string is
        ' handed to dRNumberTable as customTable and shown modally, and the dialog result is not
        ' checked.
        If "" = strData Then Exit Sub
        ' 分割リストファイルリスト
        Dim drNumber As New dRNumberTable
        drNumber.customTable = strData
        drNumber.ShowDialog(Me)
    End Sub

    ''' <summary>プリンター選択（判断）</summary>
    Private Sub ButtonPrinter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPrinter.Click
        ' The work is kept in RetPrinter so it can also be run outside this click event.
        RetPrinter()
    End Sub
    ''' <summary>プリンター選択（プレビューイベント外）</summary>
    Private Sub RetPrinter()
        Try
            Dim dataIndex As Integer = GridFormList.CurrentRow.Index
            Dim formNo As Int16 = PD_DATATABLE_PRINTMENU.Rows(dataIndex).Item("FormNo")
            Dim formName As String = PD_DATATABLE_PRINTMENU.Rows(dataIndex).Item("FormName")
            ' The dialog receives menu 1 for the normal print menu and 2 when the form is in list
            ' mode (SListCheck).
            Dim menuNo As Byte = 1 '(1)帳票印刷（印刷GO）
            If SListCheck Then
                menuNo = 2
            End If
            Dim drendPrint As DsPrintFormNew

            ' ComboPrinter.Text must hold a number because Integer.Parse runs here, and a parse
            ' failure lands in the outer Catch.
            drendPrint = New DsPrintFormNew With {
                .CS_FormNo = formNo, ' CS_FormNo=フォームNO
                .CS_FormName = formName, ' CS_FormName=フォーム名
                .CS_Menu = menuNo, ' CS_Menu=印刷
                .CS_SettingNo = Integer.Parse(ComboPrinter.Text),
                .CS_DataRows = PD_DATATABLE_PRINTMENU.Rows(dataIndex),
                .CS_Syori = 1
            }
            If DialogResult.OK = drendPrint.ShowDialog(Me) Then
                ' The row is marked checked and turned black only when the chosen setting equals
                ' the row's SettingNo, which undoes the red marking applied in the Shown handler.
                If drendPrint.CS_SettingNo = CInt(PD_DATATABLE_PRINTMENU.Rows(dataIndex).Item("SettingNo")) Then
                    PD_DATATABLE_PRINTMENU.Rows(dataIndex).Item("PropatyCheck") = True
                    GridFormList.Rows(dataIndex).DefaultCellStyle.SelectionForeColor = Color.Black
                    GridFormList.Item(0, dataIndex).Style.ForeColor = Color.Black
                    GridFormList.Item(1, dataIndex).Style.ForeColor = Color.Black
                End If
                ' Copies every column of the dialog's row back into the menu row by position,
                ' which relies on both rows having the same column order.
                For col As Integer = 0 To drendPrint.CS_DataRows.Table.Columns.Count - 1
                    Console.WriteLine(PD_DATATABLE_PRINTMENU.Rows(dataIndex).Item(col).GetType())
                    Console.WriteLine(drendPrint.CS_DataRows.Item(col).GetType())
                    PD_DATATABLE_PRINTMENU.Rows(dataIndex).Item(col) = drendPrint.CS_DataRows.Item(col)
                Next
            End If

            ' SQLコマンドオブジェクト生成
            Dim workds As New DataTable
            If SListCheck Then
                ' The two queries differ only in the table they read. The & operator joins the
                ' text in the database, so Display reads as printer name followed by the paper
                ' name in parentheses.
                PD_SQLWORK = "SELECT SettingNo,PrinterName & '(' & PaperName & ')' As Display" &
                " FROM PLPrinter" &
                " Where PFormNo=?" &
                " ORDER BY SettingNo"
            Else
                PD_SQLWORK = "SELECT SettingNo,PrinterName & '(' & PaperName & ')' As Display" &
                " FROM PPPrinter" &
                " Where PFormNo=?" &
                " ORDER BY SettingNo"
            End If

            ' ｱﾀﾞﾌﾟﾀｰに格納
            SWorkAdapter = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            ' The OleDb "?" placeholder is bound by position to the form number in TextFormNo, and
            ' CInt throws if that text is not numeric.
            SWorkAdapter.SelectCommand.Parameters.AddWithValue("?", CInt(TextFormNo.Text))
            SWorkAdapter.Fill(workds)

            ' SFormNo is reset to 0 before Grid_CurrentChanged is rerun for the same row.
            SFormNo = 0
            Grid_CurrentChanged(dataIndex)
            With ComboPrinter
                .DataSource = workds
                ' 表示文字列
                .DisplayMember = "SettingNo" ' 表示部分の設定
                .ValueMember = "Display" ' 値の設定
                ' Setting Text to the chosen setting number makes the combo show that entry after
                ' the rebind.
                .Text = drendPrint.CS_SettingNo.ToString ' Value値のセット
            End With

            Dim cds As DataTable = ComboPrinter.DataSource
            ' Linear search for the row with the chosen setting number, which copies its
            ' "printer(paper)" text into TextPrinter. If no row matches, TextPrinter keeps its
            ' previous text.
            For I = 0 To cds.Rows.Count - 1
                If drendPrint.CS_SettingNo.ToString = cds.Rows(I).Item("SettingNo").ToString Then
                    TextPrinter.Text = cds.Rows(I).Item("Display").ToString
                    Exit For
                End If
            Next

            '// 切り替え情報ｾｯﾄ
            SSettingNo = drendPrint.CS_SettingNo 'Value
            ' The chosen setting is recorded and SPrintOrPreview is set to False before
            ' Preparetion(False) runs. Any exception from Preparetion is discarded, so the combo
            ' and text updates above stay in place.
            SPrintOrPreview = False
            ' プリンタ番号保存
            Try
                Preparetion(False)
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Err.Description carries the message of the exception just caught.
            MsgBox("buttonPrinter_Click:" & Err.Description)
        End Try
    End Sub

    ''' <summary>ニ商コード入力</summary>
    Private Sub TextNinusiNo_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' In VB, Nothing compares equal to an empty string, so this returns on a blank form
        ' number. The rest runs only for a numeric form number and a code that differs from the
        ' last one stored in SNnsCode.
        If Nothing = TextFormNo.Text Then Exit Sub
        If IsNumeric(TextFormNo.Text) = False Then Exit Sub
        If SNnsCode = TextNinusiNo.Text Then Exit Sub
        SNnsCode = TextNinusiNo.Text
        SFormNo = Integer.Parse(TextFormNo.Text)
        ' An empty code clears the ninushi table. Any other code reloads it through PS_PRINTNNSGET
        ' before the preview is redrawn.
        If "" = SNnsCode Then
            PD_DATATABLE_NINUSHI = Nothing 'ニ商コードなし
        Else
            ' ニ商コード
            PS_PRINTNNSGET(SNnsCode)
        End If
        Try
            SCount += 1
            ' SCount is raised and the PrintPreviewControl is told to regenerate its pages, so the
            ' new code shows in the preview.
            PrtPreview.InvalidatePreview() 'ｲﾍﾞﾝﾄ発生

        Catch ex As Exception
            MsgBox("印刷プレビュードキュメントセットエラー" & Err.Description)
        End Try
    End Sub


    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Enter and Escape are marked handled so the text box does not process them further.
        If e.KeyChar = Chr(Keys.Enter) OrElse e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Selecting all text on entry lets typing replace the old value.
        Dim textBoxItem As TextBox = sender
        textBoxItem.SelectAll()
    End Sub

    ''' <summary>
    ''' The setup runs once the form is first displayed. DoEvents lets pending window messages
    ''' finish before the slower work starts.
    ''' </summary>
    Private Sub DrPrintMenu_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' プロパティチェックデータフレームセット
        System.Windows.Forms.Application.DoEvents()                                  ' イベント渡し
        If "" = TextNinusiNo.Text Then
            PD_DATATABLE_NINUSHI = Nothing 'ニ商コードなし
        Else
            ' ニ商コード
            PS_PRINTNNSGET(TextNinusiNo.Text)
        End If
        ' The working range starts as the range the caller passed in through CS_IndexStart and
        ' CS_IndexEnd.
        SLoadOut = True
        SIndexStart = CS_IndexStart
        SIndexEnd = CS_IndexEnd

        Dim dspType As String = ""

        If SListCheck Then
            dspType = "PLPrinter"
            ' List mode stretches the grid down to 5 pixels above the printer button, hides every
            ' check box and every text box except TextFormNo and TextPrinter, and selects the
            ' first row.
            GridFormList.Height = ButtonPrinter.Top - GridFormList.Top - 5

            For Each workc As Control In Me.Controls
                ' The match uses the exact runtime type name, so controls of types derived from
                ' TextBox or CheckBox are left visible.
                Select Case workc.GetType.Name
                    Case "TextBox"
                        Select Case workc.Name
                            Case "TextFormNo", "TextPrinter"
                            Case Else
                                workc.Visible = False
                        End Select
                    Case "CheckBox"
                        workc.Visible = False
                End Select
            Next

            If 0 < GridFormList.RowCount Then
                GridFormList.CurrentCell = GridFormList.Rows(0).Cells("FormNo")
            End If
        Else
            dspType = "PPPrinter"
            ' A negative CS_NinusiNo means no code was passed, which leaves the box blank.
            If 0 <= CS_NinusiNo Then
                TextNinusiNo.Text = CS_NinusiNo.ToString
            Else
                TextNinusiNo.Text = Nothing
            End If
            ' The current print row starts at the first row of the caller's range.
            PD_DATAROW_PRINT = PD_DATATABLE_PRINT.Rows(CS_IndexStart)
            If "" <> PD_SYSTEM_SETTING.sNinusiCDField Then
                ' The text after the first two characters of sNinusiCDField is read as a 1-based
                ' field number. For example, a value ending in "5" reads row 4 of the mask table.
                Dim iCount As Integer = Integer.Parse(PD_SYSTEM_SETTING.sNinusiCDField.Substring(2).ToString) - 1
                ' The field's type and length shape the code box: "数値" fields are right-aligned,
                ' and a non-empty length sets MaxLength and a width sized for one extra character.
                Select Case PD_DATATABLE_MASKALL.Rows(iCount).Item("F_Type").ToString
                    Case "数値"
                        TextNinusiNo.TextAlign = HorizontalAlignment.Right
                    Case Else
                        TextNinusiNo.TextAlign = HorizontalAlignment.Left
                End Select
                If "" <> PD_DATATABLE_MASKALL.Rows(iCount).Item("F_Leng").ToString Then
                    I = CShort(PD_DATATABLE_MASKALL.Rows(iCount).Item("F_Leng"))
                    TextNinusiNo.MaxLength = I
                    TextNinusiNo.Width = PF_FORM_STRINGSIZE(Me, Me.Font, I + 1, "").Width
                    ' フォームXMLのデフォルト名称
                    LabelNinusiNo.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage",
                                                    Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("LabelNinusiNo"), "Text" & PF_XMLSTRING_INDEX("CD"),
                                                    Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
                End If

            End If
            IEnd_i = GridFormList.RowCount - 1
            For I = 0 To IEnd_i
                ' Rows whose PropatyCheck is False are drawn in red. RetPrinter turns them black
                ' once a matching setting has been chosen.
                If Not CType(PD_DATATABLE_PRINTMENU.Rows(I).Item("PropatyCheck"), Boolean) Then
                    GridFormList.Rows(I).DefaultCellStyle.SelectionForeColor = Color.Red
                    GridFormList.Item(0, I).Style.ForeColor = Color.Red
                    GridFormList.Item(1, I).Style.ForeColor = Color.Red
                End If
            Next

            Select Case PD_SYORI.sMenuRet
                Case "MS0301", "MS0401" 'G/A出力履歴,発送変更フォーム
                    CheckHistory.Visible = False
            End Select
            ' CheckSearch is hidden when the owner is FRReserve or FRSelectBox, either directly or
            ' through an FRLines form whose CustomOwnerName is one of those.
            Select Case CS_OwnerName
                Case "FRReserve", "FRSelectBox" 'ランチャ
                    CheckSearch.Visible = False
                Case "FRLines" 'Lines
                    Select Case CType(CS_OwnerForm, FRLines).CustomOwnerName
                        Case "FRReserve", "FRSelectBox" 'ランチャ
                            CheckSearch.Visible = False
                        Case Else
                            CheckSearch.Visible = True
                    End Select
                Case Else
                    CheckSearch.Visible = True
            End Select
            ' CheckPrintCheck is shown only when the owner is FRReserve.
            Select Case CS_OwnerName
                Case "FRReserve" 'ランチャ
                    CheckPrintCheck.Visible = True
                Case Else
                    CheckPrintCheck.Visible = False
            End Select

            If SListCheck Then
                CheckNext.Visible = False
            Else
                CheckNext.Visible = True
            End If
        End If

        GridFormList.TabStop = False
        If PD_connection_DATA.State = ConnectionState.Open Then
            PD_connection_DATA.Close()
        End If

        ' The click zoom handler is attached only for the preview mode in use: 0 for PrtPreview, 2
        ' for PicturePrint.
        Select Case PD_SYSTEM_SETTING.sPreviewMenu
            Case 0
                AddHandler PrtPreview.MouseClick, AddressOf PrtPreview_MouseClick
            Case 2
                AddHandler PicturePrint.MouseClick, AddressOf PicturePrint_MouseClick
        End Select


        ' コンボボックスの初期化
        With ComboPrinter
            ' OwnerDrawFixed is what makes ComboPrinter_DrawItem paint the items.
            .DrawMode = DrawMode.OwnerDrawFixed
            .DropDownStyle = ComboBoxStyle.DropDown
        End With


        ' In normal mode, the grid row whose FormName equals CS_LayoutName is selected first.
        ' Failing that, the row matching TextFormNo is chosen, and TextFormNo defaults to the
        ' first menu row's FormNo, or "0" when there are none.
        If False = SListCheck Then
            If 0 < PD_DATATABLE_PRINTMENU.Rows.Count Then
                TextFormNo.Text = PD_DATATABLE_PRINTMENU.Rows(0).Item("FormNo").ToString 'フォームオープン
            Else
                TextFormNo.Text = "0"
            End If
            Dim check1 As Boolean = False
            IEnd_i = GridFormList.Rows.Count - 1
            If Nothing <> CS_LayoutName Then
                For I = 0 To IEnd_i
                    If CS_LayoutName = GridFormList.Rows(I).Cells("FormName").FormattedValue.ToString Then
                        GridFormList.CurrentCell = GridFormList.Rows(I).Cells("FormNo")
                        TextFormNo.Text = GridFormList.Rows(I).Cells("FormNo").FormattedValue.ToString
                        check1 = True
                        Exit For
                    End If
                Next
            End If
            If Not check1 Then
                For I = 0 To IEnd_i
                    If TextFormNo.Text = GridFormList.Rows(I).Cells("FormNo").FormattedValue.ToString Then
                        GridFormList.CurrentCell = GridFormList.Rows(I).Cells("FormNo")
                        Exit For
                    End If
                Next
            End If
        End If
        ' The initial selection is processed explicitly because the change handler is not attached
        ' yet.
        Grid_CurrentChanged(GridFormList.CurrentRow.Index)

        ' These handlers are attached only after the CurrentCell assignments above, so setting up
        ' the starting row does not fire GridFormList_CurrentCellChanged.
        AddHandler GridFormList.CurrentCellChanged, AddressOf GridFormList_CurrentCellChanged
        AddHandler GridFormList.CellDoubleClick, AddressOf GridFormList_CellDoubleClick

        ' イベントハンドラの関連付け
        AddHandler TextFormNo.Validated, AddressOf TextFormNo_Validated
        AddHandler TextFormNo.Enter, AddressOf TextBox_Enter
        AddHandler TextFormNo.KeyPress, AddressOf TextBox_KeyPress

        AddHandler TextPages.Validated, AddressOf TextPages_Validated
        AddHandler TextPages.TextChanged, AddressOf TextPages_TextChanged
        AddHandler TextPages.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextPages.Enter, AddressOf TextBox_Enter

        AddHandler TextNinusiNo.Validated, AddressOf TextNinusiNo_Validated
        AddHandler TextNinusiNo.Enter, AddressOf TextBox_Enter
        AddHandler TextNinusiNo.KeyPress, AddressOf TextBox_KeyPress

        AddHandler TextStart.Enter, AddressOf TextBox_Enter
        AddHandler TextStart.KeyPress, AddressOf TextBox_KeyPress
        AddHandler TextStep.Enter, AddressOf TextBox_Enter
        AddHandler TextStep.KeyPress, AddressOf TextBox_KeyPress

        TextFormNo.Focus()

        ' In picture mode, scrolls the panel to the preview area's top-left corner. The area is
        ' scaled by a ratio that fits the area's width or height into the client size, whichever
        ' leaves less spare room, less the scroll bar size. Example: an 800x600 client and a
        ' 1000x700 area leave -200 and -100 spare, so the width decides, and with a 17-pixel bar
        ' the ratio is 783/1000.
        Select Case PD_SYSTEM_SETTING.sPreviewMenu
            Case 1 'イメージコントロールコールの場合
            Case 2 'Picture
                Dim dblVWidth As Integer = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
                Dim dblVHeight As Integer = System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight

                Dim ratio As Single
                If (PanelPicture.ClientSize.Width - (SPreviewRight - SPreviewLeft) < (PanelPicture.ClientSize.Height - (SPreviewBottom - SPreviewTop))) Then
                    ratio = (PanelPicture.ClientSize.Width - dblVWidth) / (SPreviewRight - SPreviewLeft)
                Else
                    ratio = (PanelPicture.ClientSize.Height - dblVHeight) / (SPreviewBottom - SPreviewTop)
                End If
                PanelPicture.AutoScrollPosition = New Point(SPreviewLeft * ratio, SPreviewTop * ratio)
        End Select
        ' A non-empty PD_FONTNOTHING message is shown only after all setup has finished.
        If "" <> PD_FONTNOTHING Then
            MsgBox(PD_FONTNOTHING)
        End If
    End Sub

    ''' <summary>
    ''' The current zoom is the displayed width divided by the bitmap width. A left click raises it
    ''' by 0.05 below 0.6 and by 0.2 otherwise, and any other button lowers it by the same steps.
    ''' For example, 0.5 becomes 0.55 and 0.8 becomes 1.0.
    ''' </summary>
    Private Sub PicturePrint_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim w_width As Integer = PicturePrint.Width
            Dim w_height As Integer = PicturePrint.Height
            Dim ddwork1 As Single = w_width / SBitmap.Width
            If System.Windows.Forms.MouseButtons.Left = e.Button Then
                If ddwork1 < 0.6 Then
                    ddwork1 += 0.05F
                Else
                    ddwork1 += 0.2F
                End If
            Else
                With PanelPicture
                    ' Shrinking stops once the picture is already narrower and shorter than the
                    ' panel.
                    If (w_width < .Width AndAlso w_height < .Height) Then
                        Exit Sub
                    End If
                    If ddwork1 < 0.6 Then
                        ddwork1 -= 0.05F
                    Else
                        ddwork1 -= 0.2F
                    End If
                End With
            End If

            ' Each click renders a fresh image from SBitmap at the new zoom instead of rescaling
            ' the displayed image.
            PicturePrint.Image = FixedAspectRatioResizing(SBitmap.Width * ddwork1, SBitmap.Height * ddwork1)
        Catch ex As Exception
            MsgBox("picturePrint_MouseClick:" & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the smaller of the width and height ratios so the result fits the requested box
    ''' without distortion. For example, a 2000x1000 bitmap asked for at 1000x800 gives rates 0.5
    ''' and 0.8, so it is drawn at 1000x500.
    ''' </summary>
    Private Function FixedAspectRatioResizing(finalWidth As Integer, finalHeight As Integer) As Image

        ' 表示したい枠のサイズに対してどのくらいの比率にすれば良いか求める
        Dim xRate As Single = finalWidth / SBitmap.Width
        Dim yRate As Single = finalHeight / SBitmap.Height

        ' アスペクト比が異なる場合，どちらを優先するか．
        ' 小さい方の比率を採用すれば枠に収まる
        Dim rate As Single = Math.Min(xRate, yRate)

        ' 表示したい枠の大きさ
        Dim rect As New Size(SBitmap.Width * rate, SBitmap.Height * rate)

        ' 表示用の新しいビットマップに元のビットマップをはめ込む
        Dim fixedImage As New Bitmap(rect.Width, rect.Height)
        ' The Graphics object is disposed once drawing ends, and the new bitmap goes back to the
        ' caller, which keeps it.
        Dim g As Graphics = Graphics.FromImage(fixedImage)
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(SBitmap, 0, 0, rect.Width, rect.Height)
        g.Dispose()
        GC.Collect()
        Return fixedImage
    End Function
    ''' <summary>
    ''' e.Index is below zero when there is no item to draw. Each item shows its SettingNo on the
    ''' left, a gray divider, then the Display text.
    ''' </summary>
    Private Sub ComboPrinter_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboPrinter.DrawItem
        If e.Index < 0 Then Exit Sub
        Dim cbx As ComboBox
        cbx = CType(sender, ComboBox)
        Dim cbdt As DataTable = cbx.DataSource
        Dim pen As New Pen(Color.Gray)
        Dim brush As New SolidBrush(e.ForeColor)
        Dim bounds As Rectangle = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)

        'Brushを決定する
        If (e.State And DrawItemState.Selected) <> 0 Then
            '選択されている時
            e.Graphics.FillRectangle(SystemBrushes.Highlight, bounds)
        Else
            '選択されていない時
            e.Graphics.FillRectangle(SystemBrushes.Window, bounds)
        End If
        e.Graphics.DrawString(Convert.ToString(cbdt.Rows(e.Index)("SettingNo")), e.Font, brush, e.Bounds.X, e.Bounds.Y)
        ' 項目文字列
        Dim g As Graphics = cbx.CreateGraphics()
        Dim size As SizeF = g.MeasureString("999", cbx.Font)
        g.Dispose()
        Dim iBorder As Single = size.Width
        e.Graphics.DrawLine(pen, iBorder, e.Bounds.Top, iBorder, e.Bounds.Bottom)
        e.Graphics.DrawString(Convert.ToString(cbdt.Rows(e.Index)("Display")), e.Font, brush, iBorder, e.Bounds.Y)
        pen.Dispose()
        brush.Dispose()
    End Sub

    Private Sub ComboPrinter_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPrinter.Leave
        'マウスがコンボボックスから外れた
        SMouseCombobox = False
    End Sub

    ''' <summary>
    ''' SMouseCombobox becomes True on MouseHover, which fires after the pointer rests over the
    ''' combo, and is cleared on both Leave and MouseLeave.
    ''' </summary>
    Private Sub ComboPrinter_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPrinter.MouseHover
        'マウスがコンボボックスに入った
        SMouseCombobox = True
    End Sub

    Private Sub ComboPrinter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPrinter.MouseLeave
        'マウスがコンボボックスから外れた
        SMouseCombobox = False
    End Sub
End Class
