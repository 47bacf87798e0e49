' Shows a grid in one of two modes chosen by intDataNo. Zero builds an entry grid with one column
' per row of PD_DATATABLE_MASKDBL and registers each column in PD_CARD_CONTROL. Any other value
' loads a read-only reference table for that data number. Callers set the window, size and font
' properties before showing the form; Load positions it against FMMain's client origin, builds the
' grid and wires a right-click popup menu whose items route through S_FUNCTION_RET by Tag. On
' close, the window geometry and font are scaled by PD_PIXELSMM_X/Y and written back into
' PD_CARD_CONTROL: slot customTag for reference windows opened from a menu, slot 999 otherwise.
Imports Microsoft.VisualBasic.PowerPacks

Public Class dSCMultiple
    Public FormOwnerName As String
    ''' <summary>
    ''' Owner whose client width places the grid in S_RET_CARDSET; it is handed on to nested
    ''' reference dialogs.
    ''' </summary>
    Public FormOwnerForm As Form
    Public Custom_SCONT As ShapeContainer

    ''' <summary>
    ''' Window offsets are in pixels relative to FMMain's client origin, not screen coordinates;
    ''' Load treats top and left both zero as "no saved position".
    ''' </summary>
    Public Property intWindowTop As Integer
    Public Property intWindowLeft As Integer
    Public Property intWindowHeight As Integer
    Public Property intWindowWidth As Integer
    Public Property intDataNo As Integer
    Public Property intOwnWidth As Integer = 0
    Public Property intOwnHeight As Integer = 0
    Public Property FontSet As Font
    ''' <summary>
    ''' Filled by S_RET_CARDSET with a snapshot of the grid just before the form returns OK, so
    ''' callers read it after ShowDialog.
    ''' </summary>
    Public Property BMPIMAGE As Bitmap = Nothing
    ''' <summary>
    ''' Name of the grid control; both loaders give their grid this same text through their own
    ''' C_GRID constant, so the Controls(C_DGVMULTI) lookups here find it.
    ''' </summary>
    Const C_DGVMULTI = "dgvMultiGrid"
    ''' <summary>
    ''' customSyori 1 marks an instance opened by S_RET_REFERENCE; customTag is then the
    ''' PD_CARD_CONTROL index that receives its geometry on close.
    ''' </summary>
    Public Property customSyori As Byte = 0
    Public Property customTag As Integer = -1

    ''' <summary>
    ''' Only row header cells (column index -1, row index 0 or more) are handled: the default parts
    ''' are painted first, then the 1-based row number is drawn right-aligned inside the cell shrunk
    ''' by 2 pixels per side; row index 4 shows "5". Setting Handled keeps the grid from painting
    ''' over it.
    ''' </summary>
    Private Sub dgvMultiple_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim indexRect As Rectangle =
                e.CellBounds
            indexRect.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics,
                (e.RowIndex + 1).ToString(),
                e.CellStyle.Font,
                indexRect,
                e.CellStyle.ForeColor,
                TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Converts the screen location back to an offset from FMMain's client origin; a form at screen
    ''' X 350 with the client origin at X 100 stores left 250.
    ''' </summary>
    Private Sub fRMultiple_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim pointA As Point
        pointA = FMMain.PointToScreen(FMMain.ClientRectangle.Location())
        intWindowLeft = Me.Location.X - pointA.X
        intWindowTop = Me.Location.Y - pointA.Y
        intWindowHeight = Me.Height
        intWindowWidth = Me.Width
        ' Load moves fncMenu to the back of the z-order (the end of the Controls collection) or
        ' removes it, so the grid is expected at index 0.
        If Me.Controls.Count > 0 Then
            FontSet = CType(Me.Controls(0), CS_DATAGRIDVIEW).Font
        End If
        ' Pixel values are multiplied by PD_PIXELSMM_X/Y for storage; S_RET_REFERENCE, Load and
        ' S_LOAD_MULTI divide by the same factors to restore them.
        If customSyori = 1 Then
            With PD_CARD_CONTROL(customTag)
                .sREFERENCELEFT = intWindowLeft * PD_PIXELSMM_X
                .sREFERENCETOP = intWindowTop * PD_PIXELSMM_Y
                .sREFERENCEFONT = FontSet
                .sREFERENCEHEIGHT = intWindowHeight * PD_PIXELSMM_Y
                .sREFERENCEWIDTH = intWindowWidth * PD_PIXELSMM_X
            End With
        Else
            ' Slot 999 holds the entry grid's window; S_LOAD_MULTI reads its sREFERENCEHEIGHT and
            ' sREFERENCEWIDTH back to size the next grid.
            With PD_CARD_CONTROL(999)
                .sGRIDWINDOWLEFT = intWindowLeft * PD_PIXELSMM_X
                .sGRIDWINDOWTOP = intWindowTop * PD_PIXELSMM_Y
                .sGRIDFONT = FontSet
                .sFONT = FontSet
                .sREFERENCEFONT = FontSet
                .sREFERENCEHEIGHT = intWindowHeight * PD_PIXELSMM_Y
                .sREFERENCEWIDTH = intWindowWidth * PD_PIXELSMM_X
            End With

        End If

    End Sub

    ''' <summary>
    ''' The font is set before the grid is built because S_LOAD_MULTI measures row heights and
    ''' column widths with Me.Font.
    ''' </summary>
    Private Sub fRMultiple_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ctl As ToolStripMenuItem
        ' With no saved position the card font PD_FONT_CARD is used and also kept in FontSet, so
        ' it is written back on close.
        If intWindowTop = 0 And intWindowLeft = 0 Then
            Me.Font = PD_FONT_CARD
            FontSet = PD_FONT_CARD
        Else
            Me.Font = FontSet
        End If
        ' The font item is always added; "CardSet" is added only in entry mode.
        ctl = New ToolStripMenuItem
        ctl.Name = "Font"
        ctl.Tag = "Font"
        ctl.Text = "フォント"
        popMenu.Items.Add(ctl)
        Select Case intDataNo
            Case 0
                ctl = New ToolStripMenuItem
                ctl.Name = "CardSet"
                ctl.Tag = "CardSet"
                ctl.Text = "カード画面に貼り付け"
                popMenu.Items.Add(ctl)
            Case Else
        End Select

        Try
            With FMMain
                Dim pointA As Point
                pointA = FMMain.PointToScreen(FMMain.ClientRectangle.Location())


                ' The default position comes from PD_SYSTEM_SETTING.sLinesLocationX/Y divided by
                ' the pixel factors and is kept in intWindowLeft/Top.
                If intWindowTop = 0 And intWindowLeft = 0 Then

                    intWindowLeft = (PD_SYSTEM_SETTING.sLinesLocationX / PD_PIXELSMM_X)
                    intWindowTop = (PD_SYSTEM_SETTING.sLinesLocationY / PD_PIXELSMM_Y)
                    Location = New Point(pointA.X + intWindowLeft, pointA.Y + intWindowTop)
                Else
                    Me.Left = pointA.X + intWindowLeft
                    Me.Top = pointA.Y + intWindowTop
                    ' Entry mode keeps its size here because S_LOAD_MULTI sizes the window itself.
                    Select Case intDataNo
                        Case 0
                        Case Else
                            Me.Height = intWindowHeight
                            Me.Width = intWindowWidth
                    End Select
                End If
            End With
        Catch ex As Exception
            ' A failure is only reported; loading the grid continues.
            MsgBox(Err.Description)
        End Try

        Select Case intDataNo
            Case 0
                Call S_LOAD_MULTI()
                AddHandler Me.MouseUp, AddressOf ctl_MouseUp
            Case Else
                Me.Font = FontSet
                Call S_LOAD_REFERENCE()
        End Select

        If intDataNo = 0 Then
            Me.fncMenu.SendToBack()
        Else
            ' In reference mode the menu is removed and the client area is fitted to the grid size
            ' that S_LOAD_REFERENCE computed.
            Me.Controls.Remove(Me.fncMenu)
            Me.ClientSize = Me.Controls(C_DGVMULTI).Size
        End If

        ' Handlers are attached after every item exists, including the Reference items that
        ' S_LOAD_MULTI adds, so each item routes to fncMenu_Click.
        For i As Integer = 0 To popMenu.Items.Count - 1
            AddHandler popMenu.Items(i).Click, AddressOf fncMenu_Click
        Next
        ' Attached last, so the resizing done during Load does not run dSCMultiple_Resize.
        AddHandler Me.Resize, AddressOf dSCMultiple_Resize
    End Sub
    ''' <summary>
    ''' Shared by the grids and the form: a right button release opens popMenu at the cursor.
    ''' </summary>
    Private Sub ctl_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right '右クリック
                popMenu.Show(Cursor.Position)
        End Select
    End Sub
    Private Sub fncMenu_Click(ByVal Sender As Object, ByVal e As System.EventArgs)
        ' メニュー項目がクリックされた時
        S_FUNCTION_RET(CType(Sender, System.Windows.Forms.ToolStripMenuItem).Tag.ToString)
    End Sub
    ''' <summary>
    ''' Tags other than "Font" and "CardSet" are "Reference" followed by an F_No; Mid from position
    ''' 10 skips those nine letters, so "Reference12" opens data number 12. Any error jumps to
    ''' ERR_RET and is dropped.
    ''' </summary>
    Private Sub S_FUNCTION_RET(Optional ByVal strRetSyori As String = Nothing)
        On Error GoTo ERR_RET
        Select Case strRetSyori
            Case "Font"
                S_RET_FONT()
            Case "CardSet"
                S_RET_CARDSET()
            Case Else
                S_RET_REFERENCE(CInt(Mid(strRetSyori, 10)))
        End Select
        Exit Sub
