' Event handlers for a card-style data-entry form: text boxes, a grid with numbered rows, the
' shared function menu, border rectangles drawn behind card fields, a label that opens a memo
' image, and the form's first display. The handlers share form-level flags. SBolMove suppresses
' validation work, SBolTextBoxChange marks an edited text box, SBolPaintCheck lets the border
' rectangles be built only once, and SStrControlName remembers the last grid column entered. A
' control's Tag is an index into PD_CARD_CONTROL, whose entries supply postal linkage, IME mode,
' input-support code, reference dialog geometry and border settings. After a text box or grid cell
' validates, PF_CALCUCHECK decides whether PF_FORM_CALCUl recalculates the form.
Option Strict Off
Option Explicit On


Imports System.Windows.Forms.DataGridView
Imports Microsoft.VisualBasic.PowerPacks

Partial Friend Class FRCard
    Inherits System.Windows.Forms.Form

    '########################################################################################################
    ' テキストボックスイベント
    '########################################################################################################

    ''' <summary>
    ''' バリデーションイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs)

        ' When SBolMove is set, validation is skipped entirely, including the recalculation at the
        ' end.
        If SBolMove = True Then
            Exit Sub
        End If

        If TypeOf sender Is CS_MaxByteTextBox = False Then
            Exit Sub
        End If

        If PD_DATATABLE_WORK Is Nothing = True Then
            Exit Sub
        End If

        ' The sender's Tag is taken as the index into PD_CARD_CONTROL for this text box.
        Dim IntCC As Integer = CType(CType(sender, CS_MaxByteTextBox).Tag, Integer)
        Dim Index As Integer
        ' Postal lookup and barcode work run only when SBolTextBoxChange says the text was edited;
        ' the recalculation check below runs on every validation.
        If SBolTextBoxChange = True Then
            '変更があった
            If PD_CARD_CONTROL(IntCC).sYUBINSET <> "" Then
                ' SBolSupportIn stays True while the postal fill runs and is reset together with
                ' SBolTextBoxChange further down.
                SBolSupportIn = True
                ' sYUBINSET holds one leading character, then a three-digit field number at
                ' positions 1 to 3, then optional three-digit groups from position 4. For example,
                ' a 10-character value whose digits are 012034035 gives Index 12 and extra fields
                ' 34 and 35.
                Index = Integer.Parse(PD_CARD_CONTROL(IntCC).sYUBINSET.Substring(1, 3))
                '郵便番号～セット
                For Each _tb As Control In Me.Controls
                    If TypeOf _tb Is CS_MaxByteTextBox = False Then
                        Continue For
                    End If
                    If _tb.Name <> "textField" & Index Then
                        Continue For
                    End If
                    Dim _Obj() As CS_MaxByteTextBox = Nothing
                    If 4 < PD_CARD_CONTROL(IntCC).sYUBINSET.Length Then
                        ' Last slot index of the extra groups: with length 10, (10 - 4) / 3 - 1 =
                        ' 1, so _Obj gets slots 0 and 1. With length 4 or less, _Obj stays
                        ' Nothing.
                        IEnd_i = CInt((PD_CARD_CONTROL(IntCC).sYUBINSET.Length - 4) / 3 - 1)
                        ReDim _Obj(IEnd_i)
                        For I = 0 To IEnd_i
                            Dim SubIndex As Integer = CInt(PD_CARD_CONTROL(IntCC).sYUBINSET.Substring(4 + I * 3, 3))
                            ' A group of 000 leaves its slot as Nothing, so PF_POSTALSUPPOT can
                            ' receive an array with empty entries.
                            If SubIndex = 0 Then
                                Continue For
                            End If
                            For Each _tbObj As Control In Me.Controls
                                If TypeOf _tbObj Is CS_MaxByteTextBox = False Then
                                    Continue For
                                End If
                                If _tbObj.Name <> "textField" & SubIndex Then
                                    Continue For
                                End If
                                ' When no control carries the name, the slot stays Nothing.
                                _Obj(I) = CType(_tbObj, CS_MaxByteTextBox)
                                Exit For
                            Next
                        Next
                    End If

                    ' A True result from PF_POSTALSUPPOT ends the scan; on False the outer loop
                    ' keeps looking for another control with the same name.
                    If PF_POSTALSUPPOT(CType(sender, CS_MaxByteTextBox), CType(_tb, CS_MaxByteTextBox), PD_CARD_CONTROL(IntCC).sYUBINSET, _Obj) Then
                        Exit For
                    End If
                Next
            End If
            '郵便バーコードセット
            If 0 < PD_DATATABLE_POSTBAR.Rows.Count Then
                ' The field's data number is padded to three digits, for example 7 becomes "007",
                ' and is searched as a substring of each GetID value.
                Dim DATANO As String = PD_CARD_CONTROL(IntCC).sDATANO.ToString("000")
                IEnd_i = PD_DATATABLE_POSTBAR.Rows.Count - 1
                For I = 0 To IEnd_i
                    Dim Data As String = PD_DATATABLE_POSTBAR.Rows(I)("GetID").ToString
                    ' In VB, comparing a string with Nothing using = is also true for an empty
                    ' string, so rows with a blank GetID are skipped.
                    If Nothing = Data Then
                        Continue For
                    End If
                    'データがあるか？
                    If -1 < Data.IndexOf(DATANO) Then
                        '郵便番号欄なので郵便バーコード生成メソッドへ
                        PF_POSTALBARSET(Me, PD_DATATABLE_POSTBAR.Rows(I)("SetID").ToString, Data)
                        ' Only the first POSTBAR row whose GetID contains the padded number drives
                        ' PF_POSTALBARSET, which receives that row's SetID and the GetID text.
                        Exit For
                    End If
                Next
            End If
            ' Once cleared, the next validation without an edit skips the postal and barcode
            ' steps.
            SBolTextBoxChange = False
            SBolSupportIn = False
        End If

        ' Recalculation is decided by the card index on every validation, edited or not.
        If PF_CALCUCHECK(IntCC) Then
            PF_FORM_CALCUl(Me)
        End If

    End Sub

    '########################################################################################################
    ' グリッドビューのイベント
    '########################################################################################################

    ''' <summary>
    ''' セル描画イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)

        ' Only row-header cells (ColumnIndex -1) of data rows are custom-painted; other cells keep
        ' default painting.
        If -1 < e.ColumnIndex Then
            'ColumnIndexが0以上の場合は、行ヘッダーではない
            Exit Sub
        End If
        ' Row -1 is the column header, so the top-left corner cell is also left to the default
        ' painter.
        If -1 = e.RowIndex Then
            '行インデックスが-1の場合は列ヘッダー
            Exit Sub
        End If

        'セルを描画する
        e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

        '行番号を描画する範囲を決定する
        Dim indexRect As Rectangle = e.CellBounds
        ' Shrinks the area by 2 pixels on each side; a 40x22 header cell yields a 36x18 text area.
        ' The drawn number is RowIndex + 1, so the first row shows 1.
        indexRect.Inflate(-2, -2)
        '行番号を描画する
        TextRenderer.DrawText(e.Graphics,
            (e.RowIndex + 1).ToString(),
            e.CellStyle.Font,
            indexRect,
            e.CellStyle.ForeColor,
            TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

        ' Handled stops the grid from painting the header again over the number; the default
        ' background was already drawn by e.Paint.
        e.Handled = True

    End Sub

    ''' <summary>
    ''' セルがフォーカスを得るイベント（IME制御）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

        ' Ignores senders that are not grids.
        If TypeOf sender Is DataGridView = False Then Exit Sub
        Dim DataView As DataGridView = CType(sender, DataGridView)

        ' Moving within the same column, such as down one row, returns here, so IME mode and the
        ' reference dialog are handled only when the column name changes.
        If SStrControlName = DataView.Columns.Item(DataView.CurrentCell.ColumnIndex).Name Then
            'フォーカスセットされたコントロールが直前のコントロールと同じなら制御せず
            Exit Sub
        End If
        ' Recorded before the visibility check, so a column that is not displayed still counts as
        ' the last one entered.
        SStrControlName = DataView.Columns.Item(DataView.CurrentCell.ColumnIndex).Name

        ' Displayed is False for a column that is hidden or scrolled out of view.
        If DataView.Columns.Item(DataView.CurrentCell.ColumnIndex).Displayed = False Then
            '非表示なら制御なし
            Exit Sub
        End If

        ' SBolGridLast marks the bottom-right cell; with 3 rows and 5 columns, only row 2, column
        ' 4 sets it True.
        If DataView.CurrentCell.RowIndex = DataView.Rows.Count - 1 _
                AndAlso DataView.CurrentCell.ColumnIndex = DataView.Columns.Count - 1 Then
            '自動入力をFalseにする
            SBolGridLast = True
        Else
            SBolGridLast = False
        End If


        'IMEモードのセット
        Dim IntTag As Integer = Integer.Parse(DataView.Columns.Item(DataView.CurrentCell.ColumnIndex).Tag.ToString)
        ' The column Tag must parse as an integer card index; that entry's IME mode is applied to
        ' the whole grid while this column is current.
        DataView.ImeMode = PD_CARD_CONTROL(IntTag).sIntIMEMODE

        ' If the grid cannot take focus, no reference dialog is opened.
        If DataView.Focus() = False Then Exit Sub
        ' sReferenceOpen blocks a second reference dialog; it is set True before the dialog opens
        ' and this method does not clear it.
        If PD_SYORI.sReferenceOpen = True Then
            Exit Sub
        End If
        ' Without an input-support string there is nothing to open.
        If PD_CARD_CONTROL(IntTag).sINPUTSUPPORT Is Nothing = True Then
            Exit Sub
        End If
        Try

            ' The first character of sINPUTSUPPORT selects the support kind; only 2 to 5 open the
            ' reference dialog. An exception here or below, such as from an empty string, ends in
            ' the empty Catch.
            Select Case PD_CARD_CONTROL(IntTag).sINPUTSUPPORT.Substring(0, 1)
                Case "2", "3", "4", "5"
                    ' The current cell's text becomes the dialog's initial search text, and the
                    ' row index lets the dialog address the same row.
                    Dim drv_ As String = DataView.Rows.Item(DataView.CurrentCell.RowIndex).Cells(DataView.CurrentCell.ColumnIndex).Value.ToString
                    Dim RowIndex_ As Integer = DataView.CurrentCell.RowIndex
                    PD_SYORI.sReferenceOpen = True

                    ' Inside this initializer, .ImeMode and .Width read the new dialog's own
                    ' properties. Position, size and font come from the card entry, converted with
                    ' Convert.ToInt32.
                    FrmR = New DrReference With {
                        .CustomSansyo = PD_CARD_CONTROL(IntTag).sINPUTSUPPORT,
                        .CustomSearch = drv_,
                        .CustomRowIndex = RowIndex_,
                        .CustomOwnerForm = Me,
                        .CustomCardCheck = True,
                        .Owner = Me,
                        .CsImeMode = .ImeMode,
                        .CsCtlWidth = .Width,
                        .CustomLeft = Convert.ToInt32(PD_CARD_CONTROL(IntTag).sREFERENCELEFT),
                        .CustomTop = Convert.ToInt32(PD_CARD_CONTROL(IntTag).sREFERENCETOP),
                        .CustomWidth = Convert.ToInt32(PD_CARD_CONTROL(IntTag).sREFERENCEWIDTH),
                        .CustomHeight = Convert.ToInt32(PD_CARD_CONTROL(IntTag).sREFERENCEHEIGHT),
                        .CustomFont = PD_CARD_CONTROL(IntTag).sREFERENCEFONT
                        }

                    ' On OK a Tab keystroke is queued so focus moves on to the next cell.
                    If FrmR.ShowDialog = Windows.Forms.DialogResult.OK Then
                        SendKeys.Send("{TAB}")
                    End If
                    ' Disposed after ShowDialog returns, whatever the result.
                    FrmR.Dispose()
            End Select
        Catch ex As Exception
        End Try

        DataView = Nothing

    End Sub

    ''' <summary>
    ''' データエラー時イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)

        ' The sender is cast directly, with no type check, unlike CellEnter.
        Dim DataView As DataGridView =
            CType(sender, DataGridView)
        ' Only combo-box columns are handled; data errors in other columns are left to the grid.
        If TypeOf DataView.Columns.Item(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            'コンボボックス列である
            Dim ComboBoxColumn As DataGridViewComboBoxColumn =
                CType(DataView.Columns.Item(e.ColumnIndex), DataGridViewComboBoxColumn)

            ' A cell value missing from the combo list raises this error; the value is appended to
            ' the column's Items and written back so it displays as a valid choice.
            Dim str As String = CStr(DataView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
            ComboBoxColumn.Items.Add(str)

            DataView.Item(e.ColumnIndex, e.RowIndex).Value = str

        End If

    End Sub

    ''' <summary>
    ''' 編集コントロールが表示された時のイベント（IME制御）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)

        ' Editing controls are reused by the grid across cells, so the handler is always removed
        ' first and re-added only where needed, which prevents handlers from stacking.
        Dim DataView As DataGridView = CType(sender, DataGridView)

        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim tbControl = CType(e.Control, DataGridViewTextBoxEditingControl)

            'PreviewKeyDownイベントハンドラを削除
            RemoveHandler tbControl.PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown
            ' Up is intercepted only while editing row 0 at column SIntGridFirstCol; in every
            ' other cell, Up keeps its normal grid behaviour.
            If DataView.CurrentCell.RowIndex = 0 AndAlso
                DataView.CurrentCell.ColumnIndex = SIntGridFirstCol Then
                AddHandler tbControl.PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown
            End If

        ElseIf TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            Dim CbControl = CType(e.Control, DataGridViewComboBoxEditingControl)
            ' DropDown style lets the user type text that is not in the list; CellValidating then
            ' adds that text to Items.
            CbControl.DropDownStyle = ComboBoxStyle.DropDown
            'PreviewKeyDownイベントハンドラを削除
            RemoveHandler CbControl.PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown
            If DataView.CurrentCell.RowIndex = 0 AndAlso
                DataView.CurrentCell.ColumnIndex = SIntGridFirstCol Then

                AddHandler CbControl.PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown
            End If


        End If

    End Sub

    ''' <summary>
    ''' GridViewでキーが押されたイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GRIDVIEW_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)

        'PreviewKeyDownイベントハンドラを削除してから処理しないと
        '無限ループに陥るので注意
        '一度削除したイベントハンドラは、ここの処理が終わった後（EditingControlShowingが再
        '度発生した時）に復活する

        'e.IsInputKeyをTrueにしないと上下キーが認識されない
        'PreviewKeyDownは複数回数発生するので全てをTrueにする

        Select Case e.KeyCode
            Case Keys.Up
                ' Without IsInputKey the Up key would not reach the editing control;
                ' PreviewKeyDown can fire several times for one press.
                e.IsInputKey = True
                ' Removed before sending keys so repeated PreviewKeyDown raises do not queue more
                ' Shift+Tab presses; EditingControlShowing adds it back for the next edit.
                RemoveHandler CType(sender, Control).PreviewKeyDown, AddressOf GRIDVIEW_PreviewKeyDown

                ' Shift+Tab moves focus backwards out of the first cell.
                SendKeys.Send("+{TAB}")
            ' Other keys pass through untouched.
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' セルデータのエンドイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs)

        ' Skipped while SBolMove is set, as in the other validation handlers.
        If SBolMove = True Then
            Exit Sub
        End If

        Dim DataView As DataGridView =
            CType(sender, DataGridView)

        If TypeOf DataView.Columns.Item(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            Dim ComboBoxColumn As DataGridViewComboBoxColumn =
                CType(DataView.Columns.Item(e.ColumnIndex), DataGridViewComboBoxColumn)

            ' FormattedValue is the text the user typed; if it is not already listed it is
            ' appended, so the combo accepts free text.
            If Not ComboBoxColumn.Items.Contains(e.FormattedValue) Then
                ComboBoxColumn.Items.Add(e.FormattedValue)
            End If

            ' Writes the typed value into the cell so it is stored, not just displayed.
            DataView.Item(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue

        End If

    End Sub

    ''' <summary>
    ''' セルデータ変更イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridView_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

        If SBolMove = True Then
            Exit Sub
        End If

        Dim DataView As DataGridView = CType(sender, DataGridView)

        ' The column Tag is the card index; with Option Strict Off the Object converts implicitly.
        Dim IntCC As Integer = DataView.Columns(e.ColumnIndex).Tag

        ' IntCC is reused to hold the field's data number, so the grid path checks recalculation
        ' by sDATANO.
        IntCC = PD_CARD_CONTROL(IntCC).sDATANO

        If PF_CALCUCHECK(IntCC) Then
            ' Passes the row index so the recalculation can work on the edited row.
            PF_FORM_CALCUl(Me, e.RowIndex)
        End If

        DataView = Nothing
    End Sub

    '########################################################################################################
    ' メニュー制御
    '########################################################################################################

    ''' <summary>
    ''' カードメニュー制御
    ''' </summary>
    ''' <param name="strSyori">選択されたコマンド</param>
    ''' <remarks></remarks>
    Private Sub SGetMenuStrip(ByVal strSyori As String)

        ' Rebuilds the shared FMMain.FncMenu for this form and command from the message XML; the
        ' steps below remove items by key.
        BasForm.PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, strSyori, FMMain.FncMenu, True)
        With FMMain.FncMenu
            ' The Lines item is removed when the line-check setting is off or when card entry 999
            ' has type PYOS.
            If PD_SYSTEM_SETTING.sLinesCheck = False Then
                If .Items.ContainsKey("Lines") = True Then
                    .Items.RemoveByKey("Lines")
                End If
            End If
            If PD_CARD_CONTROL(999).sTYPE = USERTYPE.PYOS Then
                If .Items.ContainsKey("Lines") Then
                    .Items.RemoveByKey("Lines")
                End If
            End If

            '2014/04/30　システムコンバータ－　part1　STA
            If PD_SYSTEM_SETTING.sOriginalForm = True Then
                ' For a form built from the model, the whole Other menu is dropped; otherwise only
                ' its FormChange sub-item is removed.
                If .Items.ContainsKey("Other") = True Then
                    .Items.RemoveByKey("Other")
                End If
            Else
                If .Items.ContainsKey("Other") = True Then
                    If CType(.Items("Other"), ToolStripMenuItem).DropDownItems.ContainsKey("FormChange") = True Then
                        CType(.Items("Other"), ToolStripMenuItem).DropDownItems.RemoveByKey("FormChange")
                    End If
                End If
            End If
            ' With Syskbn 2, Other is removed whatever happened above.
            If PD_SYSTEM_SETTING.sSyskbn = 2 Then
                If .Items.ContainsKey("Other") = True Then
                    .Items.RemoveByKey("Other")
                End If
            End If
            '2014/04/30　システムコンバータ－　part1　end

            Dim xx As ToolStripMenuItem
            ' Every top-level item and each of its drop-down items is wired to FncMenu_Click; each
            ' top-level item is converted to ToolStripMenuItem by the loop variable's type.
            Dim xy As ToolStripDropDownItem
            For Each xx In .Items
                AddHandler xx.Click, AddressOf FncMenu_Click
                For Each xy In xx.DropDownItems
                    AddHandler xy.Click, AddressOf FncMenu_Click
                Next
            Next
        End With

        ' For SearchControl, pruning and wiring are done but the Grid item's enabled state is left
        ' as built.
        If "SearchControl" = strSyori Then
            'コントロール選択
            Exit Sub
        End If


        With FMMain.FncMenu

            ' Grid is disabled with no data table. Under menu code MS0101 it needs at least 2
            ' rows: 1 row disables it and 2 enable it. Any other code enables it.
            If .Items.ContainsKey("Grid") = True Then
                If PD_DATATABLE_DATA Is Nothing Then
                    .Items.Item("Grid").Enabled = False
                Else
                    If PD_SYORI.sMenuRet = "MS0101" Then
                        If PD_DATATABLE_DATA.Rows.Count < 2 Then
                            .Items.Item("Grid").Enabled = False
                        Else
                            .Items.Item("Grid").Enabled = True
                        End If
                    Else
                        .Items.Item("Grid").Enabled = True
                    End If
                End If
            End If

            ' Puts the menu strip behind the form's other controls.
            .SendToBack()

        End With

    End Sub

    '########################################################################################################
    ' 汎用コントロール　境界線描画（サイン枠、捨印枠）
    '########################################################################################################

    ''' <summary>
    ''' カードコントロール境界線描画
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SControlBorder()
        'モデルから作成したフォームのみ線を上書き

        '2014/04/30　システムコンバータ－　part1　STA
        If PD_SYSTEM_SETTING.sOriginalForm = False Then
            ' Frames are drawn only for forms created from the model.
            Exit Sub
        End If
        '2014/04/30　システムコンバータ－　part1　end

        If IsNothing(PD_CARD_CONTROL) = True Then
            Exit Sub
        End If

        ' SBolPaintCheck is shared with FRCard_Paint; whichever runs first builds the rectangles
        ' and the other returns, so they are added once.
        If SBolPaintCheck = True Then
            Exit Sub
        End If

        ' A single ShapeContainer added to the form holds all rectangles.
        Dim ShapeCtn As New ShapeContainer()
        Dim RectShape As RectangleShape
        With Me

            .Controls.Add(ShapeCtn)
            ' Entries 0 to 998 are scanned; entry 999 is not framed.
            For I = 0 To 998
                With PD_CARD_CONTROL(I)

                    ' Under menu code MS0401, the entry with data number 501 gets no frame.
                    If PD_SYORI.sMenuRet = "MS0401" AndAlso PD_CARD_CONTROL(I).sDATANO = 501 Then
                        Continue For
                    End If

                    If .sUSE = True Then
                        ' A border colour equal to SystemColors.Control means the entry has no
                        ' frame.
                        If .sBORDERCOLOR <> SystemColors.Control Then
                            RectShape = New RectangleShape
                            RectShape.BorderWidth = Convert.ToInt32(.sBORDERWIDTH)
                            RectShape.BackStyle = BackStyle.Opaque
                            RectShape.Location = New Point(Convert.ToInt32(.sCTLLEFT), Convert.ToInt32(.sCTLTOP))
                            RectShape.Size = New Size(Convert.ToInt32(.sCTLWIDTH), Convert.ToInt32(.sCTLHEIGHT))
                            ' Disabled so the rectangle does not respond to the mouse.
                            RectShape.Enabled = False
                            RectShape.BorderColor = .sBORDERCOLOR
                            Select Case PD_CARD_CONTROL(I).sDATANO
                                ' Data numbers 0 and 501, which FRCard_Shown maps to textD_No and
                                ' textW_No, get a ControlLight background; others use the entry's
                                ' back colour.
                                Case 0, 501
                                    RectShape.BackColor = SystemColors.ControlLight
                                Case Else
                                    RectShape.BackColor = .sBACKCOLOR
                            End Select
                            ShapeCtn.Shapes.Add(RectShape)
                            ' Raises the shape within its container so later shapes sit above
                            ' earlier ones.
                            RectShape.BringToFront()
                        End If
                    End If

                End With
            Next

            ' Set after the loop, so FRCard_Paint will not add a second set.
            SBolPaintCheck = True

        End With

    End Sub

    '########################################################################################################
    ' ラベルのイベント
    '########################################################################################################

    ''' <summary>
    ''' メモ画像
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Label_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)

        Dim DrvLbl As Label = CType(sender, Label)

        ' The Tag must be non-empty and at least 4 characters long. Its first character is dropped
        ' and the rest is parsed as the field number, so a tag whose last three characters are 012
        ' gives 12.
        If DrvLbl.Tag Is Nothing = True Then
            Exit Sub
        End If

        If Nothing = DrvLbl.Tag.ToString Then
            Exit Sub
        End If

        If DrvLbl.Tag.ToString.Length < 4 Then
            Exit Sub
        End If

        Dim Index As Integer = Integer.Parse(DrvLbl.Tag.ToString.Substring(1))

        Dim CheckFlg As Boolean
        ' Continues only if a MASKBAS row with this F_No has the memo-image F_Type. Index.ToString
        ' drops leading zeros, so 12 is compared with the text "12".
        IEnd_i = PD_DATATABLE_MASKBAS.Rows.Count - 1
        For I = 0 To IEnd_i
            If Index.ToString <> PD_DATATABLE_MASKBAS.Rows(I)("F_No").ToString Then
                Continue For
            End If
            If "メモ画像" = PD_DATATABLE_MASKBAS.Rows(I)("F_Type").ToString Then
                'OK
                CheckFlg = True
                Exit For
            End If
        Next
        If CheckFlg = False Then
            Exit Sub
        End If

        ' The paired combo is looked up by the name "comboField" plus the field number.
        Dim Drv As ComboBox = CType(Me.Controls("comboField" & Index), ComboBox)

        ' An empty combo text ends here.
        If Nothing = Drv.Text Then
            Exit Sub
        End If

        Dim strfilename As String
        ' Takes the first five characters, padding short text with spaces; text starting with
        ' "00042" yields "00042".
        Dim strFileNo As String = Drv.Text.PadRight(5).Substring(0, 5)

        If IsNumeric(strFileNo) = False Then
            Exit Sub
        End If

        ' The code is converted to an integer before querying, so "00042" looks up MEM_NO '42'.
        Dim dataRows() As DataRow =
            PD_DATATABLE_MEMO.Select("MEM_NO='" & CType(strFileNo, Integer) & "'")

        If 0 = dataRows.Length Then dataRows = Nothing : Exit Sub

        strfilename = dataRows(0).Item("MEM_FILE").ToString

        ' A memo row without a file name shows a message from the run-message XML.
        If "" = strfilename Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("MemImageSettingNothing"))
            Exit Sub
        End If

        ' A file name pointing to a missing file shows a different message.
        If PF_FILEEXISTS(strfilename) = False Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("MemImageFileNothing"))
            Exit Sub
        End If
        Drv = Nothing
        DrvLbl = Nothing
        ' The image viewer opens modally and is disposed after it closes.
        Dim DrMi As New dRMemoImage With {
            .csFileName = strfilename
            }
        DrMi.ShowDialog()
        DrMi.Dispose()

    End Sub

    '########################################################################################################
    ' フォームが表示された時のイベント（IME制御）
    '########################################################################################################

    ''' <summary>
    ''' フォーム表示時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FRCard_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Controls are matched by exact type name, so only CS_MaxByteTextBox itself, not
        ' subclasses, gets TextBox_Enter; names starting with "check" are skipped.
        For Each ctrl As Control In Me.Controls
            If ctrl.GetType().Name = "CS_MaxByteTextBox" Then
                Dim DrTx As TextBox = CType(ctrl, TextBox)
                If Strings.Left(DrTx.Name, 5) = "check" Then
                    Continue For
                End If
                AddHandler DrTx.Enter, AddressOf TextBox_Enter

                ' The box already focused at show time has entered before the handler was
                ' attached, so its ID is set here and TextBox_Enter is called directly.
                If ctrl.Focused = True Then
                    Select Case ctrl.Name
                        Case "textD_No"
                            SIntActiveControlID = 0
                        Case "textW_No"
                            SIntActiveControlID = 501

                        Case Else
                            ' The Tag is assigned to the integer ID through Option Strict Off
                            ' conversion.
                            SIntActiveControlID = DrTx.Tag
                    End Select
                    TextBox_Enter(ctrl, e)
                End If
                DrTx = Nothing
            End If
        Next

        ' Any failure below, such as a missing textD_No or non-numeric text, ends the method
        ' silently.
        Try
            ' A "0" in textD_No means new data: the background colour comes from the NewData
            ' MenuColor setting as an ARGB integer, and the status bar shows DATANO_COUNT.
            If "0" = CType(Me.Controls("textD_No"), TextBox).Text Then

                Me.BackColor = System.Drawing.Color.FromArgb(Integer.Parse(PF_GETXMLSTRING(PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MenuColor", "NewData")))
                PS_SETSTATUS(0, "マスタ登録時のＤＡＮｏ: " & PD_DATATABLE_SYSTEM.Rows(0).Item("DATANO_COUNT").ToString)
            Else
                Me.BackColor = System.Drawing.SystemColors.Control
                PS_SETSTATUS(0, "")
            End If

            ' For an existing record, focus goes to the field whose data number equals
            ' sFocusField; a setting of 0 leaves focus as is.
            If Integer.Parse(CType(Me.Controls("textD_No"), TextBox).Text) <> 0 Then
                If PD_SYSTEM_SETTING.sFocusField = 0 Then Exit Sub
                Dim FoucsObj As Boolean
                'フォーカスセットコードをセット
                For Each ctrl As Control In Me.Controls
                    If "textD_No" = ctrl.Name Then Continue For
                    If TypeOf ctrl Is TextBox Then
                        Dim TB As TextBox = CType(ctrl, TextBox)
                        ' Text box and combo tags index PD_CARD_CONTROL; grids match no branch and
                        ' are passed over.
                        If PD_SYSTEM_SETTING.sFocusField = PD_CARD_CONTROL(CInt(TB.Tag)).sDATANO Then
                            ctrl.Focus()
                            FoucsObj = True
                            Exit For
                        End If
                        TB = Nothing
                    ElseIf TypeOf ctrl Is ComboBox Then
                        Dim CB As ComboBox = CType(ctrl, ComboBox)
                        If PD_SYSTEM_SETTING.sFocusField = PD_CARD_CONTROL(CInt(CB.Tag)).sDATANO Then
                            ctrl.Focus()
                            FoucsObj = True
                            Exit For
                        End If
                        CB = Nothing
                    ElseIf TypeOf ctrl Is CS_DATAGRIDVIEW Then

                    End If
                Next

                ' If no field matched, the control with the smallest TabIndex below 1000,
                ' excluding textD_No and labels, is recorded as active; focus itself is not moved.
                If FoucsObj = False Then
                    Dim Index As Integer = 1000
                    For Each ctrl As Control In Me.Controls
                        If "textD_No" = ctrl.Name Then Continue For
                        If ctrl.Name.Contains("label") = True Then Continue For
                        If Index > ctrl.TabIndex Then
                            Index = ctrl.TabIndex
                            ' The control's Tag must parse as an integer, or the Catch ends the
                            ' method.
                            SIntActiveControlID = Integer.Parse(ctrl.Tag.ToString)
                        End If
                    Next
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    '########################################################################################################
    ' フォームペイントを行ったときのイベント
    '########################################################################################################

    ''' <summary>
    ''' フォームペイント実行時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FRCard_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint

        '2014/04/30　システムコンバータ－　part1　STA
        If PD_SYSTEM_SETTING.sOriginalForm = False Then
            ' Same preconditions as SControlBorder; both share SBolPaintCheck.
            Exit Sub
        End If
        '2014/04/30　システムコンバータ－　part1　end

        If IsNothing(PD_CARD_CONTROL) = True Then
            Exit Sub
        End If

        If SBolPaintCheck = True Then
            Exit Sub
        End If

        Dim ShapeCtn As New ShapeContainer()
        Dim RectShape As RectangleShape
        With Me

            .Controls.Add(ShapeCtn)
            For I = 0 To 998
                ' With Syskbn 3, only data numbers 0 and 501 and fields accepted by PF_SIMPLEFIELD
                ' get frames.
                If PD_SYSTEM_SETTING.sSyskbn = 3 Then
                    If PD_CARD_CONTROL(I).sDATANO <> 0 AndAlso 501 <> PD_CARD_CONTROL(I).sDATANO AndAlso PF_SIMPLEFIELD(PD_CARD_CONTROL(I).sDATANO) = False Then
                        Continue For
                    End If
                End If

                With PD_CARD_CONTROL(I)
                    ' Under menu code MS0401, the entry with data number 501 is not framed.
                    If PD_SYORI.sMenuRet = "MS0401" AndAlso PD_CARD_CONTROL(I).sDATANO = 501 Then
                        Continue For
                    End If

                    If .sUSE = True Then


                        ' A border colour equal to SystemColors.Control means no frame for this
                        ' entry.
                        If .sBORDERCOLOR <> SystemColors.Control Then
                            RectShape = New RectangleShape
                            RectShape.BorderColor = .sBORDERCOLOR
                            RectShape.BorderWidth = Convert.ToInt32(.sBORDERWIDTH)
                            Select Case PD_CARD_CONTROL(I).sDATANO
                                Case 0, 501
                                    RectShape.BackColor = SystemColors.ControlLight
                                Case Else
                                    RectShape.BackColor = .sBACKCOLOR
                            End Select
                            RectShape.BackStyle = BackStyle.Opaque
                            RectShape.Location = New Point(Convert.ToInt32(.sCTLLEFT), Convert.ToInt32(.sCTLTOP))
                            RectShape.Size = New Size(Convert.ToInt32(.sCTLWIDTH), Convert.ToInt32(.sCTLHEIGHT))
                            RectShape.Enabled = False
                            ShapeCtn.Shapes.Add(RectShape)
                            RectShape.BringToFront()
                        End If

                    End If

                End With
            Next

            ' Later Paint events return early, so each repaint does not add more shapes.
            SBolPaintCheck = True

        End With

    End Sub

    Private Sub TextBox_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)


        Dim Drv As CS_MaxByteTextBox = CType(sender, CS_MaxByteTextBox)
        ' A click selects the text from its start; a length of 255 covers content up to that many
        ' characters.
        Drv.SelectionStart = 0
        Drv.SelectionLength = 255
        Drv = Nothing
    End Sub

End Class
