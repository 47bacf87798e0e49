' Shows a lookup dialog that lists rows of a supplied DataTable, jumps to the first row matching
' typed search text, and copies the chosen row's values back into the form that opened it. The
' setup string CustomSansyo drives everything: its first digit selects a mode, and letter-tagged
' digit runs give column widths ("W"), target field numbers ("I"), an X offset ("P") and a column
' count (characters 4 to 6). Load parses that string and sizes the grid. Shown runs the first
' search and only then sets S_ACTIVECHECK, which enables the later handlers. Enter, double-click,
' Escape and the arrow keys call SRet to write values into the owner form, move the owner's
' current cell or control, and close; FormClosed then re-enables the owner and finishes any
' deferred focus move.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Math
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Imaging

Public Class DrReference

    '///////////////////////////////////////////////////////////////////////////
    'クラス定数
    '///////////////////////////////////////////////////////////////////////////
    Private Const S_DGV As String = "GrvReference"

    '////////////////////////////////////////////////////////////////////////////////////////////
    'プロパティ
    '////////////////////////////////////////////////////////////////////////////////////////////
    Public Property CustomSansyo() As String
    ''' <summary>
    ''' Initial search text. Load copies it into TextSearch, and Shown searches for it.
    ''' </summary>
    Public Property CustomSearch() As String = ""
    ''' <summary>
    ''' CustomTop and CustomLeft give the form's location. CustomFont is applied only when both are
    ''' non-zero; otherwise PD_FONT_REFERENCE is used.
    ''' </summary>
    Public Property CustomTop() As Integer = 0
    Public Property CustomLeft() As Integer = 0
    ''' <summary>
    ''' CustomWidth and CustomHeight replace the computed form size only when both are greater than
    ''' zero.
    ''' </summary>
    Public Property CustomWidth() As Integer = 0
    Public Property CustomHeight() As Integer = 0
    Public Property CustomFont() As System.Drawing.Font = Nothing
    ''' <summary>
    ''' Row of the owner's CN_CARDGRID that SRet writes to when the owner is "FRCard" and
    ''' CustomCardCheck is True.
    ''' </summary>
    Public Property CustomRowIndex() As Integer = -1
    ''' <summary>
    ''' Its Name ("FRCard", "FRLines", "FRSelectBox", "FRReserve") picks the branch in SRet,
    ''' KeyDown, double-click and FormClosed. Any other name gets no write-back.
    ''' </summary>
    Public Property CustomOwnerForm() As Windows.Forms.Form
    ''' <summary>
    ''' For an "FRCard" owner, False writes into textField/comboField controls and True writes into
    ''' a card grid row.
    ''' </summary>
    Public Property CustomCardCheck() As Boolean = False
    ''' <summary>
    ''' Desired IME mode for TextSearch. NoControl or Off also switches the form's own handle to
    ''' Hiragana during Load.
    ''' </summary>
    Public Property CsImeMode() As Windows.Forms.ImeMode = Windows.Forms.ImeMode.NoControl
    ''' <summary>
    ''' Width of the first grid column when CustomSansyo starts with "5".
    ''' </summary>
    Public Property CsCtlWidth() As Integer = 0
    Public Property CsKeyCode() As System.Windows.Forms.Keys
    ''' <summary>
    ''' Owner control that SelectNextControl starts from when focus returns to an "FRCard" owner.
    ''' </summary>
    Public Property CsTextBox() As Windows.Forms.TextBox
    ''' <summary>
    ''' Grid data source. SSearch filters and sorts on its first column, so that column is the
    ''' search key.
    ''' </summary>
    Public Property CsDataTable() As DataTable
    '----------------------------------------------------------------------------------------------------------------------------------
    ' ProcessDialogKey()メソッドのオーバーライド
    '----------------------------------------------------------------------------------------------------------------------------------
    ' 機能   : フォームのキー操作を制御する
    ' 返り値 : True  = キー入力を処理済み
    '          False = キー入力を未処理で基本クラスに渡す
    '----------------------------------------------------------------------------------------------------------------------------------
    <System.Security.Permissions.UIPermissionAttribute(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)> _
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean

        ' 通常のキー入力処理
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
            ' Enterでフォーカスを移動する（Shift押下時は逆方向）
            Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            Return True
        End If

        ' default
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Reads the number of grid columns to title and size, from the three characters at index 4–6.
    ''' Example: "4001003W…" gives "003", which is 3. A "5" mode, input shorter than 7 characters,
    ''' or non-numeric digits all give 200. The input needs at least one character, because
    ''' Substring(0, 1) throws on an empty string.
    ''' </summary>
    Private Function FClmGetT(ByVal StrIn As String) As Integer

        If "5" = StrIn.Substring(0, 1) Then
            Return 200
        End If
        Dim StrValue As String

        If StrIn.Length < 7 Then
            Return 200
        End If
        ' Only characters 4 to 6 are read. The width and input runs are found by letter elsewhere.
        StrValue = StrIn.Substring(4, 3)
        If Not IsNumeric(StrValue) Then
            Return 200
        End If

        Return CInt(StrValue)

    End Function

    '----------------------------------------------------------------------
    ' 関数　　名:　STRING FWidGet
    ' 機能　　　:　パラメータから幅を取得する
    ' 形式　　　:　STRING FWidGet(STRING)
    ' 戻り値　　:　幅文字列
    '----------------------------------------------------------------------
    Private Function FWidGet(ByVal StrIn As String) As String
        ' Returns the run of digits right after the first "W" or "w", stopping at the first
        ' non-digit. Example: "…W100080I002003" gives "100080". With no W the result is Nothing; a
        ' W followed by a non-digit gives an empty string.
        Dim I As Integer
        Dim StrData As String

        If -1 = StrIn.ToUpper.IndexOf("W") Then
            Return Nothing
        End If
        StrData = StrIn.Substring(StrIn.ToUpper.IndexOf("W") + 1)

        For I = 0 To StrData.Length - 1
            Select Case (StrData.Substring(I, 1))
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                Case Else
                    Exit For
            End Select
        Next
        Return StrData.Substring(0, I)
    End Function

    '----------------------------------------------------------------------
    ' 関数　　名:　STRING FInpGet
    ' 機能　　　:　パラメータから入力項目を取得する
    ' 形式　　　:　STRING FInpGet(STRING)
    ' 戻り値　　:　入力項目文字列
    '----------------------------------------------------------------------
    Private Function FInpGet(ByVal StrIn As String) As String
        Dim I As Integer
        Dim StrData As String

        If -1 = StrIn.ToUpper.IndexOf("I") Then
            Return Nothing
        End If
        StrData = StrIn.Substring(StrIn.ToUpper.IndexOf("I") + 1)
        For I = 0 To StrData.Length - 1
            Select Case (StrData.Substring(I, 1))
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                Case Else
                    Exit For
            End Select
        Next
        Return StrData.Substring(0, I)

    End Function

    '----------------------------------------------------------------------
    ' 関数　　名:　INTEGER FXpGet
    ' 機能　　　:　パラメータからフォームＸ座標の相対位置を取得する
    ' 形式　　　:　INTEGER FXpGet(STRING)
    ' 戻り値　　:　相対位置(ﾋﾟｸｾﾙ)
    '----------------------------------------------------------------------
    Private Function FXpGet(ByVal StrIn As String) As Integer
        ' Converts the digits after the first "P"/"p" to an X offset by multiplying by 10 and
        ' dividing by PD_PIXELSMM_X, with CInt rounding. No P gives 0. A P with no digits after it
        ' makes CInt("") throw.
        Dim I As Integer
        Dim StrData As String
        Dim MyXp As Integer


        If -1 = StrIn.ToUpper.IndexOf("P") Then
            Return 0
        End If
        StrData = StrIn.Substring(StrIn.ToUpper.IndexOf("P") + 1)

        For I = 0 To StrData.Length - 1
            Select Case (StrData.Substring(I, 1))
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                Case Else
                    Exit For
            End Select
        Next
        MyXp = CInt(CInt(StrData.Substring(0, I)) * 10 / PD_PIXELSMM_X)
        ' An offset past FMMain's client width is pulled back to 200 less than that width.
        If MyXp > FMMain.ClientSize.Width Then
            MyXp = FMMain.ClientSize.Width - 200
        End If
        Return MyXp
    End Function

    '----------------------------------------------------------------------
    '機能　　　:　選択された項目をセットする
    '----------------------------------------------------------------------
    Private Sub SRet()

        Dim StrSansyo As String
        Dim StrSAddress() As String
        Dim MyCol As Integer
        Dim StrRType As String
        Dim IntRLength As Integer
        Dim StrRText As String
        Dim Ret() As DataRow
        ' First digit of the setup string. Mode 5 uses only the first address.
        Dim IntKubun As Integer = CInt(CustomSansyo.Substring(0, 1))
        Dim CHK As Integer
        Dim MyGrid As DataGridView
        Dim RefRow As Integer
        Dim SelectRow As Integer
        Dim rng As CS_MaxByteTextBox
        Dim cmbCtl1 As ComboBox
        Dim CSCellWork As DataGridViewCell

        ' Source row: the reference grid's current cell row, as set by SSearch or by the user.
        RefRow = CType(Me.Controls(S_DGV), DataGridView).CurrentCell.RowIndex

        ' MyGrid and SelectRow are set only for these two owners, and they are used only in the
        ' matching write-back branches below.
        Select Case CustomOwnerForm.Name
            Case "FRLines"
                MyGrid = CType(CustomOwnerForm.Controls("LineGrid"), DataGridView)
                SelectRow = MyGrid.CurrentRow.Index
            Case "FRSelectBox"
                MyGrid = CType(CustomOwnerForm.Controls("dgvSelect"), DataGridView)
                SelectRow = MyGrid.CurrentRow.Index
        End Select

        StrSansyo = CustomSansyo

        ' Field addresses come from the "I" digits parsed in Load, not from the whole setup
        ' string.
        StrSansyo = S_INP

        ' Splits the digits into 3-character field numbers. Example: "002003" gives {"002","003"}.
        ' Any remainder beyond a multiple of 3 is dropped: 7 digits give 2 entries.
        ReDim StrSAddress(CInt(Math.Floor(StrSansyo.Length / 3) - 1))
        For I = 0 To StrSAddress.Length - 1
            StrSAddress(I) = StrSansyo.Substring(I * 3, 3)
        Next


        With CType(Me.Controls(S_DGV), DataGridView)
            CHK = 0
            For I = 0 To StrSAddress.Length - 1

                If I > 0 AndAlso 5 = IntKubun Then
                    Exit For
                End If

                ' "000" is a placeholder. It writes nothing, but it still takes up grid column I,
                ' so later addresses stay aligned with their columns.
                If StrSAddress(I) = "000" Then
                    Continue For
                End If

                MyCol = CInt(StrSAddress(I))

                Try

                    Ret = PD_DATATABLE_MASKALL.Select("F_No=" & MyCol.ToString)
                    If Ret.Length = 0 Then
                        Continue For
                    End If

                    StrRType = Ret(0)("F_Type").ToString
                    ' F_Leng is unboxed directly as Short, so the column must hold Int16 values;
                    ' any other type throws into the Catch for this field.
                    IntRLength = DirectCast(Ret(0)("F_Leng"), Short)

                    Select Case StrRType
                        Case "チェック"
                            ' For check (チェック) fields, the cell text is used only when the column
                            ' is Boolean; otherwise "False" is written.
                            If .Rows(RefRow).Cells(I).ValueType = System.Type.GetType("System.Boolean") Then
                                StrRText = .Rows(RefRow).Cells(I).Value.ToString
                            Else
                                StrRText = "False"
                            End If
                        Case "日付", "日時"
                            ' Dates that do not parse become Nothing, and later DBNull.
                            ' Non-numeric numbers become "0".
                            If IsDate(.Rows(RefRow).Cells(I).Value.ToString) Then
                                StrRText = .Rows(RefRow).Cells(I).FormattedValue.ToString
                            Else
                                StrRText = Nothing
                            End If
                        Case "数値"
                            If IsNumeric(.Rows(RefRow).Cells(I).Value.ToString) Then
                                StrRText = .Rows(RefRow).Cells(I).FormattedValue.ToString
                            Else
                                StrRText = "0"
                            End If
                        Case Else
                            If .Rows(RefRow).Cells(I).FormattedValue.ToString.Length = 0 Then
                                StrRText = ""
                            Else
                                ' Other types are cut to F_Leng characters. Example: F_Leng 5 with
                                ' "ABCDEFG" gives "ABCDE".
                                If IntRLength < .Rows(RefRow).Cells(I).FormattedValue.ToString.Length Then
                                    StrRText = .Rows(RefRow).Cells(I).FormattedValue.ToString.Substring(0, IntRLength)
                                Else
                                    StrRText = .Rows(RefRow).Cells(I).FormattedValue.ToString
                                End If
                            End If
                    End Select

                    Select Case CustomOwnerForm.Name

                        Case "FRCard"

                            If CustomCardCheck = False Then
                                ' Controls are looked up by the unpadded field number (for example
                                ' "textField2"). A text box wins over a combo box, and the text is
                                ' cut again by PF_STRINGMID2 to the text box's MaxByteLength.
                                If CustomOwnerForm.Controls.ContainsKey("textField" & MyCol.ToString) Then
                                    rng = CType(CustomOwnerForm.Controls("textField" & MyCol.ToString), CS_MaxByteTextBox)
                                    rng.Text = PF_STRINGMID2(StrRText, 1, rng.MaxByteLength)
                                    rng = Nothing

                                ElseIf CustomOwnerForm.Controls.ContainsKey("comboField" & MyCol.ToString) Then
                                    cmbCtl1 = CType(CustomOwnerForm.Controls("comboField" & MyCol.ToString), ComboBox)
                                    cmbCtl1.Text = PF_STRINGMID2(StrRText, 1, IntRLength)
                                    cmbCtl1 = Nothing
                                End If
                            Else
                                ' Grid cells are named "F" plus the 3-digit address (for example
                                ' "F002") in the row CustomRowIndex.
                                CSCellWork = CType(CustomOwnerForm.Controls(CN_CARDGRID), DataGridView).Rows(CustomRowIndex).Cells("F" & StrSAddress(I))

                                ' In VB, a String compared to Nothing with = treats Nothing as "",
                                ' so an empty text also writes DBNull.
                                If Nothing = StrRText Then
                                    CSCellWork.Value = DBNull.Value
                                Else
                                    Select Case StrRType
                                        Case "チェック"
                                            ' The text is converted back to the column's native
                                            ' type, so a FormattedValue that CDate or CDbl cannot
                                            ' read throws and shows the per-field message.
                                            CSCellWork.Value = CBool(StrRText)
                                        Case "日付", "日時"
                                            CSCellWork.Value = CDate(StrRText)
                                        Case "数値"
                                            CSCellWork.Value = CDbl(StrRText)
                                        Case Else
                                            CSCellWork.Value = StrRText
                                    End Select
                                End If
                                CSCellWork = Nothing
                            End If

                        Case "FRLines"

                            With MyGrid.Rows(SelectRow).Cells("F" & StrSAddress(I))
                                If Nothing = StrRText Then
                                    .Value = DBNull.Value
                                Else
                                    Select Case StrRType
                                        Case "チェック"
                                            .Value = CBool(StrRText)
                                        Case "日付", "日時"
                                            .Value = CDate(StrRText)
                                        Case "数値"
                                            .Value = CDbl(StrRText)
                                        Case Else
                                            .Value = StrRText
                                    End Select
                                End If
                            End With

                        Case "FRSelectBox" ' FRSelectBox個別処理

                            With MyGrid.Rows(SelectRow).Cells("F" & StrSAddress(I))

                                If Nothing = StrRText Then
                                    .Value = DBNull.Value

                                Else
                                    Select Case StrRType
                                        Case "チェック"
                                            .Value = CBool(StrRText)
                                        Case "日付", "日時"
                                            .Value = CDate(StrRText)
                                        Case "数値"
                                            .Value = CDbl(StrRText)
                                        Case Else
                                            .Value = StrRText
                                    End Select
                                End If
                            End With
                        Case Else
                    End Select

                Catch ex As Exception
                    ' Reports the failing 3-digit address and moves on to the next address, so
                    ' earlier writes are kept.
                    MsgBox("参照代入エラー/フィールド番号(" & StrSAddress(I) & ")" & vbCrLf & Err.Description, MsgBoxStyle.Information, PD_APPTITLE)
                End Try

            Next

            ' For the "4000" and "4001" modes, the current row's D_No is also copied into the
            ' field named by sNinusiNoField. An empty or Nothing setting skips this.
            Select Case CustomSansyo.Substring(0, 4)
                Case "4000", "4001"
                    If Not PD_SYSTEM_SETTING.sNinusiNoField = Nothing Then

                        ' Takes the number from the field name's characters 1–3. Example: "F012"
                        ' gives 12, and then textField12 or comboField12. The grid owners use the
                        ' full name as the column key.
                        MyCol = CInt(PD_SYSTEM_SETTING.sNinusiNoField.Substring(1, 3))
                        Try


                            Select Case CustomOwnerForm.Name

                                Case "FRCard"

                                    If CustomOwnerForm.Controls.ContainsKey("textField" & MyCol.ToString) Then
                                        CustomOwnerForm.Controls("textField" & MyCol.ToString).Text = .Rows(.CurrentCell.RowIndex).Cells("D_No").Value.ToString
                                    ElseIf CustomOwnerForm.Controls.ContainsKey("comboField" & MyCol.ToString) Then
                                        CustomOwnerForm.Controls("comboField" & MyCol.ToString).Text = .Rows(.CurrentCell.RowIndex).Cells("D_No").Value.ToString
                                    End If

                                Case "FRLines"

                                    MyGrid.Rows(SelectRow).Cells(PD_SYSTEM_SETTING.sNinusiNoField).Value = .Rows(.CurrentCell.RowIndex).Cells("D_No").Value

                                Case "FRSelectBox" ' FRSelectBox個別処理

                                    MyGrid.Rows(SelectRow).Cells(PD_SYSTEM_SETTING.sNinusiNoField).Value = .Rows(.CurrentCell.RowIndex).Cells("D_No").Value


                            End Select
                        Catch ex As Exception
                            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrValueSet"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        End Try
                    End If
            End Select

        End With


    End Sub

    ''' <summary>
    ''' Scrolling takes focus away from TextSearch. The Validated handler is removed first, so
    ''' leaving the box does not run SSearch and snap the grid back to the search hit.
    ''' TextSearch_Enter adds the handler again.
    ''' </summary>
    Private Sub GridView_scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)

        RemoveHandler TextSearch.Validated, AddressOf TextSearch_Validated
        If Me.ActiveControl IsNot Nothing AndAlso Me.ActiveControl.Name = "TextSearch" Then
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If

    End Sub


    ''' <summary>
    ''' Double-click accepts the row like Enter, but moves the owner grid's current cell one column
    ''' right right away, instead of leaving that step to FormClosed.
    ''' </summary>
    Private Sub GridView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim GridCheck As DataGridView

        Dim SelectCol As Integer
        Dim SelectRow As Integer
        ' Ignored until Shown has run the first search.
        If S_ACTIVECHECK = False Then
            Exit Sub
        End If

        ' Recorded so that FormClosed moves an "FRCard" owner forward, not back.
        SKeyCode = Keys.Enter
        SRet()

        GridCheck = Nothing

        Select Case CustomOwnerForm.Name
            Case "FRLines"
                GridCheck = CType(CustomOwnerForm.Controls("LineGrid"), DataGridView)
                ' Reads the owner's current column and row before closing, so the next cell can be
                ' chosen.
                SelectCol = CType(CustomOwnerForm.Controls("LineGrid"), DataGridView).CurrentCell.ColumnIndex
                SelectRow = CType(CustomOwnerForm.Controls("LineGrid"), DataGridView).CurrentRow.Index
            Case "FRSelectBox"
                GridCheck = CType(CustomOwnerForm.Controls("dgvSelect"), DataGridView)
                SelectCol = CType(CustomOwnerForm.Controls("dgvSelect"), DataGridView).CurrentCell.ColumnIndex
                SelectRow = CType(CustomOwnerForm.Controls("dgvSelect"), DataGridView).CurrentRow.Index
            Case "FRReserve"
                GridCheck = CType(CustomOwnerForm.Controls("gridData"), DataGridView)
                SelectCol = CType(CustomOwnerForm.Controls("gridData"), DataGridView).CurrentCell.ColumnIndex
                SelectRow = CType(CustomOwnerForm.Controls("gridData"), DataGridView).CurrentRow.Index
        End Select

        CustomOwnerForm.Enabled = True

        Select Case CustomOwnerForm.Name
            Case "FRCard"
                CustomOwnerForm.SelectNextControl(CsTextBox, True, True, True, True)
            Case "FRLines", "FRSelectBox", "FRReserve"
                SelectCol += 1
                Try
                    ' A failed move, such as from the last column, is ignored and the current cell
                    ' stays where it was.
                    GridCheck.CurrentCell = GridCheck.Item(SelectCol, SelectRow)
                Catch ex As Exception

                End Try
        End Select

        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs for every way of closing. Until Shown has finished, it does nothing at all, so
    ''' PD_SYORI.sReferenceOpen and the owner are left as they are.
    ''' </summary>
    Private Sub DRReference_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim tmpOwnerForm As System.Windows.Forms.Form

        If S_ACTIVECHECK = False Then
            Exit Sub
        End If

        ' The owner is kept in a local before the flags are changed.
        tmpOwnerForm = CustomOwnerForm

        ' Clears the global flag that marks the dialog as open.
        PD_SYORI.sReferenceOpen = False

        Try
            Select Case tmpOwnerForm.Name

                Case "FRCard"
                    With tmpOwnerForm
                        .Enabled = True
                        ' For an "FRCard" owner, Up (from KeyDown) moves focus back from
                        ' CsTextBox; any other last key moves it forward.
                        If SKeyCode = Keys.Up Then
                            CustomOwnerForm.SelectNextControl(CsTextBox, False, True, True, True)
                        Else
                            CustomOwnerForm.SelectNextControl(CsTextBox, True, True, True, True)
                        End If
                        FMMain.FncMenu.Enabled = True
                    End With

                Case Else
                    ' For FRLines and the grid screens, the move to the next owner cell stored by Enter in
                    ' KeyDown happens only after this form has closed. An invalid cell is ignored.
                    If Sendret Then
                        Try
                            Senddgv.CurrentCell = Senddgv(Sendcol, Sendrow)
                        Catch ex As Exception
                        End Try
                    End If
                    ' The function menu is turned on again for every owner except "FRLines".
                    If "FRLines" <> tmpOwnerForm.Name Then FMMain.FncMenu.Enabled = True
            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' KeyPreview is set in Load, so keys reach this handler while TextSearch or the grid has
    ''' focus.
    ''' </summary>
    Private Sub DRReference_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim GridCheck As DataGridView

        Dim SelectCol As Integer
        Dim SelectRow As Integer

        GridCheck = Nothing

        ' Takes a snapshot of the owner grid's current cell. The Enter, Escape and arrow branches
        ' move it relative to this snapshot.
        Select Case CustomOwnerForm.Name
            Case "FRLines"
                GridCheck = CType(CustomOwnerForm.Controls("LineGrid"), DataGridView)
                SelectCol = CType(CustomOwnerForm.Controls("LineGrid"), DataGridView).CurrentCell.ColumnIndex
                SelectRow = CType(CustomOwnerForm.Controls("LineGrid"), DataGridView).CurrentRow.Index
            Case "FRSelectBox"
                GridCheck = CType(CustomOwnerForm.Controls("dgvSelect"), DataGridView)
                SelectCol = CType(CustomOwnerForm.Controls("dgvSelect"), DataGridView).CurrentCell.ColumnIndex
                SelectRow = CType(CustomOwnerForm.Controls("dgvSelect"), DataGridView).CurrentRow.Index
            Case "FRReserve"
                GridCheck = CType(CustomOwnerForm.Controls("gridData"), DataGridView)
                SelectCol = CType(CustomOwnerForm.Controls("gridData"), DataGridView).CurrentCell.ColumnIndex
                SelectRow = CType(CustomOwnerForm.Controls("gridData"), DataGridView).CurrentRow.Index
        End Select

        ' FormClosed reads the last key to choose the focus direction for an "FRCard" owner.
        SKeyCode = e.KeyCode
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter accepts only when the grid itself is focused; Enter in TextSearch is left
                ' to the form's own key handling.
                If S_DGV = Me.ActiveControl.Name Then
                    e.Handled = True
                    SRet()
                    CustomOwnerForm.Enabled = True

                    Select Case CustomOwnerForm.Name
                        Case "FRCard"
                            CustomOwnerForm.SelectNextControl(CsTextBox, True, True, True, True)
                        Case "FRLines", "FRSelectBox", "FRReserve"
                            ' For grid owners, the move to the next column is saved in the Send*
                            ' fields and done in FormClosed after this form is gone.
                            Sendret = True
                            Senddgv = GridCheck
                            Sendcol = SelectCol + 1
                            Sendrow = SelectRow
                    End Select
                    Me.Close()

                End If


            Case Keys.Escape

                e.Handled = True
                CustomOwnerForm.Enabled = True


                Try
                    ' Cancelling sets the owner's current cell one column right and then back, so
                    ' the original cell is entered again. If the first assignment throws, the
                    ' second one is skipped.
                    If GridCheck Is Nothing = False Then

                        GridCheck.CurrentCell = GridCheck.Item(SelectCol + 1, SelectRow)
                        GridCheck.CurrentCell = GridCheck.Item(SelectCol, SelectRow)
                    End If
                Catch ex As Exception
                End Try

                Me.Close()

            Case Keys.Up, Keys.Down
                ' Up/Down act only while typing in TextSearch and when sReferenceFind is on.
                If "TextSearch" <> Me.ActiveControl.Name Then Exit Sub


                If PD_SYSTEM_SETTING.sReferenceFind Then
                    Select Case CustomOwnerForm.Name

                        Case "FRCard"

                            ' An "FRCard" owner gets focus moved to the previous or next control,
                            ' and the dialog closes.
                            e.Handled = True

                            CustomOwnerForm.Enabled = True

                            Select Case e.KeyCode
                                Case Keys.Up
                                    CustomOwnerForm.SelectNextControl(CsTextBox, False, True, True, True)
                                Case Keys.Down
                                    CustomOwnerForm.SelectNextControl(CsTextBox, True, True, True, True)
                            End Select

                            Me.Close()

                        Case "FRLines", "FRSelectBox", "FRReserve"

                            e.Handled = True

                            ' For grid owners, the owner's current row moves by one while this
                            ' dialog stays open. An out-of-range row is ignored.
                            If e.KeyCode = Keys.Down Then
                                SelectRow += 1
                            Else
                                SelectRow -= 1
                            End If

                            Try
                                GridCheck.CurrentCell = GridCheck.Item(SelectCol, SelectRow)
                            Catch ex As Exception
                            End Try
                    End Select

                End If

            Case Keys.Left, Keys.Right


                Select Case CustomOwnerForm.Name
                    Case "FRLines", "FRSelectBox", "FRReserve"

                        ' Left/Right move the owner's column by one and close the dialog, but only
                        ' for grid owners and only from TextSearch.
                        If "TextSearch" <> Me.ActiveControl.Name Then Exit Sub

                        If PD_SYSTEM_SETTING.sReferenceFind Then
                            e.Handled = True

                            If e.KeyCode = Keys.Right Then
                                SelectCol += 1
                            Else
                                SelectCol -= 1
                            End If

                            Try
                                GridCheck.CurrentCell = GridCheck.Item(SelectCol, SelectRow)
                            Catch ex As Exception
                            End Try

                            CustomOwnerForm.Enabled = True
                            Me.Close()
                        End If
                End Select


        End Select

    End Sub


    ''' <summary>
    ''' Sets up the form while it is hidden: font, title, IME, parsing the setup string, grid
    ''' columns and widths, then size and location, before it becomes visible.
    ''' </summary>
    Private Sub DRReference_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim StrChk As String

        Dim kugiri As String
        Dim WidChk As String

        Dim C As Integer
        Dim sw As Integer
        Dim SColSuu As Integer

        Dim WKX As Integer
        Dim WKY As Integer
        Dim WorkSize As Size

        Me.Name = "DrReference"

        Me.Visible = False
        Me.Hide()

        If CustomFont Is Nothing Then
            Me.Font = PD_FONT_REFERENCE
        Else
            ' A custom font is used only when the caller also gave a non-zero position.
            If CustomLeft = 0 OrElse CustomTop = 0 Then
                Me.Font = PD_FONT_REFERENCE
            Else
                Me.Font = CustomFont
            End If
        End If

        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        Me.KeyPreview = True

        ' The form becomes an MDI child of FMMain, so its location is relative to the main form's
        ' client area.
        Me.MdiParent = FMMain

        If Not PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, Nothing) Then
        End If

        Select Case CsImeMode
            Case Windows.Forms.ImeMode.NoControl, Windows.Forms.ImeMode.Off
                '入力モード記録

                PS_CHANGEIMEMODE(Me.Handle, Windows.Forms.ImeMode.Hiragana, True)
        End Select
        '入力モード記録
        TextSearch.ImeMode = CsImeMode
        PS_CHANGEIMEMODE(TextSearch.Handle, TextSearch.ImeMode, True)

        TextSearch.Text = CustomSearch

        ' Parses the setup string once. Example: "4001002W100080I002003" gives S_WID "100080",
        ' S_INP "002003", S_CLM 2 and S_PIN 0.
        S_WID = FWidGet(CustomSansyo)
        S_INP = FInpGet(CustomSansyo)
        S_PIN = FXpGet(CustomSansyo)
        S_CLM = FClmGetT(CustomSansyo)

        StrChk = CustomSansyo

        WidChk = ""
        Try
            ' Mode 5 ignores the W widths. Empty input makes Substring throw, and the Catch closes
            ' the form.
            If "5" <> StrChk.Substring(0, 1) Then
                WidChk = S_WID
            End If
        Catch ex As Exception
            Me.Close()
        End Try


        WKX = CustomLeft
        WKY = CustomTop


        WorkSize = PF_FORM_STRINGSIZE(Me, Me.Font, 2, Nothing)

        With GrvReference
            .Font = Me.Font
            .ReadOnly = True
            .ColumnHeadersHeight = WorkSize.Height + 5
            .RowHeadersWidth = WorkSize.Width

            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightCyan
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None

            .BringToFront()
            .Location = New Point(5, LabelSearch.Bottom + 10)

        End With

        GrvReference.DataSource = CsDataTable

        Try
            With GrvReference

                ' C totals the grid width: the row header, a vertical scrollbar, one pixel per
                ' column, and then each column width added below.
                C = .RowHeadersWidth + SystemInformation.VerticalScrollBarWidth + .Columns.Count
                kugiri = StrChk.Substring(0, 1)
                Select Case (kugiri)
                    Case "5"
                        With .Columns(0)
                            .HeaderText = "項目１"
                            .Width = CsCtlWidth
                            C += .Width
                        End With

                        ' Mode 5 shows every column: the first at CsCtlWidth, the rest at 150.
                        For sw = 1 To .ColumnCount - 1
                            With .Columns(sw)
                                .HeaderText = "項目" & StrConv((sw + 1).ToString, VbStrConv.Wide, 0)
                                .Width = 150
                                C += .Width
                            End With
                        Next
                    Case Else

                        ' S_CLM must not be larger than the column count, or Columns(SColSuu - 1)
                        ' throws and the Catch below closes the form.
                        For SColSuu = 1 To S_CLM

                            With .Columns(SColSuu - 1)
                                .HeaderText = "項目" & StrConv(SColSuu.ToString, VbStrConv.Wide, 0)
                                ' Widths are taken from WidChk three digits at a time. Example:
                                ' "100080" gives 100 and then 80, and every later column gets 0,
                                ' so it is hidden. Example: a 40-pixel header, a 17-pixel
                                ' scrollbar and 3 columns of 100, 80 and 0 give C = 40 + 17 + 3 +
                                ' 180 = 240.
                                If 3 <= Len(WidChk) Then
                                    .Width = CInt(WidChk.Substring(0, 3))
                                Else
                                    .Width = 0
                                End If
                                C += .Width

                                If Len(WidChk) < 3 Then
                                Else
                                    WidChk = WidChk.Substring(3)
                                End If
                            End With
                        Next
                        ' After the loop, SColSuu is S_CLM + 1. When that equals the column count,
                        ' the last listed column is hidden.
                        If SColSuu = .Columns.Count Then
                            .Columns(SColSuu - 1).Width = 0
                        End If
                End Select

                ' The grid is never wider than the main form less one scrollbar.
                If C > PD_SIZE_MAINFORM.Width - SystemInformation.VerticalScrollBarWidth Then
                    C = PD_SIZE_MAINFORM.Width - SystemInformation.VerticalScrollBarWidth
                End If

                .Width = C

                ' Unless sOriginalForm is set, the form is placed against the right edge of the
                ' main form, and CustomLeft is ignored.
                If PD_SYSTEM_SETTING.sOriginalForm = False Then
                    WKX = (PD_SIZE_MAINFORM.Width - C - SystemInformation.VerticalScrollBarWidth)
                End If
            End With


        Catch ex As Exception
            ' If column setup fails, a message is shown, the global open flag is cleared, the
            ' owner is turned on again and Load stops.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrGridAdd"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            PD_SYORI.sReferenceOpen = False
            Me.Close()
            CustomOwnerForm.Enabled = True
            Exit Sub
        End Try


        If CustomHeight > 0 AndAlso CustomWidth > 0 Then
            Me.Size = New Size(CustomWidth, CustomHeight)
        Else
            ' Default size: the computed grid width plus 10, and half the main form's height.
            Me.Size = New Size(C + 10, PD_SIZE_MAINFORM.Height() \ 2)
        End If

        Me.Location = New Point(WKX, WKY)

        Me.Visible = True

        ' The grid fills the space below the search label once the final client size is known.
        GrvReference.Height = Me.ClientSize.Height - LabelSearch.Bottom - 15

        AddHandler GrvReference.CellDoubleClick, AddressOf GridView_CellDoubleClick
        AddHandler GrvReference.Scroll, AddressOf GridView_scroll

        If TextSearch.Right > ClientSize.Width Then
            TextSearch.Width = ClientSize.Width - TextSearch.Left - 10
        End If

        Me.TopMost = True
        ' Removing before adding keeps only one Validated subscription. Shown then runs the first
        ' search itself.
        RemoveHandler TextSearch.Validated, AddressOf TextSearch_Validated
        AddHandler TextSearch.Validated, AddressOf TextSearch_Validated

    End Sub
    ''' <summary>
    ''' Loop counter shared at class level; the For loops in SRet use it.
    ''' </summary>
    Dim I As Integer


    ''' <summary>
    ''' Last key seen by KeyDown (or Enter set by double-click), which FormClosed uses for an
    ''' "FRCard" owner.
    ''' </summary>
    Private SKeyCode As Keys
    ''' <summary>
    ''' Parsed parts of CustomSansyo: width digits, field-number digits, X offset and column count.
    ''' </summary>
    Private S_WID As String = Nothing
    Private S_INP As String = Nothing
    Private S_PIN As Integer = 0
    Private S_CLM As Integer = 0

    ''' <summary>
    ''' False until Shown has finished. While False, Validated searches, double-click and FormClosed
    ''' all do nothing.
    ''' </summary>
    Private S_ACTIVECHECK As Boolean = False

    ''' <summary>
    ''' Owner cell move that the Enter key saves and FormClosed carries out once the dialog has
    ''' closed.
    ''' </summary>
    Private Senddgv As DataGridView = Nothing
    Private Sendret As Boolean = False
    Private Sendcol As Integer = -1
    Private Sendrow As Integer = -1
    Private Sub DRReference_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim CTL As Control

        ' Resize can fire before the grid control is found under its name, so it returns early
        ' until then.
        If Me.Controls.IndexOfKey(S_DGV) < 0 Then Exit Sub
        CTL = Me.Controls(S_DGV)
        CTL.Width = Me.ClientSize.Width - CTL.Left - 10
        CTL.Height = Me.ClientSize.Height - CTL.Top - 10
        CTL = Nothing
    End Sub

    ''' <summary>
    ''' The first search and focus come after the form is shown; only then are the other handlers
    ''' allowed to act.
    ''' </summary>
    Private Sub DRReference_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        SSearch()
        Try
            TextSearch.Focus()
        Catch ex As Exception
        End Try
        S_ACTIVECHECK = True

    End Sub

    Private StrTextSearch As String

    Private Sub TextSearch_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        If S_ACTIVECHECK = False Then Exit Sub
        SSearch()
    End Sub

    ''' <summary>
    ''' Moves the grid to the first row whose first-column value matches the typed text. The
    ''' DataTable's DefaultView is filtered to find the value, then unfiltered, sorted and searched
    ''' again to get its row index.
    ''' </summary>
    Private Sub SSearch()

        Dim StrTextSearch As String
        Dim Str_Hit As String
        Dim DgvGrid As DataGridView
        Dim DtaTable As New DataTable
        Dim DtaView As New DataView
        Dim SPos As Integer
        Dim StrCol As String

        Try

            StrTextSearch = TextSearch.Text

            ' In VB, "" = Nothing is True, so empty text just selects the first cell.
            If Nothing = StrTextSearch Then
                DgvGrid = CType(Me.Controls(S_DGV), DataGridView)
                DgvGrid.CurrentCell = DgvGrid.Rows(0).Cells(0)
                DgvGrid = Nothing
                Exit Sub
            End If

            Str_Hit = ""

            DgvGrid = CType(Me.Controls(S_DGV), DataGridView)

            DgvGrid.CurrentCell = DgvGrid.Rows(0).Cells(0)

            DtaTable = CType(DgvGrid.DataSource, DataTable)
            DtaView = DtaTable.DefaultView

            StrCol = DtaTable.Columns(0).ColumnName

            ' Null keys are dropped and the view is sorted by the key, so the first row shown is
            ' the smallest match.
            DtaView.RowFilter = StrCol & " Is Not Null"
            DtaView.Sort = StrCol

            If "System.String" = DtaTable.Columns(0).DataType.ToString Then
                ' For text keys the search is a prefix match. Quotes are doubled to keep the
                ' filter valid. Example: with A10, B20, B30 and C40, typing "B" hits B20.
                DtaView.RowFilter = StrCol & " Like '" & StrTextSearch.Replace("'", "''") & "%'"
                If 0 < DtaView.Count Then
                    ' The value is read from the grid's current cell while the filter is applied,
                    ' so it comes from the first filtered, sorted row.
                    Str_Hit = DgvGrid.CurrentCell.Value.ToString
                Else
                    ' With no prefix match, the fallback is the first key not less than the text
                    ' with "%" appended. Example: "BZ" gives C40.
                    DtaView.RowFilter = StrCol & " >= '" & StrTextSearch.Replace("'", "''") & "%'"
                    If 0 < DtaView.Count Then
                        Str_Hit = DgvGrid.CurrentCell.Value.ToString
                    End If
                End If
            Else
                ' Numeric keys try equality first and then the first key at or above the value;
                ' non-numeric text finds nothing.
                If IsNumeric(StrTextSearch) Then
                    DtaView.RowFilter = StrCol & " = " & StrTextSearch
                    If 0 < DtaView.Count Then
                        Str_Hit = DgvGrid.CurrentCell.Value.ToString
                    Else
                        DtaView.RowFilter = StrCol & " >= " & StrTextSearch
                        If 0 < DtaView.Count Then
                            Str_Hit = DgvGrid.CurrentCell.Value.ToString
                        End If
                    End If
                End If
            End If

            ' The filter is cleared and the sort kept, so DataView.Find returns the hit's row
            ' position among all rows.
            DtaView.RowFilter = Nothing


            If Not Str_Hit = Nothing Then

                DtaView.Sort = StrCol

                SPos = DtaView.Find(Str_Hit)

                ' If the hit is not found, the grid falls back to the top row.
                If SPos = -1 Then
                    SPos = 0
                End If


                ' The hit row is scrolled into view first and then made current, which is what
                ' SRet reads.
                DgvGrid.FirstDisplayedCell = DgvGrid.Rows(SPos).Cells(0)

                DgvGrid.CurrentCell = DgvGrid.Rows(SPos).Cells(0)
            End If

            DtaView.RowFilter = Nothing
            DgvGrid = Nothing

        Catch ex As Exception
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "MsgBox" & PF_XMLSTRING_INDEX("ErrSearch"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Gaining focus turns searching on Validated back on after GridView_scroll removed it, without
    ''' adding a second copy.
    ''' </summary>
    Private Sub TextSearch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextSearch.Enter
        RemoveHandler TextSearch.Validated, AddressOf TextSearch_Validated
        AddHandler TextSearch.Validated, AddressOf TextSearch_Validated
    End Sub

    Private Sub DRReference_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub DrReference_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Hidden first: Mono's Dispose takes the owned MDI child off its owner and would activate it while still shown.
        Hide()
        MyBase.Dispose()
    End Sub

End Class