ERR_RET:
    End Sub
    ''' <summary>
    ''' Uses the first of slots 0 to 999 whose sDATANO matches; a match found at slot 0 cannot be
    ''' told apart from no match, and both return without opening anything.
    ''' </summary>
    Private Sub S_RET_REFERENCE(ByVal intDataNo As Integer)
        Dim intPointer = 0
        Dim frmDial As dSCMultiple

        For cnt = 0 To 999 Step 1
            If PD_CARD_CONTROL(cnt).sDATANO = intDataNo Then
                intPointer = cnt
                Exit For
            End If
        Next
        If intPointer = 0 Then Exit Sub
        With PD_CARD_CONTROL(intPointer)
            ' The nested instance gets customSyori 1 and customTag intPointer, so closing it
            ' writes its geometry back to that slot; stored values are divided by the pixel
            ' factors to restore pixels.
            frmDial = New dSCMultiple
            frmDial.customSyori = 1
            frmDial.customTag = intPointer
            frmDial.FormOwnerForm = FormOwnerForm
            frmDial.intDataNo = .sDATANO
            frmDial.intWindowTop = .sREFERENCETOP / PD_PIXELSMM_Y
            frmDial.intWindowLeft = .sREFERENCELEFT / PD_PIXELSMM_X
            frmDial.FontSet = .sREFERENCEFONT
            frmDial.intWindowHeight = .sREFERENCEHEIGHT / PD_PIXELSMM_Y
            frmDial.intWindowWidth = .sREFERENCEWIDTH / PD_PIXELSMM_X
            ' ShowDialog blocks until the nested window closes; it is disposed right afterwards.
            frmDial.ShowDialog(Me)
            frmDial.Dispose()
        End With

    End Sub
    ''' <summary>
    ''' Describes the grid in slot 999 as a control on the owner's card screen, at top 0 and 40
    ''' pixels in from the right edge; an owner client width of 1000 and a grid width of 400 give
    ''' left 560, before scaling by PD_PIXELSMM_X.
    ''' </summary>
    Private Sub S_RET_CARDSET()
        Dim INT_TAGNO As Integer
        Dim dgvMulti As CS_DATAGRIDVIEW
        Dim POINT_LOCATION As Point
        Dim CN_RETLOCATION_Y As Single
        Dim CN_RETLOCATION_X As Single
        Dim FORMRIGHT As Integer
        dgvMulti = CType(Controls(0), CS_DATAGRIDVIEW)
        FORMRIGHT = FormOwnerForm.ClientSize.Width
        CN_RETLOCATION_X = FORMRIGHT - dgvMulti.Width - 40

        CN_RETLOCATION_Y = 0
        INT_TAGNO = 999
        With PD_CARD_CONTROL(INT_TAGNO)
            .sUSE = True
            .sTYPE = USERTYPE.PYOS
            .sFONT = dgvMulti.Font
            .sFORECOLOR = Color.Black
            .sREFERENCEFONT = dgvMulti.Font
            .sGRIDFONT = dgvMulti.Font
            .sBORDERCOLOR = Color.Black
            .sBORDERWIDTH = 1 * PD_PIXELSMM_X
            .sCTLTOP = CN_RETLOCATION_Y * PD_PIXELSMM_Y
            .sCTLLEFT = CN_RETLOCATION_X * PD_PIXELSMM_X
            .sCTLHEIGHT = dgvMulti.Height * PD_PIXELSMM_Y
            .sCTLWIDTH = dgvMulti.Width * PD_PIXELSMM_X
            ' Takes F_No of the first mask row, so PD_DATATABLE_MASKDBL must hold at least one
            ' row.
            .sTABINDEX = PD_DATATABLE_MASKDBL.Rows(0).Item("F_No").ToString
        End With
        FMMain.FncMenu.Items("GridSet").Enabled = False
        Dim dgvPrint As CS_DATAGRIDVIEW
        dgvPrint = CType(Controls(C_DGVMULTI), CS_DATAGRIDVIEW)
        BMPIMAGE = New Bitmap(dgvPrint.Width, dgvPrint.Height)
        dgvPrint.DrawToBitmap(BMPIMAGE, New Rectangle(0, 0, dgvPrint.Width, dgvPrint.Height))
        dgvPrint = Nothing
        ' Setting DialogResult on a modal form closes it; FormClosed then also stores the window
        ' geometry in slot 999.
        DialogResult = Windows.Forms.DialogResult.OK

    End Sub
    ''' <summary>
    ''' The dialog opens with the current font and fore color; Cancel leaves everything unchanged.
    ''' The chosen font goes to the grid, the form and FontSet, and FontSet is saved on close.
    ''' </summary>
    Private Sub S_RET_FONT()

        Dim ITM_CMNDLG As New System.Windows.Forms.FontDialog
        Dim blnBJ As Boolean = False
        Dim blnFG As Boolean = True
        Dim blnEffect As Boolean = True
        Dim NowFont As Font = PD_FONT_PRINT
        Dim NowColor As Color = Color.Black
        Dim intWidth As Integer = 0
        Dim intHeight As Integer = 0
        Dim FG As Size = Me.Size

        With ITM_CMNDLG
            .ShowColor = True
            .ShowEffects = False
            .ShowHelp = False
            If blnFG = True Then .Font = Me.Font
            If blnEffect = True Then .Color = Me.ForeColor
        End With
        If ITM_CMNDLG.ShowDialog() = DialogResult.Cancel Then Exit Sub

        CType(Me.Controls(C_DGVMULTI), CS_DATAGRIDVIEW).Font = ITM_CMNDLG.Font
        CType(Me.Controls(C_DGVMULTI), CS_DATAGRIDVIEW).ForeColor = ITM_CMNDLG.Color
        Me.Font = ITM_CMNDLG.Font
        FontSet = ITM_CMNDLG.Font

        If intDataNo = 0 Then
            '複数行の場合の処理
            '列幅サイズ変更
            With CType(Me.Controls(C_DGVMULTI), CS_DATAGRIDVIEW)
                'ヘッダー行高さの調節をする。
                .ColumnHeadersHeight = BasForm.PF_FORMCONTROLSIZE(Me.Font, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing).Height
                ' Each column's Tag is the PD_CARD_CONTROL slot that S_LOAD_MULTI assigned, so the
                ' width is measured again from that slot's sMAXDIGIT; the extra 1 per column
                ' allows for grid lines.
                For idx As Integer = 0 To .ColumnCount - 1
                    .Columns(idx).Width = PF_FORM_STRINGSIZE(Me, Me.FontSet, PD_CARD_CONTROL(CType(.Columns(idx).Tag.ToString, Integer)).sMAXDIGIT, Nothing).Width
                    intWidth = intWidth + .Columns(idx).Width + 1
                Next idx
                intWidth = intWidth + .RowHeadersWidth + SystemInformation.VerticalScrollBarWidth
                ' With the menu present the height fits every row plus one and the header;
                ' otherwise it is 20 rows.
                If Me.Controls.ContainsKey("fncMenu") Then
                    intHeight = (.RowCount + 1) * .Rows(0).Height + .ColumnHeadersHeight + Me.fncMenu.Height
                Else
                    intHeight = .Rows(0).Height * 20
                End If
                ' Both sizes are capped so the window fits inside FMMain's client area, less
                ' scroll bar and menu.
                If FMMain.ClientSize.Width < intWidth + SystemInformation.VerticalScrollBarWidth Then
                    intWidth = FMMain.ClientSize.Width - SystemInformation.VerticalScrollBarWidth
                End If
                If FMMain.ClientSize.Height < intHeight + SystemInformation.HorizontalScrollBarHeight + FMMain.FncMenu.Height Then
                    intHeight = FMMain.ClientSize.Height - SystemInformation.HorizontalScrollBarHeight - FMMain.FncMenu.Height
                End If

                Me.ClientSize = New Size(intWidth, intHeight)
            End With

        Else
            ' Reference mode keeps the outer size captured before the dialog.
            Me.Size = FG
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Row height and the width of one half-width character come from measuring
    ''' CN_CONTROLSIZE_CHECKSTRING in the form's font.
    ''' </summary>
    Private Sub S_LOAD_MULTI()

        Dim LDTB_TEMP As New DataTable
        Const C_GRID = "dgvMultiGrid"
        Dim intCNT As Integer
        Dim intRet As Integer
        Dim str_Setting As String
        Dim intWidth As Integer = 0
        Dim intHeight As Integer = 0
        Dim DGVDT As DataGridViewTextBoxColumn
        Dim DGVCB As DataGridViewComboBoxColumn
        Dim DGVCK As DataGridViewCheckBoxColumn

        Dim C_DGVMULTI As CS_DATAGRIDVIEW
        Dim ITM_MENUS As ToolStripMenuItem

        ITM_MENUS = New ToolStripMenuItem

        C_DGVMULTI = New CS_DATAGRIDVIEW
        Dim CN_ROWHEIGHT As Integer

        Dim szCheck As Size = BasForm.PF_FORMCONTROLSIZE(Me.Font, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing)
        CN_ROWHEIGHT = szCheck.Height
        Dim intHanWidth As Integer = szCheck.Width / CN_CONTROLSIZE_CHECKSTRING.Length


        C_DGVMULTI.Name = C_GRID
        C_DGVMULTI.Font = Me.Font
        C_DGVMULTI.EditMode = DataGridViewEditMode.EditOnEnter
        Me.Controls.Add(C_DGVMULTI)

        With C_DGVMULTI
            .Dock = DockStyle.Fill
            .Enabled = False
            .ScrollBars = ScrollBars.Both
            .ColumnHeadersHeight = CN_ROWHEIGHT
            .RowTemplate.Height = CN_ROWHEIGHT
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            '仮で行高さを設定
            intHeight = .ColumnHeadersHeight
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
            C_DGVMULTI.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
            ' Each mask row becomes one column and claims the next PD_CARD_CONTROL slot at
            ' PD_CONTROLCOUNT, which increments once per row.
            LDTB_TEMP = PD_DATATABLE_MASKDBL
            For intCNT = 0 To LDTB_TEMP.Rows.Count - 1 Step 1
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sUSE = True
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sDATANO = LDTB_TEMP.Rows(intCNT).Item("F_No").ToString
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sMAXDIGIT = LDTB_TEMP.Rows(intCNT).Item("F_Leng").ToString
                ' Type 121 is the default; the first two characters of F_Setting pick another
                ' type, and the three reference kinds also add a "Reference"+F_No menu item that
                ' S_FUNCTION_RET dispatches on.
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 121
                intRet = 1
                str_Setting = LDTB_TEMP.Rows(intCNT).Item("F_Setting").ToString
                ' VB compares Nothing as the empty string, so this branch runs for a non-empty
                ' setting; PadRight(2) keeps Substring from failing on a one-character setting.
                If Nothing <> str_Setting Then
                    Select Case str_Setting.PadRight(2).Substring(0, 2)
                        Case "選択"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 122
                            intRet = 2
                        Case "参照"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 126
                            intRet = 6
                            ITM_MENUS = New ToolStripMenuItem
                            ITM_MENUS.Name = "Reference" & CInt(LDTB_TEMP.Rows(intCNT).Item("F_No").ToString)
                            ITM_MENUS.Tag = "Reference" & CInt(LDTB_TEMP.Rows(intCNT).Item("F_No").ToString)
                            ITM_MENUS.Text = "参照設定(" & LDTB_TEMP.Rows(intCNT).Item("F_Name").ToString & ")"
                            popMenu.Items.Add(ITM_MENUS)
                        Case "外参"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 127 ' 外部参照
                            intRet = 7
                            ITM_MENUS = New ToolStripMenuItem
                            ITM_MENUS.Name = "Reference" & CInt(LDTB_TEMP.Rows(intCNT).Item("F_No").ToString)
                            ITM_MENUS.Tag = "Reference" & CInt(LDTB_TEMP.Rows(intCNT).Item("F_No").ToString)
                            ITM_MENUS.Text = "外参設定(" & LDTB_TEMP.Rows(intCNT).Item("F_Name").ToString & ")"
                            popMenu.Items.Add(ITM_MENUS)
                        Case "荷参"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 128 ' 荷物参照
                            intRet = 8
                            ITM_MENUS = New ToolStripMenuItem
                            ITM_MENUS.Name = "Reference" & CInt(LDTB_TEMP.Rows(intCNT).Item("F_No").ToString)
                            ITM_MENUS.Tag = "Reference" & CInt(LDTB_TEMP.Rows(intCNT).Item("F_No").ToString)
                            ITM_MENUS.Text = "荷参設定(" & LDTB_TEMP.Rows(intCNT).Item("F_Name").ToString & ")"
                            popMenu.Items.Add(ITM_MENUS)
                        Case Else
                            If str_Setting.Contains("印刷ＰＦ") Then
                                PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 123
                                intRet = 3
                            End If
                    End Select
                Else
                    ' With no setting, F_Type alone can choose types 125 or 124.
                    Select Case LDTB_TEMP.Rows(intCNT).Item("F_Type").ToString
                        Case "メモ画像", "ﾒﾓ画像"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 125
                            intRet = 5
                        Case "チェック"
                            PD_CARD_CONTROL(PD_CONTROLCOUNT).sTYPE = 124
                            intRet = 4
                    End Select
                End If
                ' intRet picks the column kind: combo box for 2 and 3, with display style Nothing
                ' hiding the drop-down button, check box for 4, and text for all others.
                Select Case intRet
                    Case 2, 3
                        DGVCB = New DataGridViewComboBoxColumn
                        DGVCB.FlatStyle = FlatStyle.Flat
                        DGVCB.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                        .Columns.Add(DGVCB)
                    Case 4
                        DGVCK = New DataGridViewCheckBoxColumn
                        DGVCK.FlatStyle = FlatStyle.Flat
                        .Columns.Add(DGVCK)
                    Case Else

                        DGVDT = New DataGridViewTextBoxColumn

                        .Columns.Add(DGVDT)
                End Select
                ' Columns are added in row order, so index intCNT is the column just added. Name
                ' and DataPropertyName are "F" plus F_No in three digits, so 7 gives "F007"; the
                ' width is measured from F_Leng.
                With .Columns(intCNT)
                    .Name = "F" & Format(CInt(LDTB_TEMP.Rows(intCNT).Item("F_No").ToString), "000")
                    .HeaderText = LDTB_TEMP.Rows(intCNT).Item("F_Name").ToString
                    .DataPropertyName = "F" & Format(CInt(LDTB_TEMP.Rows(intCNT).Item("F_No").ToString), "000")
                    .Width = PF_FORM_STRINGSIZE(Me, Me.Font, CInt(LDTB_TEMP.Rows(intCNT).Item("F_Leng").ToString), Nothing).Width
                    intWidth = intWidth + .Width

                    Select Case LDTB_TEMP.Rows(intCNT).Item("F_Type").ToString
                        Case "数値"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case "日付"
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Case Else
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End Select

                    .ReadOnly = True
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    Select Case intRet
                        Case 6, 7, 8

                    End Select
                    ' Tag links the column to its slot for S_RET_FONT.
                    .Tag = PD_CONTROLCOUNT
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sTEXT = .HeaderText
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCONTROLNAME = .Name
                    PD_CARD_CONTROL(PD_CONTROLCOUNT).sCTLWIDTH = .Width
                End With
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFONT = C_DGVMULTI.Font
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sGRIDFONT = C_DGVMULTI.Font
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sREFERENCEFONT = C_DGVMULTI.Font
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sFORECOLOR = C_DGVMULTI.ForeColor
                PD_CARD_CONTROL(PD_CONTROLCOUNT).sBACKCOLOR = C_DGVMULTI.BackColor
                PD_CONTROLCOUNT += 1
            Next intCNT
            ' Adds the row header, one pixel per column and the vertical scroll bar to the summed
            ' column widths.
            intWidth = intWidth + C_DGVMULTI.RowHeadersWidth + C_DGVMULTI.ColumnCount + SystemInformation.VerticalScrollBarWidth

            '仮で行数を決める
            For intCNT = 0 To PD_SYSTEM_SETTING.sLinesCount - 1
                C_DGVMULTI.Rows.Add()
                intHeight = intHeight + C_DGVMULTI.Rows(intCNT).Height
            Next
            If C_DGVMULTI.RowCount > 0 Then
                ' After sLinesCount empty rows are added, the header is made 1.2 times a row's
                ' height.
                C_DGVMULTI.ColumnHeadersHeight = C_DGVMULTI.Rows(0).Height * 1.2
            End If

            ' Replaces the running sum with (rows + 1) times the first row's height plus header
            ' and menu; Rows(0) needs sLinesCount of at least one.
            intHeight = (C_DGVMULTI.RowCount + 1) * C_DGVMULTI.Rows(0).Height + C_DGVMULTI.ColumnHeadersHeight + Me.fncMenu.Height
        End With
        '操作できる幅と高さを超えたら、幅と高さを変える
        Dim intFormClientHeight As Integer = 0
        Dim intFormClientWidth As Integer = 0
        With FMMain
            ' The space left is FMMain's client area less its menu, status bar and scroll bar, and
            ' less how far this form sits below or right of that client origin.
            intFormClientHeight = .ClientSize.Height - .FncMenu.Height - .SbStatusBar.Height - SystemInformation.HorizontalScrollBarHeight - Me.Top + .PointToScreen(FMMain.ClientRectangle.Location()).Y
            intFormClientWidth = .ClientSize.Width - SystemInformation.VerticalScrollBarWidth - Me.Left + .PointToScreen(FMMain.ClientRectangle.Location()).X
        End With

        If intFormClientHeight < intHeight Then
            intHeight = intFormClientHeight
        End If
        If intFormClientWidth < intWidth Then
            intWidth = intFormClientWidth
        End If

        C_DGVMULTI.Refresh()
        ' A saved size in slot 999 wins when both values are nonzero; it sets the outer Size,
        ' while the computed one sets ClientSize.
        If PD_CARD_CONTROL(999).sREFERENCEHEIGHT = 0 OrElse PD_CARD_CONTROL(999).sREFERENCEWIDTH = 0 Then
            Me.ClientSize = New Size(intWidth, intHeight)
        Else
            Dim intxW As Integer
            Dim intxY As Integer
            intxW = PD_CARD_CONTROL(999).sREFERENCEWIDTH / PD_PIXELSMM_X
            intxY = PD_CARD_CONTROL(999).sREFERENCEHEIGHT / PD_PIXELSMM_Y
            Me.Size = New Size(intxW, intxY)
        End If
        AddHandler C_DGVMULTI.CellPainting, AddressOf Me.dgvMultiple_CellPainting
        AddHandler C_DGVMULTI.MouseUp, AddressOf Me.ctl_MouseUp
    End Sub
    ''' <summary>
    ''' F_Setting for intDataNo is read from SMMask; the text between its first "W" and first "I"
    ''' holds column widths as three-digit groups, so "W080120I" gives widths 80 and 120.
    ''' </summary>
    Private Sub S_LOAD_REFERENCE()
        Dim STR_Setting As String
        Dim LDTB_TEMP As New DataTable
        Const C_GRID = "dgvMultiGrid"
        Dim C_DGVMULTI As CS_DATAGRIDVIEW
        Dim isWidth As Integer = 0
        C_DGVMULTI = New CS_DATAGRIDVIEW
        Me.Text = "参照"
        PD_SQLWORK = "Select F_Setting From SMMask Where F_No=" & intDataNo
        STR_Setting = PF_EXECUTESCALAR(PD_SQLWORK, 0, False)
        Dim STR_col As String = Mid(STR_Setting, InStr(STR_Setting, "W") + 1, InStr(STR_Setting, "I") - InStr(STR_Setting, "W") - 1)

        C_DGVMULTI.Name = C_GRID
        C_DGVMULTI.EditMode = DataGridViewEditMode.EditOnEnter

        C_DGVMULTI.ReadOnly = True
        C_DGVMULTI.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders


        ' Rows come from PF_REFERENCE_TABLE for the same setting and are bound as the DataSource.
        LDTB_TEMP = BasForm.PF_REFERENCE_TABLE(STR_Setting)
        C_DGVMULTI.DataSource = LDTB_TEMP
        Me.Controls.Add(C_DGVMULTI)


        Try
            ' Headers become "項目" plus a 1-based number; if the width groups run out, CInt fails,
            ' the loop stops and the message box reports it, leaving the remaining columns at
            ' their default widths.
            For cnt As Integer = 0 To C_DGVMULTI.Columns.Count - 1 Step 1
                With C_DGVMULTI.Columns(cnt)
                    .HeaderText = "項目" & cnt + 1
                    .Width = CInt(Mid(STR_col, cnt * 3 + 1, 3))
                    isWidth = isWidth + .Width

                End With

            Next cnt
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

        With C_DGVMULTI
            'ヘッダー行高さの調節をする。
            .ColumnHeadersHeight = Me.FontHeight * 1.5
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .AllowUserToResizeColumns = False
            ' Summed column widths plus the row header, one pixel per column and the scroll bar.
            .Width = isWidth + .RowHeadersWidth + .ColumnCount + SystemInformation.VerticalScrollBarWidth
            ' The grid is 20 rows high, using the row template height when the table is empty.
            If .RowCount > 0 Then
                .Height = .Rows(0).Height * 20
            Else
                .Height = .RowTemplate.Height * 20
            End If
            AddHandler .MouseUp, AddressOf Me.ctl_MouseUp
        End With

    End Sub

    Private Sub dSCMultiple_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right '右クリック
                popMenu.Show(Cursor.Position)
        End Select
    End Sub

    ''' <summary>
    ''' Keeps the grid filling the client area, leaving room at the bottom for fncMenu only while
    ''' that menu is still on the form.
    ''' </summary>
    Private Sub dSCMultiple_Resize(sender As Object, e As EventArgs)
        If Me.Controls.ContainsKey(C_DGVMULTI) Then
            If Me.Controls.ContainsKey("fncMenu") Then
                CType(Me.Controls(C_DGVMULTI), CS_DATAGRIDVIEW).Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height - Me.fncMenu.Height)
            Else
                CType(Me.Controls(C_DGVMULTI), CS_DATAGRIDVIEW).Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height)

            End If
        End If
    End Sub
End Class
