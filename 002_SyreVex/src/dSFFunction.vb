' Implements a step-by-step dialog that builds the text stored in the F_Setting cell of
' csMskGrid's current row. Load splits the form's Tag, which holds the row's existing setting,
' into strOldFunc1 to strOldFunc5, then shows a function list read from the DspMessage XML.
' Picking an entry sets intFunction and the number of pages. Next_Button_Click and
' Return_Button_Click move intStep forward and back: each reads the page on screen into
' strFunction2 to strFunction5, disposes that page's panel and calls an S_RET_ builder, which
' creates the new page and reselects earlier values. CompletionButtonClick joins strFunction1 to
' strFunction5 into the cell. Every page lives in a panel named pnl1, with some later pages nested
' inside it as pnl2 to pnl4, and controls are looked up by name through that chain.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml
Imports System.Data
Imports System.Data.OleDb

''' <summary>
''' The buttons, the hint label and every page are created in code, at load and on each page change,
''' so each handler finds them by the name constants below and casts them to the control type it
''' expects; ToolTip1 is the only control used here that this code does not create.
''' </summary>
Public Class dSFFunction

#Region "定数定義"
    ''' <summary>
    ''' Names of the page panels. pnl1 holds the current page. Function 6 nests pnl2 in pnl1, pnl3
    ''' in pnl2 and pnl4 in pnl3, and function 8 nests pnl2 in pnl1, so disposing one panel also
    ''' removes every later page inside it, which is how Return_Button_Click steps back by one page
    ''' without rebuilding the earlier ones.
    ''' </summary>
    Private Const C_PANEL1 As String = "pnl1"
    Private Const C_PANEL2 As String = "pnl2"
    Private Const C_PANEL3 As String = "pnl3"
    Private Const C_PANEL4 As String = "pnl4"

    ''' <summary>
    ''' lstSENTAKU is the name of every first- and second-page selector: a ListView on some pages
    ''' and a CS_DATAGRIDVIEW on others. Each access therefore casts it to whichever type the
    ''' current intFunction and intStep have placed there; a cast to the other type would fail.
    ''' </summary>
    Private Const C_LISTSENTAKU As String = "lstSENTAKU"
    Private Const C_LISTFIELD As String = "lstFIELD"
    Private Const C_LISTFUNCTION As String = "lstFUNCTION"
    ''' <summary>
    ''' lstYUUBIN and lstADRESS belong to function 8. The first holds the single entry chosen on
    ''' page one. The second collects any number of entries on page two, and their order is the
    ''' order of the codes written.
    ''' </summary>
    Private Const C_LISTYUUBIN As String = "lstYUUBIN"
    Private Const C_LISTADRESS As String = "lstADRESS"
    ''' <summary>
    ''' The four footer buttons, laid out left to right in load order. Handlers switch Next and
    ''' Completion on and off by these names to show whether the page on screen can be left forward
    ''' or finished.
    ''' </summary>
    Private Const C_BUTTONRETURN As String = "btnRETURN"
    Private Const C_BUTTONNEXT As String = "btnNEXT"
    Private Const C_BUTTONCANCEL As String = "btnCANCEL"
    Private Const C_BUTTONCOMPLETION As String = "btnCOMPLETION"
    ''' <summary>
    ''' Hint label at the top of the form. Every page builder replaces its text with the Label node
    ''' for its function and page from the message XML.
    ''' </summary>
    Private Const C_HINTTEXT As String = "lblHint"

    '移動量と初期表示位置の定数
    Private Const C_INTCONTROLOUTSIDE As Integer = 10

    ''' <summary>
    ''' The single-entry lists of function 6, one per page. Each holds at most one item, whose
    ''' hidden second column is the field number written into the setting as three digits.
    ''' </summary>
    Private Const C_LISTYUBIN1 As String = "lstYubin1"
    Private Const C_LISTYUBIN2 As String = "lstYubin2"
    Private Const C_LISTYUBIN3 As String = "lstYubin3"
    Private Const C_LISTYUBIN4 As String = "lstYubin4"


#End Region

#Region "宣言（メンバー関数）"
    ''' <summary>
    ''' Title prefix built in Load. ListViewFunction, Next and Return append the function name and a
    ''' page counter such as 2/5 to it.
    ''' </summary>
    Dim strMyText As String = ""
    ''' <summary>
    ''' Number of pages of the chosen function, shown after the slash in the title. Only
    ''' ListViewFunction sets it.
    ''' </summary>
    Dim intFuncStep As Integer = 0
    ''' <summary>
    ''' Zero-based index of the page on screen; 0 is the function list. Next_Button_Click adds one
    ''' only when it runs to its end, so a failed check leaves the count unchanged.
    ''' Return_Button_Click always subtracts one.
    ''' </summary>
    Dim intStep As Integer = 0
    ''' <summary>
    ''' Index attribute of the chosen function-list entry, -1 until one is picked. Almost every
    ''' handler branches on it.
    ''' </summary>
    Dim intFunction As Integer = -1 '選択していない
    ''' <summary>
    ''' Parts of the result, joined in order by CompletionButtonClick. Part 1 is the function's Name
    ''' text and part 2 a three-digit number. Part 3 is a three-digit column count or a run of
    ''' three-digit field codes, part 4 a W-prefixed width string and part 5 an I-prefixed mapping
    ''' string.
    ''' </summary>
    Dim strFunction1 As String = ""
    Dim strFunction2 As String = ""
    Dim strFunction3 As String = ""
    Dim strFunction4 As String = ""
    Dim strFunction5 As String = ""

    ''' <summary>
    ''' The same five parts as parsed from the form's Tag in Load. Builders fall back to them when
    ''' the matching strFunction part is empty. Next clears them from the first part that differs
    ''' onward, so a saved value is restored only while the user keeps the same earlier choices.
    ''' </summary>
    Dim strOldFunc1 As String = ""
    Dim strOldFunc2 As String = ""
    Dim strOldFunc3 As String = ""
    Dim strOldFunc4 As String = ""
    Dim strOldFunc5 As String = ""

    ''' <summary>
    ''' Set on Next from the chosen row of function 11's outside list. The first is the data file
    ''' name that S_RET_OUTSIDE2 opens and the second the row's third column. The third is D_No,
    ''' empty, or a comma-separated column list that S_RET_OUTSIDE2 uses as the grid query.
    ''' </summary>
    Dim strOutsideMDB As String = ""
    Dim strOutsideField As String = ""
    Dim strOutsideSQL As String = ""
    Dim strFieldName As String = ""
    Dim sMsg As basXML.PD_XML_MSGBOX_TYPE

    ''' <summary>
    ''' Grid of the calling form. Only its current row's F_Setting cell is read and written, so the
    ''' caller must set this property, and the grid must have a current row, before Cancel or
    ''' Completion is pressed.
    ''' </summary>
    Public Property csMskGrid As CS_DATAGRIDVIEW = Nothing
#End Region

    ''' <summary>
    ''' Enables Next only when the selected columns are exactly the leading ones. With N columns
    ''' selected, it checks that columns 0 to N-1 are all selected; because only N are selected, no
    ''' later column can be. For example, a selection of columns 0 and 1 passes, while columns 0 and
    ''' 2 fails at column 1. Next stores only the count N, and S_RET_SANSYOU3 keeps columns from the
    ''' left, so the count alone must describe the selection.
    ''' </summary>
    Private Sub dgvView_SelectionChanged(sender As Object, e As EventArgs)
        Dim i As Integer = 0

        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
            If .SelectedColumns.Count > 0 Then
                i = .SelectedColumns.Count - 1
                For i = 0 To .SelectedColumns.Count - 1
                    If .Columns.Item(i).Selected = False Then
                        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
                        CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
                        Exit Sub
                    End If
                Next
                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
            Else
                ' No column is selected, so the page cannot be left forward.
                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
                CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
            End If
        End With


    End Sub

    ''' <summary>
    ''' Runs when a grid cell opens its editor. For combo cells it hooks SelectionChangeCommitted,
    ''' so a choice is checked as soon as it is committed rather than when the cell is left. The
    ''' grid reuses the same editing control across cells, so the handler is removed before it is
    ''' added again; otherwise every edit would add one more subscription and the check would run
    ''' several times per choice.
    ''' </summary>
    Private Sub dgvView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            Dim dgv As CS_DATAGRIDVIEW = DirectCast(sender, CS_DATAGRIDVIEW)
            Dim cmb As DataGridViewComboBoxEditingControl = DirectCast(e.Control, DataGridViewComboBoxEditingControl)

            'DataGridViewのCellValueChangedイベントハンドラを削除
            RemoveHandler cmb.SelectionChangeCommitted, AddressOf dgvView_CellValueChanged

            'DataGridViewのCellValueChangedイベントハンドラを追加
            AddHandler cmb.SelectionChangeCommitted, AddressOf dgvView_CellValueChanged

        End If

    End Sub

    ''' <summary>
    ''' Checks a reference choice in the mapping grid of functions 1, 11 and 12. The editing control
    ''' still holds the new choice, so its text is compared with the shown value of column 1 in
    ''' every row. A match means that reference already appears in the grid, and both buttons are
    ''' disabled until a different choice is made. An empty choice, or one without a match, enables
    ''' Completion, because the mapping page is the last page.
    ''' </summary>
    Private Sub dgvView_CellValueChanged(sender As Object, e As EventArgs)

        Select Case intFunction
            Case 1, 11, 12 '選択、外部、荷主参照
                Dim varNewValue As String ' 変更後の値

                Dim dgv As DataGridViewComboBoxEditingControl = DirectCast(sender, DataGridViewComboBoxEditingControl)
                Dim csDgv As CS_DATAGRIDVIEW = DirectCast(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)

                ' Text of the chosen combo item. The blank first item skips the duplicate search.
                varNewValue = dgv.SelectedItem.ToString

                If varNewValue <> "" Then 'じゃなくて過去に選択した項目であればキャンセル
                    With csDgv
                        For i As Integer = 0 To .Rows.Count - 1
                            ' VB compares a string with Nothing as it would with an empty string,
                            ' so rows whose column 1 shows nothing are skipped.
                            If csDgv.Rows(i).Cells(1).FormattedValue.ToString = Nothing Then Continue For

                            If .Rows(i).Cells(1).FormattedValue.ToString = varNewValue Then
                                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
                                CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
                                Exit Sub
                            End If
                        Next
                    End With
                End If
        End Select

        ' Reached when no row already shows the choice. Only Completion is offered from this page.
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = True


    End Sub

    ''' <summary>
    ''' Any column width change on the width page enables Next. S_RET_SANSYOU3 keeps Next disabled
    ''' when no widths were saved, so the user has to resize a column before moving on.
    ''' </summary>
    Private Sub dgvView_ColumnWidthChanged(sender As Object, e As EventArgs)
        Dim i As Integer = 0

        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
        CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False

    End Sub

    Private Sub dgvView_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim r As Rectangle = e.CellBounds
            r.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), _
                e.CellStyle.Font, r, e.CellStyle.ForeColor, _
                TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            e.Handled = True
        End If
    End Sub

#Region "ListView関数"
    Private Sub ListView_Function_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        'ListView・SelectedIndexChangedにすると起動時に反応してしまう
        ListViewFunction()
    End Sub

    ''' <summary>
    ''' Applies the selected function entry. It reads the Index attribute from the fourth column and
    ''' the Name from the second, then sets the page count and buttons. Functions 2, 3, 4, 5, 10, 14
    ''' and 15 have one page and get Completion at once; the rest get Next and 2, 3 or 5 pages. For
    ''' example, Index 6 gives intFuncStep 5 and a title ending in 1/5 while intStep is 0.
    ''' Return_Button_Click also calls it after rebuilding the list.
    ''' </summary>
    Private Sub ListViewFunction()
        If CType(Me.Controls(C_PANEL1).Controls(C_LISTFUNCTION), ListView).SelectedItems.Count > 0 Then
            Dim objItem As ListViewItem = CType(Me.Controls(C_PANEL1).Controls(C_LISTFUNCTION), ListView).SelectedItems(0)
            ' SubItems(3) is the Index attribute only because S_LISTFUNCTION_SET adds Name and
            ' ToolTip before it. An entry with only one of those nodes would put the Index at
            ' position 2 and break this lookup.
            intFunction = CInt(objItem.SubItems(3).Text)
            ' The Name text becomes the first part of the setting. Next_Button_Click compares it
            ' with strOldFunc1 to decide whether the saved parts still apply.
            strFunction1 = objItem.SubItems(1).Text
            Select Case intFunction
                Case 2, 3, 4, 5, 10, 14, 15
                    intFuncStep = 1
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = True
                Case Else
                    Select Case intFunction
                        Case 0, 7, 9
                            intFuncStep = 2
                        Case 1, 6, 11, 12, 13
                            intFuncStep = 5
                        ' Any other Index, such as 8, is given three pages.
                        Case Else
                            intFuncStep = 3
                    End Select
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
            End Select
            ' The counter shows intStep plus one, so the function list counts as page one.
            Me.Text = strMyText & " " & strFunction1 & "  " & (intStep + 1).ToString & "/" & intFuncStep
        End If
    End Sub

    ''' <summary>
    ''' Handles a row picked in the field list. Functions 7 and 9 finish on this page: the item
    ''' text, which is the one-based field number, is stored as three digits (12 becomes 012) and
    ''' Completion is offered. Functions 6 and 8 ignore a plain selection because their entries are
    ''' taken by double-click. Any other function only enables Next.
    ''' </summary>
    Private Sub ListView_FIELD_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        If CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).SelectedItems.Count > 0 Then
            Select Case intFunction
                Case 7, 9
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = True
                    strFunction2 = Format(CType(CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).SelectedItems.Item(0).Text, Integer), "000")
                Case 8, 6

                Case Else
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Handles a row picked in a lstSENTAKU ListView on a first page. Functions 0 and 13 finish
    ''' here: the row's number is kept as three digits and Completion is offered. The others need
    ''' further pages and get Next. The page builders attach this handler before they preselect a
    ''' saved row, so their own preselection runs this code too.
    ''' </summary>
    Private Sub ListView_SENTAKU_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs)
        If CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView).SelectedItems.Count > 0 Then
            Select Case intFunction
                Case 0, 13
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = True
                    ' CType to Integer then Format pads the number, so a row text of 5 becomes
                    ' 005.
                    strFunction2 = Format(CType(CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView).SelectedItems.Item(0).Text, Integer), "000")
                Case Else
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Copies a double-clicked field into the lists of functions 6 and 8. The copy swaps the
    ''' columns: its text is the field name, and its hidden second column is the field number, which
    ''' Next, Return and Completion read back. For function 6, the target list depends on intStep,
    ''' and the earlier lists are checked for the same name first. For function 8, page one replaces
    ''' its single entry and page two appends.
    ''' </summary>
    Private Sub ListView_FIELD_MouseDoublClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim bolExist As Boolean = False

        If CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).SelectedItems.Count > 0 Then
            Select Case intFunction
                Case 6, 8
                    Dim objListItem As New ListViewItem
                    With DirectCast(sender, ListView)
                        ' The item at the selected index is the selected item itself. Its second
                        ' column is the name taken from the fSFset grid.
                        objListItem.Text = .Items.Item(.SelectedItems.Item(0).Index).SubItems.Item(1).Text
                        objListItem.SubItems.Add(.Items.Item(.SelectedItems.Item(0).Index).Text)
                    End With

                    Select Case intFunction
                        Case 6 '郵便　1
                            '一つの項目が複数の郵便番号項目に重複して設定される可能性考えてチェックする
                            Select Case intStep
                                ' Page one of function 6 has no earlier list to check, so the
                                ' entry replaces any previous one and Next is offered.
                                Case 1
                                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView)
                                        .Items.Clear()
                                        .Items.Add(objListItem)
                                    End With
                                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False

                                Case 2  '漢字は郵便1のみ、カナは郵便２に設定
                                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView)
                                        If .Items.Count > 0 Then
                                            ' Compares the texts of the first subitems,
                                            ' which carry the displayed names, with the earlier
                                            ' lists' entries.
                                            If .Items(0).SubItems(0).Text = objListItem.SubItems(0).Text Then
                                                bolExist = True
                                                ' Exit Select leaves the Select on intStep, so the
                                                ' target list below is not filled; the Overlap
                                                ' message then follows.
                                                Exit Select
                                            End If
                                        End If
                                    End With
                                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2), ListView)
                                        .Items.Clear()
                                        .Items.Add(objListItem)
                                    End With

                                Case 3  '漢字は郵便1のみ、カナは郵便２に設定、郵便番号３は補助郵便番号に設定
                                    ' Compared against both earlier lists. A match in either stops
                                    ' before the third list is touched.
                                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView)
                                        If .Items.Count > 0 Then
                                            If .Items(0).SubItems(0).Text = objListItem.SubItems(0).Text Then
                                                bolExist = True
                                                Exit Select
                                            End If
                                        End If
                                    End With
                                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2), ListView)
                                        If .Items.Count > 0 Then
                                            If .Items(0).SubItems(0).Text = objListItem.SubItems(0).Text Then
                                                bolExist = True
                                                Exit Select
                                            End If
                                        End If
                                    End With
                                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_LISTYUBIN3), ListView)
                                        .Items.Clear()
                                        .Items.Add(objListItem)
                                    End With


                                Case 4  '漢字は郵便1のみ、カナは郵便２に設定、郵便番号３は補助郵便番号１、４は補助郵便番号２に設定
                                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView)
                                        If .Items.Count > 0 Then
                                            If .Items(0).SubItems(0).Text = objListItem.SubItems(0).Text Then
                                                bolExist = True
                                                Exit Select
                                            End If
                                        End If
                                    End With
                                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2), ListView)
                                        If .Items.Count > 0 Then
                                            If .Items(0).SubItems(0).Text = objListItem.SubItems(0).Text Then
                                                bolExist = True
                                                Exit Select
                                            End If
                                        End If
                                    End With
                                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_LISTYUBIN3), ListView)
                                        If .Items.Count > 0 Then
                                            If .Items(0).SubItems(0).Text = objListItem.SubItems(0).Text Then
                                                bolExist = True
                                                Exit Select
                                            End If
                                        End If
                                    End With

                                    ' Reached only when none of the three earlier lists holds the
                                    ' same name. The fourth list then takes the entry.
                                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_PANEL4).Controls(C_LISTYUBIN4), ListView)
                                        .Items.Clear()
                                        .Items.Add(objListItem)
                                    End With

                            End Select

                            ' A name already used by an earlier list shows the Overlap message
                            ' from the XML, and the lists stay as they were.
                            If bolExist Then
                                Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("6"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Overlap"))
                                Exit Sub
                            End If


                        Case 8 'カスタマバーコード
                            Select Case intStep
                                ' Function 8, page one: the single entry is replaced and Next is
                                ' offered.
                                Case 1
                                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUUBIN), ListView)
                                        .Items.Clear()
                                        .Items.Add(objListItem)
                                    End With
                                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
                                ' Page two appends without checking for duplicates, so a field can
                                ' appear more than once and then yields its code more than once.
                                ' Completion is offered as soon as one entry exists.
                                Case 2
                                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTADRESS), ListView)
                                        .Items.Add(objListItem)
                                    End With
                                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
                                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = True
                            End Select
                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Removes the double-clicked entry. It is hooked to lstYUUBIN, lstADRESS and the function 6
    ''' lists from the second onward. An emptied function 6 list is written as 000 by Next, Return
    ''' and Completion.
    ''' </summary>
    Private Sub ListView_ADRESS_MouseDoublClick(ByVal sender As Object, ByVal e As EventArgs)
        With CType(sender, ListView)
            'ListViewからアイテムを選択したインデックスを削除
            .Items.Remove(.SelectedItems.Item(0))
        End With


    End Sub

#End Region

#Region "Button関数"
    ''' <summary>
    ''' Shows the Cancel/Run message from the XML. Only when the answer is Yes is the current row's
    ''' F_Setting set to DBNull; any other answer leaves the cell alone. The dialog closes with
    ''' DialogResult.Cancel in both cases.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If MsgBoxResult.Yes = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & basXML.PF_XMLSTRING_INDEX("Cancel"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Run")) Then
            Dim i As Integer = csMskGrid.CurrentRow.Index
            csMskGrid.Rows(i).Cells("F_Setting").Value = DBNull.Value
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves one page forward. For function 6 it first reads the postal lists into strFunction2 and
    ''' strFunction3. Then, depending on the current page and function, it stores the page's choice,
    ''' disposes the page's panel and calls the builder of the next page. A failed source check, or
    ''' an empty function 8 list, exits before intStep changes.
    ''' </summary>
    Private Sub Next_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case intFunction
            Case 6 '郵便
                ' A list not on screen keeps the code saved when its step was left; from the function
                ' list every code starts again at "000".
                Dim strKeep As String = If(intStep > 0, strFunction3, "").PadRight(9, "0"c)
                ' The first postal list sits directly in pnl1, so ContainsKey is enough. On the
                ' function-list page it does not exist yet, and the number becomes 000.
                If Me.Controls(C_PANEL1).Controls.ContainsKey(C_LISTYUBIN1) Then
                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView)
                        If .Items.Count > 0 Then
                            ' The hidden second column holds the field number. Converting it to
                            ' Integer and formatting gives three digits, so 7 becomes 007.
                            strFunction2 = Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        Else
                            strFunction2 = "000"
                        End If
                    End With
                Else
                    strFunction2 = "000"
                End If

                ' The later lists are nested in pnl2 to pnl4, so a recursive Find is used. Example
                ' on page two: field 5 is in the second list and strKeep is 000012000 from an
                ' earlier visit. strFunction3 then becomes 005, then 005012 with the kept second
                ' slot, and finally 005012000.
                If Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN2, True).Length > 0 Then
                    With CType(Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN2, True)(0), ListView)
                        If .Items.Count > 0 Then
                            strFunction3 = Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        Else
                            strFunction3 = "000"
                        End If
                    End With
                Else
                    ' The page for this slot is not on screen, so the first three characters of
                    ' the kept value are used.
                    strFunction3 = strKeep.Substring(0, 3)
                End If

                If Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN3, True).Length > 0 Then
                    With CType(Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN3, True)(0), ListView)
                        If .Items.Count > 0 Then
                            strFunction3 &= Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        Else
                            strFunction3 &= "000"
                        End If
                    End With

                Else
                    strFunction3 &= strKeep.Substring(3, 3)
                End If

                If Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN4, True).Length > 0 Then
                    With CType(Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN4, True)(0), ListView)
                        If .Items.Count > 0 Then
                            strFunction3 &= Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        Else
                            strFunction3 &= "000"
                        End If
                    End With
                Else
                    strFunction3 &= strKeep.Substring(6, 3)
                End If

        End Select

        Select Case intStep
            ' Leaving the function list. Functions 0 and 1 first confirm that their source query
            ' returns rows; if it returns none, a message is shown and the page stays.
            Case 0
                Select Case intFunction
                    Case 0
                        If S_CHK_SENTAKU() = False Then Exit Sub
                    Case 1
                        If S_CHK_SANSYOU() = False Then Exit Sub
                End Select
                ' The function list is disposed before the new page is built. Every builder adds a
                ' new panel named pnl1, and the lookups by that name must reach the new page.
                Me.Controls(C_PANEL1).Dispose()

                ' From here on there is a previous page to return to.
                CType(Me.Controls(C_BUTTONRETURN), Button).Enabled = True

                '機能が違っている場合は前の値を無効にする 2016.01.12
                If strFunction1 <> strOldFunc1 Then
                    strOldFunc1 = ""
                    strOldFunc2 = ""
                    strOldFunc3 = ""
                    strOldFunc4 = ""
                    strOldFunc5 = ""
                End If
                ' Builds page one of the chosen function. Functions 2, 3, 4, 5, 10, 14 and 15 get
                ' no page here; ListViewFunction leaves Next disabled for them and offers
                ' Completion instead.
                Select Case intFunction
                    Case 0 '選択　1-> (001) , 3
                        S_RET_SENTAKU()
                    Case 1 '参照　1-> (001) , -> (002),->(003),->(004),3,->(005)
                        S_RET_SANSYOU1()
                    Case 2 '氏名

                    Case 3 '法人

                    Case 4

                    Case 5

                    Case 6 'Ｙ郵便　1 -> (古)1
                        S_RET_YUUBIN1()
                    Case 7 '住所　1 -> (古)1
                        S_RET_JYUUSYO()
                    Case 8 'カスタマ　1 -> (古)1
                        S_RET_KASUTAMA1()
                    Case 9 'フリガナ　1 -> (古)1 ':(新)1
                        S_RET_FURIKANA()
                    Case 10

                    Case 11 '外部　1 -> (002) , 3
                        S_RET_OUTSIDE1()
                    Case 12 '荷主　1 -> (001) , 3
                        S_RET_NINUSHI1()
                    Case 13 '外部リンク ->001
                        S_RET_OUTLINK1()
                    Case 14

                    Case 15

                End Select
            ' Leaving page one.
            Case 1
                Select Case intFunction
                    Case 0 '選択

                    Case 1 '参照
                        ' Function 1: the selected row's number, as three digits, becomes the
                        ' second part before the list is disposed.
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView)
                            strFunction2 = Format(CType(.SelectedItems.Item(0).Text, Integer), "000")
                        End With
                        Me.Controls(C_PANEL1).Dispose()

                        ' A number other than the saved one drops the saved parts 2 to 5, so the
                        ' following pages do not restore columns, widths or mapping that belonged
                        ' to another source.
                        If strFunction2 <> strOldFunc2 Then
                            strOldFunc2 = ""
                            strOldFunc3 = ""
                            strOldFunc4 = ""
                            strOldFunc5 = ""
                        End If
                        S_RET_SANSYOU2()
                    Case 2 '氏名

                    Case 3 '法人

                    Case 4

                    Case 5

                    Case 6 'Ｙ郵便　1 -> (古)1
                        S_RET_YUUBIN2()
                    Case 7 '住所　1 -> (古)1

                    Case 8 'カスタマ
                        ' Function 8: the page-one entry gives the number. An empty list exits
                        ' without moving on, so the page stays. The panel is kept because page two
                        ' nests inside it.
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUUBIN), ListView)
                            If .Items.Count = 0 Then Exit Sub
                            strFunction2 = Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                            .SelectedItems.Clear()
                        End With

                        If strFunction2 <> strOldFunc2 Then
                            strOldFunc2 = ""
                            strOldFunc3 = ""
                            strOldFunc4 = ""
                            strOldFunc5 = ""
                        End If
                        S_RET_KASUTAMA2()
                    Case 9 'フリガナ

                    Case 10

                    ' Function 11: besides the number, the hidden columns of the chosen row give
                    ' the data file, a field and the column query that S_RET_OUTSIDE2 uses.
                    Case 11 '外部
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView)
                            strFunction2 = Format(CType(.SelectedItems.Item(0).Text, Integer), "000")
                            strOutsideMDB = .SelectedItems.Item(0).SubItems.Item(1).Text
                            strOutsideField = .SelectedItems.Item(0).SubItems.Item(2).Text
                            strOutsideSQL = .SelectedItems.Item(0).SubItems.Item(3).Text
                        End With
                        Me.Controls(C_PANEL1).Dispose()

                        If strFunction2 <> strOldFunc2 Then
                            strOldFunc2 = ""
                            strOldFunc3 = ""
                            strOldFunc4 = ""
                            strOldFunc5 = ""
                        End If
                        S_RET_OUTSIDE2()
                    Case 12 '荷主
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView)
                            strFunction2 = Format(CType(.SelectedItems.Item(0).Text, Integer), "000")
                        End With
                        Me.Controls(C_PANEL1).Dispose()

                        If strFunction2 <> strOldFunc2 Then
                            strOldFunc2 = ""
                            strOldFunc3 = ""
                            strOldFunc4 = ""
                            strOldFunc5 = ""
                        End If
                        S_RET_NINUSHI2()
                End Select
            ' Leaving page two.
            Case 2
                Select Case intFunction
                    Case 0

                    Case 1, 11, 12 '参照
                        ' The selected columns are the leading ones, as dgvView_SelectionChanged
                        ' requires, so their count alone records the choice; four columns give
                        ' 004. The grid is not disposed, because S_RET_SANSYOU3 reshapes it in
                        ' place.
                        strFunction3 = Format(CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW).SelectedColumns.Count, "000")

                        S_RET_SANSYOU3()
                    Case 2 '氏名

                    Case 3 '法人

                    Case 4

                    Case 5

                    Case 6 'Ｙ郵便　1 -> (古)1
                        S_RET_YUUBIN3()
                    Case 7 '住所　1 -> (古)1

                    Case 8 'カスタマ
                        ' Function 8 reads its number again and rebuilds the address page.
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUUBIN), ListView)
                            strFunction2 = Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        End With
                        S_RET_KASUTAMA2()

                    Case 9 'フリガナ

                    Case 10

                End Select
            ' Leaving page three.
            Case 3
                Select Case intFunction
                    Case 0

                    Case 1, 11, 12 '参照   '列幅指定
                        ' Width string: a W, then three digits for each column except the last,
                        ' which S_RET_SANSYOU3 made the blank trailing column. Widths above 999
                        ' are capped so each stays three digits long. For example, widths 80 and
                        ' 1200 give W080999.
                        strFunction4 = "W"
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                            For i As Integer = 0 To .ColumnCount - 2
                                If .Columns(i).Width > 999 Then
                                    strFunction4 &= "999"
                                Else
                                    strFunction4 &= .Columns(i).Width.ToString("000")
                                End If
                            Next
                        End With
                        Me.Controls(C_PANEL1).Dispose()

                        S_RET_SANSYOU4()
                    Case 2 '氏名

                    Case 3 '法人

                    Case 4

                    Case 5

                    Case 6 'Ｙ郵便　1 -> (古)1
                        S_RET_YUUBIN4()
                    Case 7 '住所　1 -> (古)1

                    Case 8 'カスタマ
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUUBIN), ListView)
                            strFunction2 = Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        End With
                        S_RET_KASUTAMA2()

                    Case 9 'フリガナ

                    Case 10

                End Select
        End Select

        ' Reached only when no branch exited early. The title then shows the new page, for example
        ' 3/5 after leaving page two.
        intStep += 1
        Me.Text = strMyText & " " & strFunction1 & "  " & (intStep + 1).ToString & "/" & intFuncStep
    End Sub

    ''' <summary>
    ''' Moves one page back. It reads the current page the way Next does, so going back and then
    ''' forward again restores what was entered. It then disposes that page, rebuilds or re-enables
    ''' the previous one and decrements intStep. Function 6 steps back by disposing only the
    ''' innermost nested panel, which keeps the earlier lists on screen.
    ''' </summary>
    Private Sub Return_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer = 0
        Dim bolExist As Boolean = False
        Dim strSearch As String = ""

        Select Case intFunction
            Case 6 '郵便
                ' A list not on screen keeps the code saved when its step was left; from the function
                ' list every code starts again at "000".
                Dim strKeep As String = If(intStep > 0, strFunction3, "").PadRight(9, "0"c)
                ' Same collection as at the start of Next_Button_Click. The lists of the page
                ' being left are read before their panel is disposed below.
                If Me.Controls(C_PANEL1).Controls.ContainsKey(C_LISTYUBIN1) Then
                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView)
                        If .Items.Count > 0 Then
                            strFunction2 = Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        Else
                            strFunction2 = "000"
                        End If
                    End With
                Else
                    strFunction2 = "000"
                End If

                If Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN2, True).Length > 0 Then
                    With CType(Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN2, True)(0), ListView)
                        If .Items.Count > 0 Then
                            strFunction3 = Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        Else
                            strFunction3 = "000"
                        End If
                    End With
                Else
                    strFunction3 = strKeep.Substring(0, 3)
                End If

                If Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN3, True).Length > 0 Then
                    With CType(Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN3, True)(0), ListView)
                        If .Items.Count > 0 Then
                            strFunction3 &= Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        Else
                            strFunction3 &= "000"
                        End If
                    End With

                Else
                    strFunction3 &= strKeep.Substring(3, 3)
                End If

                If Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN4, True).Length > 0 Then
                    With CType(Me.Controls(C_PANEL1).Controls.Find(C_LISTYUBIN4, True)(0), ListView)
                        If .Items.Count > 0 Then
                            strFunction3 &= Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                        Else
                            strFunction3 &= "000"
                        End If
                    End With
                Else
                    strFunction3 &= strKeep.Substring(6, 3)
                End If
        End Select

        Select Case intStep
            ' Back to the function list from page one.
            Case 1
                Select Case intFunction
                    Case 0

                    Case 1 '選択、外部、荷主参照 すでに選択してある項目を取得しておく
                        ' The current selection is kept so that the page-one builder reselects it
                        ' when the user comes forward again. With no selection, the earlier value
                        ' stays.
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView)
                            If .SelectedItems.Count > 0 Then
                                strFunction2 = Format(CType(.SelectedItems.Item(0).Text, Integer), "000")
                            End If
                        End With
                    Case 11, 12 '選択、外部、荷主参照 すでに選択してある項目を取得しておく
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView)
                            If .SelectedItems.Count > 0 Then
                                strFunction2 = Format(CType(.SelectedItems.Item(0).Text, Integer), "000")
                            End If
                        End With
                    Case 8 '選択、外部、荷主参照 すでに選択してある項目を取得しておく
                        ' Function 8 keeps the field in its page-one list, if any.
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUUBIN), ListView)
                            If .Items.Count > 0 Then
                                strFunction2 = Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                            End If
                        End With
                End Select

                ' The page is disposed and the function list is rebuilt from the XML. The entry
                ' whose Index attribute equals intFunction is then selected, and the list gets
                ' focus.
                Me.Controls(C_PANEL1).Dispose()
                S_LISTFUNCTION_SET()

                With CType(Me.Controls(C_PANEL1).Controls(C_LISTFUNCTION), ListView)
                    For i = 0 To .Items.Count - 1
                        If CType(.Items.Item(i).SubItems.Item(3).Text, Integer) = intFunction Then
                            .Items.Item(i).Selected = True
                            Exit For
                        End If
                    Next
                    CType(Me.Controls(C_PANEL1).Controls(C_LISTFUNCTION), ListView).Select()
                End With

                ' Called directly to restore the page count, buttons and strFunction1 of the
                ' chosen entry. The selection above may already have done the same through the
                ' selection handler.
                ListViewFunction()
                ' The function list is the first page, so there is nothing to go back to.
                CType(Me.Controls(C_BUTTONRETURN), Button).Enabled = False

            ' Back from page two.
            Case 2
                Select Case intFunction
                    Case 0

                    Case 1, 11, 12 '選択、外部、荷主参照
                        ' The number of selected columns is kept so that the grid, rebuilt later
                        ' by S_RET_SANSYOU2, reselects the same leading columns.
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                            If .SelectedColumns.Count > 0 Then
                                strFunction3 = .SelectedColumns.Count.ToString("000")
                            End If
                        End With

                        Me.Controls(C_PANEL1).Dispose()

                        '前に戻った場合整合性の関係で再度セットする必要がある。
                        Select Case intFunction
                            Case 1
                                S_RET_SANSYOU1()
                            Case 11
                                S_RET_OUTSIDE1()
                            Case 12
                                S_RET_NINUSHI1()
                        End Select
                    ' Function 8: the address entries are kept as a run of three-digit codes, for
                    ' example 004011 for fields 4 and 11, but only while the list is not empty.
                    ' Only pnl2 is disposed, so the field list and the page-one entry remain.
                    Case 8 'カスタマ
                        'ListView の複数郵便番号設定 2015.06.19
                        With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTADRESS), ListView)
                            If .Items.Count > 0 Then
                                strFunction3 = ""
                                For i = 0 To .Items.Count - 1
                                    strFunction3 &= Format(CType(.Items.Item(i).SubItems.Item(1).Text, Integer), "000")
                                Next
                                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                                CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
                            End If
                        End With

                        Me.Controls(C_PANEL1).Controls(C_PANEL2).Dispose()
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
                            .SelectedItems.Clear()
                            '選択項目が見える位置まで移動する
                            .Items.Item(.FindItemWithText(CInt(strFunction2).ToString()).Index).Selected = True
                            .Select()
                        End With
                        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("8"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

                    ' Function 6, back from page two: disposing pnl2 removes the second list and
                    ' any later page. The first list is enabled again so its entry can be changed.
                    Case 6 '郵便
                        '選択を外してリターンする！
                        '入力してある項目も削除した方が良い
                        Me.Controls(C_PANEL1).Controls(C_PANEL2).Dispose()
                        Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1).Enabled = True
                        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("6"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText
                        '新規で郵便が登録されている場合
                        If 0 < CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView).Items.Count Then
                            With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
                                ' The selection handler is detached while the field list's
                                ' selection is reset to the first list's field, and attached again
                                ' afterwards, so this selection made in code does not run
                                ' ListView_FIELD_ItemSelectionChanged.
                                RemoveHandler CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).ItemSelectionChanged, AddressOf ListView_FIELD_ItemSelectionChanged
                                .SelectedItems.Clear()
                                Dim itm = .FindItemWithText(CType(CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView).Items.Item(0).SubItems.Item(1).Text, Integer).ToString())
                                If itm IsNot Nothing Then
                                    .Items(itm.Index).Selected = True
                                End If
                                AddHandler CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).ItemSelectionChanged, AddressOf ListView_FIELD_ItemSelectionChanged
                                .Focus()
                            End With
                        End If
                    Case 7

                    Case 9

                    Case 10

                End Select
                ' Pages two and later always have both a previous page and a way forward.
                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                CType(Me.Controls(C_BUTTONRETURN), Button).Enabled = True
            ' Back from page three.
            Case 3
                Select Case intFunction
                    Case 0

                    Case 1, 11, 12
                        'MASKGRIDより設定する

                        strFunction4 = "W"
                        ' Same width encoding as in Next, so widths set on this page are not lost
                        ' when the user returns to it.
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                            For i = 0 To .ColumnCount - 2
                                If .Columns(i).Width > 999 Then
                                    strFunction4 &= "999"
                                Else
                                    strFunction4 &= .Columns(i).Width.ToString("000")
                                End If
                            Next
                        End With

                        Me.Controls(C_PANEL1).Dispose()

                        '前に戻った場合整合性の関係で再度セットする必要がある。
                        Select Case intFunction
                            ' Rebuilding the column-selection grid reselects the leading columns
                            ' from strFunction3.
                            Case 1
                                S_RET_SANSYOU2()
                            Case 11
                                S_RET_OUTSIDE2()
                            Case 12
                                S_RET_NINUSHI2()
                        End Select

                    Case 2 '氏名

                    Case 3 '法人

                    Case 4

                    Case 5

                    ' Function 6, back from page three: pnl3 and everything in it are removed, and
                    ' the second list becomes editable again.
                    Case 6 '郵便
                        '選択を外してリターンする！
                        '入力してある項目も削除した方が良い
                        Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Dispose()
                        Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2).Enabled = True
                        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("6"), "Label" & basXML.PF_XMLSTRING_INDEX("2")).InnerText
                        '新規で郵便が登録されている場合
                        If 0 < CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2), ListView).Items.Count Then
                            With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
                                RemoveHandler CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).ItemSelectionChanged, AddressOf ListView_FIELD_ItemSelectionChanged
                                .SelectedItems.Clear()
                                Dim itm = .FindItemWithText(CType(CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2), ListView).Items.Item(0).SubItems.Item(1).Text, Integer).ToString())
                                If itm IsNot Nothing Then
                                    .Items(itm.Index).Selected = True
                                End If
                                AddHandler CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).ItemSelectionChanged, AddressOf ListView_FIELD_ItemSelectionChanged
                                .Focus()
                            End With
                        End If
                    Case 7

                    Case 9

                    Case 10

                End Select

                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                CType(Me.Controls(C_BUTTONRETURN), Button).Enabled = True
            ' Back from page four.
            Case 4
                Select Case intFunction
                    Case 0

                    Case 1, 11, 12
                        'MASKGRIDより設定する
                        '項目名／結合して格納
                        '2014.07.01追加
                        strFunction5 = "I"
                        ' The mapping rows are encoded into strFunction5 before the grid is
                        ' disposed, so the same mapping is restored on the way forward.
                        With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                            ' Same "I" layout as in CompletionButtonClick; the first matching row
                            ' is taken.
                            For i = 0 To CType(.Columns.Item(1), DataGridViewComboBoxColumn).Items.Count - 1
                                If CType(.Columns.Item(1), DataGridViewComboBoxColumn).Items.Item(i).ToString <> "" Then
                                    strSearch = CType(.Columns.Item(1), DataGridViewComboBoxColumn).Items.Item(i).ToString
                                    bolExist = False

                                    For k As Integer = 0 To .Rows.Count - 1
                                        If .Rows(k).Cells(1).FormattedValue.ToString = strSearch Then
                                            strFunction5 &= (k + 1).ToString("000")
                                            bolExist = True
                                            Exit For
                                        End If
                                    Next
                                    If bolExist = False Then
                                        strFunction5 &= "000"
                                    End If
                                End If
                            Next
                        End With

                        Me.Controls(C_PANEL1).Dispose()
                        '前に戻った場合整合性の関係で再度セットする必要がある。
                        Select Case intFunction
                            Case 1
                                ' Returning to the width page needs two steps. S_RET_SANSYOU2
                                ' rebuilds the grid from the database with the saved leading
                                ' columns selected. S_RET_SANSYOU3 then trims it and applies the
                                ' widths from strFunction4 again.
                                S_RET_SANSYOU2()
                                S_RET_SANSYOU3()
                            Case 11
                                S_RET_OUTSIDE2()
                                S_RET_SANSYOU3()
                            Case 12
                                S_RET_NINUSHI2()
                                S_RET_SANSYOU3()
                        End Select

                    Case 2 '氏名

                    Case 3 '法人

                    Case 4

                    Case 5

                    Case 6 '郵便

                        ' Function 6, back from page four: pnl4 is disposed, the third list is
                        ' enabled again, and Completion is withdrawn because only the last page
                        ' offers it.
                        Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_PANEL4).Dispose()
                        Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_LISTYUBIN3).Enabled = True
                        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("6"), "Label" & basXML.PF_XMLSTRING_INDEX("3")).InnerText
                        CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
                        '新規で郵便が登録されている場合
                        If 0 < CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_LISTYUBIN3), ListView).Items.Count Then
                            With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
                                RemoveHandler CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).ItemSelectionChanged, AddressOf ListView_FIELD_ItemSelectionChanged
                                .SelectedItems.Clear()
                                Dim itm = .FindItemWithText(CType(CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_LISTYUBIN3), ListView).Items.Item(0).SubItems.Item(1).Text, Integer).ToString())
                                If itm IsNot Nothing Then
                                    .Items(itm.Index).Selected = True
                                End If
                                AddHandler CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).ItemSelectionChanged, AddressOf ListView_FIELD_ItemSelectionChanged
                                .Focus()
                            End With
                        End If
                    Case 7

                    Case 9

                    Case 10

                End Select

                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                CType(Me.Controls(C_BUTTONRETURN), Button).Enabled = True

        End Select

        ' The title drops back one page, for example from 4/5 to 3/5.
        intStep -= 1
        Me.Text = strMyText & " " & strFunction1 & "  " & (intStep + 1).ToString & "/" & intFuncStep

    End Sub

    Private Sub Completion_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The work is done in CompletionButtonClick.
        Call CompletionButtonClick()
    End Sub

    ''' <summary>
    ''' Finishes the dialog. It fills in the last parts from the page on screen, writes the joined
    ''' strFunction1 to strFunction5 into the current row's F_Setting, puts that cell into edit mode
    ''' and closes. Parts a function never set add nothing. For example, function 7 with the other
    ''' parts empty writes its name followed by the three-digit field number.
    ''' </summary>
    Private Sub CompletionButtonClick()
        Dim i As Integer = 0
        Dim bolExist As Boolean = False
        Dim strSearch As String = Nothing
        Dim intRow As Integer = csMskGrid.CurrentRow.Index
        Dim strSetting As String = Nothing

        Select Case intFunction
            Case 0

            Case 1, 11, 12
                'MASKGRIDより設定する
                '項目名／結合して格納
                '2014.07.01追加
                strFunction5 = "I"

                With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                    For i = 0 To CType(.Columns.Item(1), DataGridViewComboBoxColumn).Items.Count - 1
                        If CType(.Columns.Item(1), DataGridViewComboBoxColumn).Items.Item(i).ToString <> "" Then
                            strSearch = CType(.Columns.Item(1), DataGridViewComboBoxColumn).Items.Item(i).ToString
                            bolExist = False

                            For k As Integer = 0 To .Rows.Count - 1
                                If .Rows(k).Cells(1).FormattedValue.ToString = strSearch Then
                                    strFunction5 &= (k + 1).ToString("000")
                                    bolExist = True
                                    Exit For
                                End If
                            Next
                            If bolExist = False Then
                                strFunction5 &= "000"
                            End If
                        End If
                    Next
                End With
            Case 2 '氏名

            Case 3 '法人

            Case 4

            Case 5

            ' Function 6: the first list gives strFunction2, which keeps its earlier value if the
            ' list is empty. The other three lists give nine digits, with 000 for an empty list.
            ' These lookups go straight to the nested lists, so they rely on the last postal page
            ' having been built, which is the page where Completion is enabled.
            Case 6 '郵便
                Dim strTmp As String = "" '3位ずつ連結

                With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView)
                    If .Items.Count > 0 Then
                        strFunction2 = Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                    End If
                End With
                With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2), ListView)
                    If .Items.Count > 0 Then
                        strTmp &= Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                    Else
                        strTmp &= "000"
                    End If
                End With

                With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_LISTYUBIN3), ListView)
                    If .Items.Count > 0 Then
                        strTmp &= Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                    Else
                        strTmp &= "000"
                    End If
                End With
                With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_PANEL4).Controls(C_LISTYUBIN4), ListView)
                    If .Items.Count > 0 Then
                        strTmp &= Format(CType(.Items.Item(0).SubItems.Item(1).Text, Integer), "000")
                    Else
                        strTmp &= "000"
                    End If
                End With

                ' Any text in strFunction5 is placed before the nine digits. strFunction5 is then
                ' cleared so it is not appended a second time at the end.
                strFunction3 = strFunction5 & strTmp
                strFunction5 = ""


            Case 7

            ' Function 8: every address entry in list order, three digits each. An empty list
            ' leaves the part empty.
            Case 8 'カスタマ
                'ListView の複数郵便番号設定 2015.06.19
                With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTADRESS), ListView)
                    strFunction3 = ""
                    For i = 0 To .Items.Count - 1
                        strFunction3 &= Format(CType(.Items.Item(i).SubItems.Item(1).Text, Integer), "000")
                    Next
                End With

            Case 9

            Case 10

            ' Function 13 merges with an existing setting. An empty cell, or one equal to the new
            ' name and number, is simply overwritten. A cell that already contains the new value
            ' is kept whole by moving it into strFunction1. Otherwise, if the cell holds a setting
            ' starting 外部 whose PD_DATATABLE_OUTSIDE row has the same OutsideSQL as the new
            ' choice, and it has fewer than nine comma-separated entries, the user is asked
            ' whether to append the new value after a comma.
            Case 13
                ' DBNull becomes an empty string here, and the comparison with Nothing treats that
                ' as no setting.
                strSetting = csMskGrid.Rows(intRow).Cells("F_Setting").Value.ToString
                'strFunction1,2はLINK 2015.9.14
                If Nothing <> strSetting Then
                    If Not strSetting = strFunction1 & strFunction2 Then
                        If strSetting.IndexOf(strFunction1 & strFunction2) > -1 Then
                            strFunction1 = strSetting
                            strFunction2 = Nothing
                        Else
                            If -1 < strSetting.IndexOf("外部") Then
                                ' The three characters after the two-character prefix are the
                                ' outside number, for example 003 in a setting starting 外部003.
                                Dim i1 As Integer = CInt(strSetting.Substring(2, 3))
                                Dim rowA As DataRow() = BasConst.PD_DATATABLE_OUTSIDE.Select("OutsideNo='" & i1.ToString & "'")
                                If Not rowA.Length = 0 Then
                                    Dim rowB As DataRow() = BasConst.PD_DATATABLE_OUTSIDE.Select("OutsideNo='" & CInt(strFunction2).ToString & "'")
                                    If rowA(0)("OutsideSQL").ToString = rowB(0)("OutsideSQL").ToString Then
                                        ' At most eight entries before appending, so a merged
                                        ' setting holds up to nine.
                                        If strSetting.Split(","c).Length < 9 Then
                                            'msgに含める
                                            If MsgBoxResult.Yes = basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & basXML.PF_XMLSTRING_INDEX("Completion"), "MsgBox" & basXML.PF_XMLSTRING_INDEX("Link")) Then
                                                'F_Seting追加
                                                strSetting &= "," & strFunction1 & strFunction2
                                                ' The merged text replaces the name and the number
                                                ' is cleared, so the write below stores the merged
                                                ' text as it is.
                                                strFunction1 = strSetting
                                                strFunction2 = Nothing
                                            End If
                                            '変更する場合在のF_Settingを取得して追加する。

                                        End If
                                    End If
                                End If


                            End If
                        End If
                    End If

                End If

        End Select
        ' The five parts are joined without separators. Example: name, 007, 002, W080120 and
        ' I002001 are written as name007002W080120I002001, which is the layout Load parses from
        ' the Tag.
        csMskGrid.Rows(intRow).Cells("F_Setting").Value = strFunction1 & strFunction2 & strFunction3 & strFunction4 & strFunction5
        ' The written cell becomes current, and BeginEdit(False) opens it for editing without
        ' selecting its text.
        csMskGrid.CurrentCell = csMskGrid("F_Setting", intRow)
        csMskGrid.BeginEdit(False)
        ' Completion also closes with DialogResult.Cancel. The result travels in the cell, not in
        ' the dialog result.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "項目名選択"
    ''' <summary>
    ''' Returns whether the SentakuList Source query, run against _hojyo.mdb in the data folder,
    ''' yields any row; with none it shows the SentakuNothing message. Fill opens and closes the
    ''' connection itself, so only disposal is needed afterwards. Next calls this before
    ''' S_RET_SENTAKU, which runs the same query and needs at least one item to measure its list
    ''' height.
    ''' </summary>
    Private Function S_CHK_SENTAKU() As Boolean
        S_CHK_SENTAKU = False

        Dim connectionStringHojyo As String = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & BasConst.PD_SYSTEM_SETTING.sDataFolder & "_hojyo.mdb"
        Dim connectionHojyo As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection(connectionStringHojyo)

        BasConst.PD_SQLWORK = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("SentakuList"), "Source").Item(0).InnerText
        Dim dataAdapterHojyo As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, connectionHojyo)
        Dim dataTableHojyo As DataTable = New DataTable
        dataAdapterHojyo.Fill(dataTableHojyo)

        If dataTableHojyo.Rows.Count = 0 Then
            Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "MsgBox" & basXML.PF_XMLSTRING_INDEX("SentakuNothing"))
            S_CHK_SENTAKU = False
        Else
            S_CHK_SENTAKU = True
        End If

        dataTableHojyo.Dispose()
        dataAdapterHojyo.Dispose()
        connectionHojyo.Close()
        connectionHojyo.Dispose()

    End Function

    ''' <summary>
    ''' Builds page one of function 0: a list of the SentakuList rows, with the number in the first
    ''' column and the name in the second. Column titles and widths come from the XML Field nodes,
    ''' each width being what PF_FORM_STRINGSIZE gives for the Digit value and the form font. The
    ''' list is sized to show Count rows, and the saved number is reselected. The selection handler
    ''' then stores it and offers Completion.
    ''' </summary>
    Private Sub S_RET_SENTAKU()
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("0"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

        Dim pnl As New Panel
        pnl.Name = C_PANEL1 'gsFunctionPanel1
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls.Add(pnl)

        Dim objList As New ListView
        Dim nodCount As Integer = CType(basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView", "Count").InnerText, Integer)


        Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

        Dim intC1 As Integer = 0
        Dim intC2 As Integer = 0
        Dim intDigit As Integer = 0
        Dim strTitle As String = ""

        Dim nodeChildNodes As System.Xml.XmlNodeList
        With objList
            .Font = Me.Font
            .Name = C_LISTSENTAKU
            .Top = objLabel.Top + objLabel.Height + C_INTCONTROLOUTSIDE
            .Left = C_INTCONTROLOUTSIDE
            .Width = ClientSize.Width - objLabel.Left - C_INTCONTROLOUTSIDE
            .FullRowSelect = True
            '表示モードで変わる
            .View = View.Details
            .BackColor = Color.LightYellow
            .ShowItemToolTips = True

            nodeChildNodes = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("SentakuList"), "Field")

            ' strTitle and intDigit are not reset for each Field, so a Field that lacks a Text or
            ' Digit node keeps the previous Field's value.
            For intC1 = 0 To nodeChildNodes.Count - 1
                For intC2 = 0 To nodeChildNodes(intC1).ChildNodes.Count - 1
                    Select Case nodeChildNodes(intC1).ChildNodes(intC2).Name
                        Case "Text"
                            strTitle = nodeChildNodes(intC1).ChildNodes(intC2).InnerText
                        Case "Digit"
                            intDigit = CInt(nodeChildNodes(intC1).ChildNodes(intC2).InnerText)
                    End Select
                Next
                .Columns.Add(strTitle, BasForm.PF_FORM_STRINGSIZE(Me, Me.Font, intDigit).Width)
            Next

        End With

        pnl.Controls.Add(objList)

        ' Attached before the rows are filled and preselected, so the preselection below runs it.
        AddHandler objList.ItemSelectionChanged, AddressOf ListView_SENTAKU_ItemSelectionChanged

        Dim connectionStringHojyo As String = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & BasConst.PD_SYSTEM_SETTING.sDataFolder & "_hojyo.mdb"
        Dim connectionHojyo As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection(connectionStringHojyo)

        BasConst.PD_SQLWORK = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("SentakuList"), "Source").Item(0).InnerText
        Dim dataAdapterHojyo As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, connectionHojyo)
        Dim dataTableHojyo As DataTable = New DataTable
        dataAdapterHojyo.Fill(dataTableHojyo)

        Dim objListItem As ListViewItem
        For intC1 = 0 To dataTableHojyo.Rows.Count - 1
            objListItem = New ListViewItem
            With objListItem
                .Text = dataTableHojyo.Rows(intC1).Item(0).ToString
                .SubItems.Add(dataTableHojyo.Rows(intC1).Item(1).ToString)
            End With
            objList.Items.Add(objListItem)
        Next

        ' The last item's rectangle gives the row height, and Count rows of it set the visible
        ' height. This needs at least one item, which the check in Next confirms beforehand.
        Dim itemBounds As Rectangle = objList.GetItemRect(objList.Items.Count - 1)
        objList.ClientSize = New System.Drawing.Size(objList.ClientSize.Width, itemBounds.Height * nodCount)


        ' SendToBack moves the docked panel behind the label and buttons that sit directly on the
        ' form.
        pnl.SendToBack()
        CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        'リターン処理用
        If strOldFunc2 <> "" Then
            ' FindItemWithText matches items whose text begins with the given text, so the saved
            ' 012 is looked up as 12.
            Dim lvi = objList.FindItemWithText(CInt(strOldFunc2).ToString())
            If lvi IsNot Nothing Then
                objList.Items(lvi.Index).Selected = True
            End If
        End If
    End Sub
    '2016.06.12 ファイルアクセス方法の変更
    Private Sub S_RET_NINUSHI1()
        ' Builds page one of function 12 from the NinushiList Item nodes of the XML rather than
        ' from a database: the Index attribute becomes the row number and the first child's text
        ' the name. The saved number, taken from strFunction2 or else strOldFunc2, is reselected,
        ' and Next is enabled only when a row with that number exists.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("12"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

        Dim pnl As New Panel
        pnl.Name = C_PANEL1 'gsFunctionPanel1
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls.Add(pnl)

        Dim objList As New ListView
        Dim nodCount As Integer = CType(basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView", "Count").InnerText, Integer)

        Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

        Dim intC1 As Integer = 0
        Dim intC2 As Integer = 0
        Dim intDigit As Integer = 0
        Dim strTitle As String = ""

        Dim nodeChildNodes As System.Xml.XmlNodeList
        With objList
            .Font = Me.Font
            .Name = C_LISTSENTAKU
            .Top = objLabel.Top + objLabel.Height + C_INTCONTROLOUTSIDE
            .Left = C_INTCONTROLOUTSIDE
            .Width = ClientSize.Width - C_INTCONTROLOUTSIDE
            .FullRowSelect = True
            '表示モードで変わる
            .View = View.Details
            .BackColor = Color.LightYellow
            .ShowItemToolTips = True

            nodeChildNodes = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("NinushiList"), "Field")

            For intC1 = 0 To nodeChildNodes.Count - 1
                For intC2 = 0 To nodeChildNodes(intC1).ChildNodes.Count - 1
                    Select Case nodeChildNodes(intC1).ChildNodes(intC2).Name
                        Case "Text"
                            strTitle = nodeChildNodes(intC1).ChildNodes(intC2).InnerText
                        Case "Digit"
                            intDigit = CInt(nodeChildNodes(intC1).ChildNodes(intC2).InnerText)
                    End Select
                Next
                .Columns.Add(strTitle, BasForm.PF_FORM_STRINGSIZE(Me, Me.Font, intDigit).Width)
            Next

        End With

        pnl.Controls.Add(objList)

        AddHandler objList.ItemSelectionChanged, AddressOf ListView_SENTAKU_ItemSelectionChanged

        Dim nodeItems As System.Xml.XmlNodeList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("NinushiList"), "Item")


        For intC1 = 0 To nodeItems.Count - 1
            Dim objChildNode As System.Xml.XmlNode = nodeItems.Item(intC1)
            Dim objListItem As New ListViewItem
            With objListItem
                .Text = objChildNode.Attributes("Index").InnerText
                .SubItems.Add(objChildNode.ChildNodes(0).InnerText)
            End With
            objList.Items.Add(objListItem)
        Next

        Dim itemBounds As Rectangle = objList.GetItemRect(objList.Items.Count - 1)
        ' The width is the last item's width plus one row height, and the height is Count rows.
        objList.ClientSize = New System.Drawing.Size(itemBounds.Width + itemBounds.Height, itemBounds.Height * nodCount)


        pnl.SendToBack()
        CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        Dim intItemIndex As Integer = 0
        If strFunction2 = "" And strOldFunc2 = "" Then
            CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        Else
            If strFunction2 <> "" Then
                ' The current pass takes priority over the value parsed from the Tag.
                intItemIndex = CInt(strFunction2)
            Else
                intItemIndex = CInt(strOldFunc2)
            End If
            Try
                Dim lvi = objList.FindItemWithText(intItemIndex.ToString())
                If lvi IsNot Nothing Then
                    objList.Items(lvi.Index).Selected = True
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                End If
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
        End If

    End Sub
    '2016.06.12 ファイルアクセス方法の変更
    Private Sub S_RET_NINUSHI2()
        ' Builds page two of function 12: a read-only grid over DMData on the data connection,
        ' with one column per SMMask field whose F_Dnp is False, named F plus three digits.
        ' Columns are selected whole. The number chosen on page one selects the query: 000 and 002
        ' sort by the first field, while 001 and 003 add D_No in front and sort by it. Headers
        ' come from F_Name, or 登録番号 for D_No. The saved column count reselects that many leading
        ' columns.
        Try

            CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("12"), "Label" & basXML.PF_XMLSTRING_INDEX("2")).InnerText

            Dim pnl As New Panel
            pnl.Name = C_PANEL1 'gsFunctionPanel1
            pnl.Dock = DockStyle.Fill
            pnl.BackColor = Color.Transparent
            Me.Controls.Add(pnl)

            Dim grid As New CS_DATAGRIDVIEW
            Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

            Dim intC1 As Integer = 0
            Dim intC2 As Integer = 0
            Dim intDigit As Integer = 0
            Dim strTitle As String = ""


            BasConst.PD_SQLWORK = "SELECT F_No,F_Name FROM SMMask Where F_Dnp = False ORDER BY F_NO"
            Dim objAdapter As OleDbDataAdapter = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
            Dim objDataTable As DataTable = New DataTable
            objAdapter.Fill(objDataTable)

            BasConst.PD_SQLWORK = ""
            For intC1 = 0 To objDataTable.Rows.Count - 1
                If BasConst.PD_SQLWORK <> "" Then
                    BasConst.PD_SQLWORK &= ","
                End If
                ' Example: F_No values 1 and 3 give F001,F003.
                BasConst.PD_SQLWORK &= "F" & Format(CInt(objDataTable.Rows(intC1).Item(0).ToString), "000")
            Next
            '検索フィールド
            '検索無し
            Select Case strFunction2
                Case "000", "002"
                    ' The ORDER BY column is the text before the first comma, for example F001.
                    BasConst.PD_SQLWORK = "Select " & BasConst.PD_SQLWORK & " From DMData Order by " & Strings.Left(BasConst.PD_SQLWORK, InStr(BasConst.PD_SQLWORK, ",") - 1) '"ふりがな"
                Case "001", "003"
                    BasConst.PD_SQLWORK = "Select D_No," & BasConst.PD_SQLWORK & " From DMData Order by D_No" '郵便番号　1以外名称 2015.10.09
            End Select

            Dim dataAdapterHojyo As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
            Dim dataTableHojyo As DataTable = New DataTable
            dataAdapterHojyo.Fill(dataTableHojyo)

            With grid
                .Font = Me.Font
                .Name = C_LISTSENTAKU
                .Top = objLabel.Top + objLabel.Height + C_INTCONTROLOUTSIDE
                .Left = C_INTCONTROLOUTSIDE
                .Width = ClientSize.Width - objLabel.Left - C_INTCONTROLOUTSIDE
                ' The height leaves room for the footer buttons plus 20 pixels below the grid.
                .Height = ClientSize.Height - .Top - Me.Controls.Item(C_BUTTONNEXT).Height - 20
                .DataSource = dataTableHojyo
                '追加
                .AllowUserToAddRows = False
                .ReadOnly = True
                .ScrollBars = ScrollBars.Both
            End With

            pnl.Controls.Add(grid)

            Dim dwc As CS_DATAGRIDVIEW = Nothing
            dwc = DirectCast(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
            For Each dgvc As System.Windows.Forms.DataGridViewColumn In dwc.Columns

                If dgvc.DataPropertyName = "D_No" Then
                    dgvc.HeaderText = "登録番号"
                Else
                    ' The number after the F, for example 3 from F003, finds the SMMask row that
                    ' names the column.
                    Dim rs As DataRow() = objDataTable.Select("F_NO=" & CInt(Mid(dgvc.DataPropertyName, 2)))
                    dgvc.HeaderText = rs(0).Item("F_Name").ToString
                End If
                ' Every column must be non-sortable before SelectionMode becomes FullColumnSelect;
                ' DataGridView refuses that mode while any column sorts automatically.
                dgvc.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            ' Several whole columns can be selected at once by their headers. The count of leading
            ' selected columns becomes part 3.
            dwc.MultiSelect = True
            dwc.SelectionMode = DataGridViewSelectionMode.FullColumnSelect

            ' Hooked before the saved columns are reselected, so the reselection runs the handler
            ' and enables Next when the leading columns are selected.
            AddHandler dwc.SelectionChanged, AddressOf dgvView_SelectionChanged

            dwc = Nothing
            pnl.SendToBack()
            CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW).Select()

            Dim intColumnCount As Integer = 0

            CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
            If strFunction3 = "" And strOldFunc3 = "" Then
                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
            Else
                If strFunction3 <> "" Then
                    intColumnCount = CInt(strFunction3)
                Else
                    intColumnCount = CInt(strOldFunc3)
                End If
                Dim dgv As CS_DATAGRIDVIEW = CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                ' Selecting columns 0 to N-1 reproduces a leading selection of N columns; for
                ' example, 003 selects the first three.
                For i As Integer = 0 To intColumnCount - 1
                    dgv.Columns.Item(i).Selected = True
                Next
                dgv.Select()
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    '2016.06.012 ファイル接続修正
    Private Sub S_RET_OUTSIDE1()
        ' Builds page one of function 11 from the OutsideList Source query on the data connection.
        ' Each row gives a number, a data file name, a field and a column query. A Digit of 0
        ' hides a column by giving it zero width while keeping its value for Next. The saved
        ' number is reselected, and any error during that lookup is ignored.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("11"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

        Dim pnl As New Panel
        pnl.Name = C_PANEL1 'gsFunctionPanel1
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls.Add(pnl)

        Dim objList As New ListView
        Dim nodCount As Integer = CType(basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView", "Count").InnerText, Integer)


        Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

        Dim intC1 As Integer = 0
        Dim intC2 As Integer = 0
        Dim intDigit As Integer = 0
        Dim strTitle As String = ""

        Dim nodeChildNodes As System.Xml.XmlNodeList
        With objList
            .Font = Me.Font
            .Name = C_LISTSENTAKU
            .Top = objLabel.Top + objLabel.Height + C_INTCONTROLOUTSIDE
            .Left = C_INTCONTROLOUTSIDE
            .Width = ClientSize.Width - objLabel.Left - C_INTCONTROLOUTSIDE
            ' The height leaves one button height and margins below the list for the footer
            ' buttons.
            .Height = ClientSize.Height - .Top - C_INTCONTROLOUTSIDE - Controls(C_BUTTONCANCEL).Height - C_INTCONTROLOUTSIDE
            .FullRowSelect = True
            '表示モードで変わる
            .View = View.Details
            .BackColor = Color.LightYellow
            .ShowItemToolTips = True

            nodeChildNodes = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("OutsideList"), "Field")

            For intC1 = 0 To nodeChildNodes.Count - 1
                For intC2 = 0 To nodeChildNodes(intC1).ChildNodes.Count - 1
                    Select Case nodeChildNodes(intC1).ChildNodes(intC2).Name
                        Case "Text"
                            strTitle = nodeChildNodes(intC1).ChildNodes(intC2).InnerText
                        Case "Digit"
                            intDigit = CInt(nodeChildNodes(intC1).ChildNodes(intC2).InnerText)
                    End Select
                Next
                .Columns.Add(strTitle, BasForm.PF_FORM_STRINGSIZE(Me, Me.Font, intDigit).Width)
                '項目No非表示
                If 0 = intDigit Then
                    ' The column is kept but not shown; Next still reads its text.
                    .Columns(.Columns.Count - 1).Width = 0
                End If
            Next

        End With

        pnl.Controls.Add(objList)

        AddHandler objList.ItemSelectionChanged, AddressOf ListView_SENTAKU_ItemSelectionChanged

        Dim dtOutside As New DataTable
        BasConst.PD_SQLWORK = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("OutsideList"), "Source").Item(0).InnerText

        Dim adOutside As OleDbDataAdapter = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
        adOutside.Fill(dtOutside)

        Dim objListItem As ListViewItem
        For intC1 = 0 To dtOutside.Rows.Count - 1
            objListItem = New ListViewItem
            With objListItem
                ' The four values go into the item text and three subitems in query order, which
                ' Next reads back by position.
                .Text = dtOutside.Rows(intC1).Item(0).ToString
                .SubItems.Add(dtOutside.Rows(intC1).Item(1).ToString)
                .SubItems.Add(dtOutside.Rows(intC1).Item(2).ToString)
                .SubItems.Add(dtOutside.Rows(intC1).Item(3).ToString)
            End With
            objList.Items.Add(objListItem)
        Next

        pnl.SendToBack()
        CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        Dim intItemIndex As Integer = 0
        If strFunction2 = "" And strOldFunc2 = "" Then
            CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        Else
            If strFunction2 <> "" Then
                intItemIndex = CInt(strFunction2)
            Else
                intItemIndex = CInt(strOldFunc2)
            End If
            Try
                Dim lvi = objList.FindItemWithText(intItemIndex.ToString())
                If lvi IsNot Nothing Then
                    objList.Items(lvi.Index).Selected = True
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    '2016.06.12 ファイルアクセス修正
    Private Sub S_RET_OUTSIDE2()
        Try
            ' Builds page two of function 11 from the data file chosen on page one, located in the
            ' data folder. That file's SMMask gives the fields. A column query of D_No or empty
            ' builds the field list as function 12 does, with D_No in front for D_No. Any other
            ' value is used as the column list itself and sorted by its first entry. For example,
            ' F002,F005 gives Select F002,F005 From DMData Order by F002. Headers, selection mode
            ' and reselection follow S_RET_NINUSHI2.
            CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("11"), "Label" & basXML.PF_XMLSTRING_INDEX("2")).InnerText

            Dim pnl As New Panel
            pnl.Name = C_PANEL1 'gsFunctionPanel1
            pnl.Dock = DockStyle.Fill
            pnl.BackColor = Color.Transparent
            Me.Controls.Add(pnl)

            Dim grid As New CS_DATAGRIDVIEW

            Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

            Dim intC1 As Integer = 0
            Dim intC2 As Integer = 0
            Dim intDigit As Integer = 0
            Dim strTitle As String = ""


            ' The connection string is the data folder followed by the chosen file name and .mdb.
            Dim connection As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & BasConst.PD_SYSTEM_SETTING.sDataFolder & strOutsideMDB & ".mdb")
            BasConst.PD_SQLWORK = "SELECT F_No,F_Name FROM SMMask Where F_Dnp = False ORDER BY F_NO"
            Dim adapter As OleDbDataAdapter = New OleDbDataAdapter(BasConst.PD_SQLWORK, connection)
            Dim dtTable As DataTable = New DataTable
            adapter.Fill(dtTable)

            Select Case strOutsideSQL
                Case "D_No", ""
                    BasConst.PD_SQLWORK = ""
                    If strOutsideSQL = "D_No" Then
                        BasConst.PD_SQLWORK = "D_No"
                    End If
                    For intC1 = 0 To dtTable.Rows.Count - 1
                        If BasConst.PD_SQLWORK <> "" Then
                            BasConst.PD_SQLWORK &= ","
                        End If
                        BasConst.PD_SQLWORK &= "F" & Format(CInt(dtTable.Rows(intC1).Item(0).ToString), "000")
                    Next
                    BasConst.PD_SQLWORK = "Select " & BasConst.PD_SQLWORK & " From DMData Order by " & Strings.Left(BasConst.PD_SQLWORK, InStr(BasConst.PD_SQLWORK, ",") - 1)

                Case Else
                    ' The custom column query is inserted as it stands, and its first entry, up to
                    ' the first comma, becomes the sort column.
                    BasConst.PD_SQLWORK = "Select " & strOutsideSQL & " From DMData Order by " & Strings.Left(strOutsideSQL, InStr(strOutsideSQL, ",") - 1)
            End Select

            Dim objAdapter As OleDbDataAdapter = New OleDbDataAdapter(BasConst.PD_SQLWORK, connection)
            Dim objDataTable As DataTable = New DataTable
            objAdapter.Fill(objDataTable)

            With grid
                .Font = Me.Font
                .Name = C_LISTSENTAKU
                .Top = objLabel.Top + objLabel.Height + C_INTCONTROLOUTSIDE
                .Left = C_INTCONTROLOUTSIDE
                .Width = ClientSize.Width - objLabel.Left - C_INTCONTROLOUTSIDE
                .Height = ClientSize.Height - .Top - Me.Controls.Item(C_BUTTONNEXT).Height - 20
                .DataSource = objDataTable
                '追加
                .AllowUserToAddRows = False
                .ReadOnly = True
                .ScrollBars = ScrollBars.Both
            End With

            pnl.Controls.Add(grid)

            Dim dwc As CS_DATAGRIDVIEW = Nothing
            dwc = DirectCast(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)

            For Each dgvc As System.Windows.Forms.DataGridViewColumn In dwc.Columns
                If dgvc.DataPropertyName = "D_No" Then
                    dgvc.HeaderText = "登録番号"
                Else
                    ' Headers are looked up in the chosen file's SMMask, not in the main data
                    ' file.
                    Dim rs As DataRow() = dtTable.Select("F_NO=" & CInt(Mid(dgvc.DataPropertyName, 2)))
                    dgvc.HeaderText = rs(0).Item("F_Name").ToString
                End If

                dgvc.SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            dwc.MultiSelect = True
            dwc.SelectionMode = DataGridViewSelectionMode.FullColumnSelect

            AddHandler dwc.SelectionChanged, AddressOf dgvView_SelectionChanged

            dwc = Nothing
            pnl.SendToBack()
            CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW).Select()

            Dim intColumnCount As Integer = 0

            CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
            If strFunction3 = "" And strOldFunc3 = "" Then
                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
            Else
                If strFunction3 <> "" Then
                    intColumnCount = CInt(strFunction3)
                Else
                    intColumnCount = CInt(strOldFunc3)
                End If
                Dim dgv As CS_DATAGRIDVIEW = CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                For i As Integer = 0 To intColumnCount - 1
                    dgv.Columns.Item(i).Selected = True
                Next
                dgv.Select()
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    Private Sub S_RET_OUTLINK1()
        ' Builds page one of function 13 from the same outside list as function 11. Function 13
        ' ends on this page, so preselecting the saved number leaves Next disabled. The selection
        ' handler that the preselection triggers stores the number and offers Completion.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("13"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

        Dim pnl As New Panel
        pnl.Name = C_PANEL1 'gsFunctionPanel1
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls.Add(pnl)

        Dim objList As New ListView
        Dim nodCount As Integer = CType(basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView", "Count").InnerText, Integer)


        Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

        Dim intC1 As Integer = 0
        Dim intC2 As Integer = 0
        Dim intDigit As Integer = 0
        Dim strTitle As String = ""

        Dim nodeChildNodes As System.Xml.XmlNodeList
        With objList
            .Font = Me.Font
            .Name = C_LISTSENTAKU
            .Top = objLabel.Top + objLabel.Height + C_INTCONTROLOUTSIDE
            .Left = C_INTCONTROLOUTSIDE
            .Width = ClientSize.Width - objLabel.Left - C_INTCONTROLOUTSIDE
            .Height = ClientSize.Height - .Top - C_INTCONTROLOUTSIDE - Controls(C_BUTTONCANCEL).Height - C_INTCONTROLOUTSIDE
            .FullRowSelect = True
            '表示モードで変わる
            .View = View.Details
            .BackColor = Color.LightYellow
            .ShowItemToolTips = True

            nodeChildNodes = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("OutsideList"), "Field")

            For intC1 = 0 To nodeChildNodes.Count - 1
                For intC2 = 0 To nodeChildNodes(intC1).ChildNodes.Count - 1
                    Select Case nodeChildNodes(intC1).ChildNodes(intC2).Name
                        Case "Text"
                            strTitle = nodeChildNodes(intC1).ChildNodes(intC2).InnerText
                        Case "Digit"
                            intDigit = CInt(nodeChildNodes(intC1).ChildNodes(intC2).InnerText)
                    End Select
                Next
                .Columns.Add(strTitle, BasForm.PF_FORM_STRINGSIZE(Me, Me.Font, intDigit).Width)
                '項目No非表示
                If 0 = intDigit Then
                    .Columns(.Columns.Count - 1).Width = 0
                End If

            Next

        End With

        pnl.Controls.Add(objList)

        AddHandler objList.ItemSelectionChanged, AddressOf ListView_SENTAKU_ItemSelectionChanged

        Dim dtOutside As New DataTable
        BasConst.PD_SQLWORK = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("OutsideList"), "Source").Item(0).InnerText

        Dim adOutside As OleDbDataAdapter = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
        adOutside.Fill(dtOutside)

        Dim objListItem As ListViewItem
        For intC1 = 0 To dtOutside.Rows.Count - 1
            objListItem = New ListViewItem
            With objListItem
                .Text = dtOutside.Rows(intC1).Item(0).ToString
                .SubItems.Add(dtOutside.Rows(intC1).Item(1).ToString)
                .SubItems.Add(dtOutside.Rows(intC1).Item(2).ToString)
                .SubItems.Add(dtOutside.Rows(intC1).Item(3).ToString)
            End With
            objList.Items.Add(objListItem)
        Next

        pnl.SendToBack()
        CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        Dim intItemIndex As Integer = 0
        If strFunction2 = "" And strOldFunc2 = "" Then '選択がない

            CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False

        Else
            If strFunction2 <> "" Then '前回の設定内容
                intItemIndex = CInt(strFunction2)
            Else
                intItemIndex = CInt(strOldFunc2)
            End If
            Try
                Dim lvi = objList.FindItemWithText(intItemIndex.ToString())
                If lvi IsNot Nothing Then
                    objList.Items(lvi.Index).Selected = True
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False '戻る画面では自動決定
                End If
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
        End If

    End Sub
#End Region

#Region "項目ごとの設定"
    Private Function S_CHK_SANSYOU() As Boolean
        ' Same check as S_CHK_SENTAKU, for the SansyouList query, with the SansyouNothing message.
        S_CHK_SANSYOU = False

        Dim connectionStringHojyo As String = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & BasConst.PD_SYSTEM_SETTING.sDataFolder & "_hojyo.mdb"
        Dim connectionHojyo As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection(connectionStringHojyo)

        BasConst.PD_SQLWORK = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("SansyouList"), "Source").Item(0).InnerText
        Dim dataAdapterHojyo As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, connectionHojyo)
        Dim dataTableHojyo As DataTable = New DataTable
        dataAdapterHojyo.Fill(dataTableHojyo)

        If dataTableHojyo.Rows.Count = 0 Then
            Call basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "MsgBox" & basXML.PF_XMLSTRING_INDEX("SansyouNothing"))
            S_CHK_SANSYOU = False
        Else
            S_CHK_SANSYOU = True
        End If

        dataTableHojyo.Dispose()
        dataAdapterHojyo.Dispose()
        connectionHojyo.Close()
        connectionHojyo.Dispose()
    End Function
    '2016.06.12 Xpath処理修正
    Private Sub S_RET_SANSYOU1()
        ' Builds page one of function 1: the SansyouList rows from _hojyo.mdb, number then name,
        ' in a list sized to the form. The saved number, from strFunction2 or else strOldFunc2, is
        ' reselected, and Next is enabled if it is found.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("1"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

        Dim pnl As New Panel
        pnl.Name = C_PANEL1 'gsFunctionPanel1
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls.Add(pnl)

        Dim objList As New ListView
        Dim nodCount As Integer = CType(basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView", "Count").InnerText, Integer)


        Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

        Dim intC1 As Integer = 0
        Dim intC2 As Integer = 0
        Dim intDigit As Integer = 0
        Dim strTitle As String = ""

        Dim nodeChildNodes As System.Xml.XmlNodeList
        With objList
            .Font = Me.Font
            .Name = C_LISTSENTAKU
            .Top = objLabel.Top + objLabel.Height + C_INTCONTROLOUTSIDE
            .Left = C_INTCONTROLOUTSIDE
            .Width = ClientSize.Width - objLabel.Left - C_INTCONTROLOUTSIDE
            .Height = ClientSize.Height - .Top - C_INTCONTROLOUTSIDE - Controls(C_BUTTONCANCEL).Height - C_INTCONTROLOUTSIDE
            .FullRowSelect = True
            '表示モードで変わる
            .View = View.Details
            .BackColor = Color.LightYellow
            .ShowItemToolTips = True

            nodeChildNodes = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("SansyouList"), "Field")

            For intC1 = 0 To nodeChildNodes.Count - 1
                For intC2 = 0 To nodeChildNodes(intC1).ChildNodes.Count - 1
                    Select Case nodeChildNodes(intC1).ChildNodes(intC2).Name
                        Case "Text"
                            strTitle = nodeChildNodes(intC1).ChildNodes(intC2).InnerText
                        Case "Digit"
                            intDigit = CInt(nodeChildNodes(intC1).ChildNodes(intC2).InnerText)
                    End Select
                Next
                .Columns.Add(strTitle, BasForm.PF_FORM_STRINGSIZE(Me, Me.Font, intDigit).Width)
            Next

        End With

        pnl.Controls.Add(objList)

        AddHandler objList.ItemSelectionChanged, AddressOf ListView_SENTAKU_ItemSelectionChanged

        Dim connectionStringHojyo As String = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & BasConst.PD_SYSTEM_SETTING.sDataFolder & "_hojyo.mdb"
        Dim connectionHojyo As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection(connectionStringHojyo)

        BasConst.PD_SQLWORK = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("SansyouList"), "Source").Item(0).InnerText
        Dim dataAdapterHojyo As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, connectionHojyo)
        Dim dataTableHojyo As DataTable = New DataTable
        dataAdapterHojyo.Fill(dataTableHojyo)

        Dim objListItem As ListViewItem
        For intC1 = 0 To dataTableHojyo.Rows.Count - 1
            objListItem = New ListViewItem
            With objListItem
                .Text = dataTableHojyo.Rows(intC1).Item(0).ToString
                .SubItems.Add(dataTableHojyo.Rows(intC1).Item(1).ToString)
            End With
            objList.Items.Add(objListItem)
        Next

        pnl.SendToBack()
        CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), ListView).Select()

        'MenuBarボタンの状態
        Dim intItemIndex As Integer = 0
        If strFunction2 = "" And strOldFunc2 = "" Then
            CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        Else
            If strFunction2 <> "" Then
                intItemIndex = CInt(strFunction2)
            Else
                intItemIndex = CInt(strOldFunc2)
            End If
            Try
                Dim lvi = objList.FindItemWithText(intItemIndex.ToString())
                If lvi IsNot Nothing Then
                    objList.Items(lvi.Index).Selected = True
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                End If
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
        End If

    End Sub

    Private Sub S_RET_SANSYOU2()
        ' Builds page two of function 1: the SansyouField query for the number chosen on page one,
        ' run on _hojyo.mdb and shown in a read-only grid selected by whole columns. The word 番号
        ' in the XML query is replaced by that number without leading zeros, so 007 inserts 7. The
        ' saved column count reselects the leading columns.
        Try
            CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("1"), "Label" & basXML.PF_XMLSTRING_INDEX("2")).InnerText

            Dim pnl As New Panel
            pnl.Name = C_PANEL1 'gsFunctionPanel1
            pnl.Dock = DockStyle.Fill
            pnl.BackColor = Color.Transparent
            Me.Controls.Add(pnl)

            Dim grid As New CS_DATAGRIDVIEW
            Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

            Dim intC1 As Integer = 0
            Dim intC2 As Integer = 0
            Dim intDigit As Integer = 0
            Dim strTitle As String = ""


            Dim connectionStringHojyo As String = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & BasConst.PD_SYSTEM_SETTING.sDataFolder & "_hojyo.mdb"
            Dim connectionHojyo As System.Data.OleDb.OleDbConnection = New System.Data.OleDb.OleDbConnection(connectionStringHojyo)

            BasConst.PD_SQLWORK = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("SansyouField"), "Source").Item(0).InnerText
            BasConst.PD_SQLWORK = BasConst.PD_SQLWORK.Replace("番号", CInt(strFunction2).ToString)
            Dim dataAdapterHojyo As System.Data.OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, connectionHojyo)
            Dim dataTableHojyo As DataTable = New DataTable
            dataAdapterHojyo.Fill(dataTableHojyo)

            With grid
                .Font = Me.Font
                .Name = C_LISTSENTAKU
                .Top = objLabel.Top + objLabel.Height + C_INTCONTROLOUTSIDE
                .Left = C_INTCONTROLOUTSIDE
                .Width = ClientSize.Width - objLabel.Left - C_INTCONTROLOUTSIDE
                .Height = ClientSize.Height - .Top - Me.Controls.Item(C_BUTTONNEXT).Height - 20
                .DataSource = dataTableHojyo
                '追加
                .AllowUserToAddRows = False
                .ReadOnly = True
                .ScrollBars = ScrollBars.Both
            End With

            pnl.Controls.Add(grid)

            With DirectCast(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                For Each dgvc As System.Windows.Forms.DataGridViewColumn In .Columns
                    ' The header is 項目 followed by the data property name from its fifth character
                    ' onward.
                    dgvc.HeaderText = "項目" & Mid(dgvc.DataPropertyName, 5)
                    dgvc.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                .MultiSelect = True
                .SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                ' Column selection is checked by dgvView_SelectionChanged. It is hooked before the
                ' reselection below, so reselecting enables Next.
                AddHandler .SelectionChanged, AddressOf dgvView_SelectionChanged
            End With

            pnl.SendToBack()

            CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW).Select()

            Dim intColumnCount As Integer = 0

            If strFunction3 = "" And strOldFunc3 = "" Then
                CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
            Else
                If strFunction3 <> "" Then
                    intColumnCount = CInt(strFunction3)
                Else
                    intColumnCount = CInt(strOldFunc3)
                End If
                With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                    For i As Integer = 0 To intColumnCount - 1
                        .Columns.Item(i).Selected = True
                    Next
                    .Select()
                End With
            End If


        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub S_RET_SANSYOU3()
        ' Turns the column-selection grid into page three, for widths, without rebuilding it. It
        ' trims the grid to the N chosen columns plus one blank column, records the kept headers
        ' in strFieldName and restores any saved widths. Column selection no longer matters, so
        ' SelectionChanged is unhooked and width changes are watched instead.
        Try
            CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("1"), "Label" & basXML.PF_XMLSTRING_INDEX("3")).InnerText

            With DirectCast(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                ' The font switches to PD_FONT_REFERENCE, which is used on this page.
                .Font = BasConst.PD_FONT_REFERENCE
                ' ColumnHeaderSelect still lets a header click select its column. The selection is
                ' cleared so no column appears chosen on the width page.
                .SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect
                .ClearSelection()
                'グリッドの列数と指定された列数の比較　大きい場合は削除　小さい場合は追加
                If Not .ColumnCount = CInt(strFunction3) Then
                    For i As Integer = .ColumnCount - 1 To CInt(strFunction3) + 1 Step -1
                        .Columns.RemoveAt(i)
                    Next
                    .Columns(CInt(strFunction3)).HeaderText = ""
                    .Columns(CInt(strFunction3)).DataPropertyName = ""
                Else
                    Dim ncol2 As New DataGridViewTextBoxColumn
                    ncol2.Name = "F999"
                    ncol2.HeaderText = ""
                    ncol2.DataPropertyName = ""
                    ncol2.SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns.Add(ncol2)
                End If
            End With

            '設定されているフィールドを連結してプロパティにセットする
            strFieldName = ""
            ' Example: function 1 with kept headers A and B gives 参照A;参照B. The prefix is 参照, 外参 or
            ' 荷参 depending on the function.
            With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), DataGridView)
                For i As Integer = 0 To .ColumnCount - 2
                    If strFieldName <> "" Then
                        strFieldName &= ";"
                    End If
                    Select Case intFunction
                        Case 1
                            strFieldName &= "参照"
                        Case 11
                            strFieldName &= "外参"
                        Case 12
                            strFieldName &= "荷参"
                    End Select

                    strFieldName &= .Columns(i).HeaderText.ToString
                Next
            End With

            With DirectCast(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), DataGridView)
                ' From this page on, width changes rather than column selection decide whether
                ' Next is offered.
                RemoveHandler .SelectionChanged, AddressOf dgvView_SelectionChanged
                AddHandler .ColumnWidthChanged, AddressOf dgvView_ColumnWidthChanged
                .ScrollBars = ScrollBars.Both
                If strFunction4 = "" And strOldFunc4 = "" Then
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
                Else
                    ' Saved widths without the leading W, three digits per column. A column beyond
                    ' the saved text gets 100. For example, W080120 with N of 3 gives 80, 120 and
                    ' 100. Any width that actually changes raises ColumnWidthChanged, which
                    ' enables Next.
                    Dim strWidth As String = ""
                    If strFunction4 <> "" Then
                        strWidth = Mid(strFunction4, 2)
                    Else
                        strWidth = Mid(strOldFunc4, 2)
                    End If
                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTSENTAKU), CS_DATAGRIDVIEW)
                        For i As Integer = 0 To CInt(strFunction3) - 1
                            .Columns.Item(i).Selected = False
                            If "" = Mid(strWidth, 3 * i + 1, 3) Then
                                .Columns.Item(i).Width = 100
                            Else
                                .Columns.Item(i).Width = CInt(Mid(strWidth, 3 * i + 1, 3))
                            End If
                        Next
                        .Select()
                    End With
                End If

                .Select()
            End With


        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub


    Private Sub S_RET_SANSYOU4()
        ' Builds page four of functions 1, 11 and 12: a grid listing the names from column 1 of
        ' the fSFset grid, down to the first empty one, next to a combo column whose choices are a
        ' blank followed by the entries of strFieldName. dgvView_CellValueChanged checks each
        ' chosen reference for reuse, and the row headers show one-based row numbers. The saved
        ' mapping string is then applied back.
        Try
            CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("1"), "Label" & basXML.PF_XMLSTRING_INDEX("4")).InnerText

            Dim grid As New CS_DATAGRIDVIEW
            Dim pnl As New Panel
            Dim dgvc As DataGridViewTextBoxColumn
            Dim cmb As DataGridViewComboBoxColumn


            pnl.Name = C_PANEL1 'gsFunctionPanel1
            pnl.Dock = DockStyle.Fill
            pnl.BackColor = Color.Transparent
            Me.Controls.Add(pnl)

            Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

            Dim intC1 As Integer = 0
            Dim intC2 As Integer = 0
            Dim intDigit As Integer = 0
            Dim strTitle As String = ""

            With grid
                .Font = Me.Font
                .Name = C_LISTSENTAKU
                .Top = objLabel.Top + objLabel.Height + C_INTCONTROLOUTSIDE
                .Left = C_INTCONTROLOUTSIDE
                .Width = ClientSize.Width - objLabel.Left - C_INTCONTROLOUTSIDE
                .Height = ClientSize.Height - .Top - Me.Controls.Item(C_BUTTONNEXT).Height - 20
                .ScrollBars = ScrollBars.Both
                .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray

                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False

                '列指定によりMASKGRIDの表示
                dgvc = New DataGridViewTextBoxColumn
                dgvc.HeaderText = "項目名"
                .Columns.Add(dgvc)

                cmb = New DataGridViewComboBoxColumn
                cmb.HeaderText = "参照項目"
                cmb.Items.Add("")
                cmb.Items.AddRange(Split(strFieldName, ";", , vbBinaryCompare))
                cmb.FlatStyle = FlatStyle.Flat
                cmb.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                .Columns.Add(cmb)

            End With
            pnl.Controls.Add(grid)

            '参照項目を求める
            Dim strControlName As String = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "DataGridView", "Name")
            ' The fSFset form's grid, found by the control name given in the XML, supplies the
            ' rows. Reading stops at the first row whose column 1 is empty.
            With DirectCast(My.Forms.fSFset.Controls(strControlName), CS_DATAGRIDVIEW)
                For i As Integer = 0 To .Rows.Count - 1
                    If .Rows.Item(i).Cells.Item(1).FormattedValue.ToString = "" Then Exit For
                    grid.Rows.Add(.Rows.Item(i).Cells.Item(1).FormattedValue)
                Next
            End With

            With grid
                ' Both columns get 49% of the width left after the row headers and a vertical
                ' scrollbar.
                .Columns(0).Width = CInt((.ClientSize.Width - .RowHeadersWidth - SystemInformation.VerticalScrollBarWidth) * 0.49)
                .Columns(1).Width = CInt((.ClientSize.Width - .RowHeadersWidth - SystemInformation.VerticalScrollBarWidth) * 0.49)
                AddHandler .EditingControlShowing, AddressOf dgvView_EditingControlShowing
                AddHandler .CellPainting, AddressOf dgvView_CellPainting
            End With

            ' This is the last page for these functions, so Next stays off and only Completion can
            ' finish it.
            CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False

            If strFunction5 = "" And strOldFunc5 = "" Then
                CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
            Else
                Dim strNumber As String = ""
                If strFunction5 <> "" Then
                    strNumber = strFunction5
                Else
                    strNumber = strOldFunc5
                End If
                strNumber = strNumber.Substring(1) '3文字

                With grid
                    For intC1 = 0 To CInt(strFunction3) - 1
                        If Nothing = Mid(strNumber, 3 * intC1 + 1, 3) Then
                            Exit For
                        ElseIf "000" = Mid(strNumber, 3 * intC1 + 1, 3) Then
                            Continue For
                        End If
                        ' Row number n addresses row index n-1, and the value set is combo item
                        ' i+1.
                        .Rows(CInt(Mid(strNumber, 3 * intC1 + 1, 3)) - 1).Cells(1).Value = CType(.Columns(1), DataGridViewComboBoxColumn).Items(intC1 + 1).ToString
                    Next
                End With

                ' A restored mapping can be finished at once.
                CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = True

            End If


        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub S_RET_FURIKANA()
        ' Page one of function 9: the field list alone. Selecting a field stores its number and
        ' offers Completion through ListView_FIELD_ItemSelectionChanged.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("9"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

        S_LIST_FIELD_SET()

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False

    End Sub

    Private Sub S_RET_YUUBINN()

        ' Builds the field list with the hint of function 6's first page, without the postal entry
        ' list beside it.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("6"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

        S_LIST_FIELD_SET()

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False


    End Sub

    Private Sub S_RET_YUUBIN1()
        ' Page one of function 6: the field list, shortened to Count rows, with a one-row list to
        ' its right for the first postal field; fields are added by double-click. The saved number
        ' is strFunction2 unless it is empty or the 000 that Next writes when leaving the function
        ' list; in that case it is strOldFunc2. A matching field is selected and copied into the
        ' list, and Next is offered.
        Dim intCount As Integer = CType(basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView", "Count").InnerText, Integer)

        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("6"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

        S_LIST_FIELD_SET()

        Dim objList As ListView = CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
        ' The last item's height sets Count visible rows, and the width is the last item's width
        ' plus one row height.
        Dim itemBounds As Rectangle = objList.GetItemRect(objList.Items.Count - 1)
        objList.ClientSize = New System.Drawing.Size(itemBounds.Width + itemBounds.Height, itemBounds.Height * intCount)
        Dim pnl As Panel = CType(Me.Controls(C_PANEL1), Panel)

        Dim lbl As New Label
        lbl.Name = "lblADR1"
        lbl.Text = "住所項目"
        With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
            lbl.Top = .Top
            lbl.Left = .Left + .Width + C_INTCONTROLOUTSIDE
        End With
        pnl.Controls.Add(lbl)


        Dim objListSetting As New ListView
        With objListSetting
            .Name = C_LISTYUBIN1
            .Font = Me.Font
            .Top = lbl.Top + lbl.Height
            .Left = lbl.Left
            .Width = ClientSize.Width - lbl.Left - C_INTCONTROLOUTSIDE
            .Height = lbl.Height
            ' One row, no header and no scrolling. The second column has width 0, so the field
            ' number travels with the item without being shown.
            .Scrollable = False
            .HeaderStyle = ColumnHeaderStyle.None

            '表示モードで変わる
            .FullRowSelect = True
            .View = View.Details
            .BackColor = Color.White
            .Columns.Add("項目名", .Width)
            .Columns.Add("No", 0)

        End With
        pnl.Controls.Add(objListSetting)

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False

        ' Errors here, such as a saved value that does not convert to a number, are swallowed and
        ' leave the page with no restored entry.
        Try
            If strFunction2 <> "" Or strOldFunc2 <> "" Then
                Dim intItemIndex As Integer = 0
                If strFunction2 <> "" AndAlso strFunction2 <> "000" Then
                    intItemIndex = CInt(strFunction2)
                Else
                    intItemIndex = CInt(strOldFunc2)
                End If
                Dim lvi = objList.FindItemWithText(intItemIndex.ToString())
                If lvi IsNot Nothing Then
                    objList.Items(lvi.Index).Selected = True
                End If
                'yubin1に選択リストの内容を設定する
                If 0 < objList.SelectedItems.Count Then
                    Dim objListItem As New ListViewItem
                    ' The copy has the name as its text and the number in the hidden column, the
                    ' same layout ListView_FIELD_MouseDoublClick produces.
                    objListItem.Text = objList.SelectedItems.Item(0).SubItems.Item(1).Text
                    objListItem.SubItems.Add(objList.SelectedItems.Item(0).Text)
                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView)
                        .Items.Clear()
                        .Items.Add(objListItem)
                    End With
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub S_RET_YUUBIN2()
        ' Page two of function 6. A new pnl2 is nested in pnl1, and the first list is disabled so
        ' its entry stays fixed; going back disposes pnl2 and enables it again. The second list
        ' sits under the first and loses its entry on double-click. Next is enabled at once, so
        ' the page can be left with the slot empty, which is written as 000.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("6"), "Label" & basXML.PF_XMLSTRING_INDEX("2")).InnerText

        Dim pnl As New Panel
        pnl.Name = C_PANEL2
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1).Enabled = False
        Me.Controls(C_PANEL1).Controls.Add(pnl)

        Dim lbl As New Label
        lbl.Name = "lblADR2"
        lbl.Text = "補助住所項目"
        With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUBIN1), ListView)
            lbl.Top = .Top + .Height + C_INTCONTROLOUTSIDE
            lbl.Left = .Left
        End With
        pnl.Controls.Add(lbl)

        Dim objList As New ListView
        With objList
            .Name = C_LISTYUBIN2
            .Font = Me.Font
            .Top = lbl.Top + lbl.Height
            .Left = lbl.Left
            .Width = ClientSize.Width - lbl.Left - C_INTCONTROLOUTSIDE
            .Height = lbl.Height
            .Scrollable = False
            .HeaderStyle = ColumnHeaderStyle.None

            '表示モードで変わる
            .FullRowSelect = True
            .View = View.Details
            .BackColor = Color.White
            .Columns.Add("項目名", .Width)
            .Columns.Add("No", 0)
            AddHandler .MouseDoubleClick, AddressOf ListView_ADRESS_MouseDoublClick
        End With
        pnl.Controls.Add(objList)

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True

        ' The saved code is the first three characters of strFunction3, padded with spaces so that
        ' short text cannot make Substring fail; 000 there falls back to strOldFunc3. Example:
        ' 005012000 gives 005, which selects field 5 and copies it into the list.
        If strFunction3 <> "" Or strOldFunc3 <> "" Then
            With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
                Dim strFunction As String = ""
                If strFunction3 <> "" AndAlso strFunction3.PadRight(9).Substring(0, 3) <> "000" Then
                    strFunction = strFunction3.PadRight(9).Substring(0, 3)
                Else
                    strFunction = strOldFunc3.PadRight(9).Substring(0, 3)
                End If

                .SelectedItems.Clear()
                ' A blank code, coming from empty saved text, leaves the list empty.
                If strFunction.Trim(" "c) = "" Then
                    Exit Sub
                End If

                ' A code of 000 converts to 0, and no field number starts with 0, so nothing is
                ' found and the list stays empty.
                Dim strItem = .FindItemWithText(CType(strFunction, Integer).ToString())
                Dim objListItem As ListViewItem
                If Not strItem Is Nothing Then
                    .Items.Item(strItem.Index).Selected = True
                    objListItem = New ListViewItem
                    objListItem.Text = .Items.Item(strItem.Index).SubItems.Item(1).Text
                    objListItem.SubItems.Add(.Items.Item(strItem.Index).Text)
                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2), ListView)
                        .Items.Add(objListItem)
                    End With
                End If
            End With
        End If

    End Sub

    Private Sub S_RET_YUUBIN3()
        ' Page three of function 6, built like page two one level deeper: pnl3 inside pnl2, the
        ' second list disabled, and the code taken from characters 4 to 6 of strFunction3. Those
        ' characters fall back to strOldFunc3 when they are 000 or blank.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("6"), "Label" & basXML.PF_XMLSTRING_INDEX("3")).InnerText

        Dim pnl As New Panel
        pnl.Name = C_PANEL3
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2).Enabled = False
        Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls.Add(pnl)

        Dim lbl As New Label
        lbl.Name = "lblNAM1"
        lbl.Text = "社名１項目"
        With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTYUBIN2), ListView)
            lbl.Top = .Top + .Height + C_INTCONTROLOUTSIDE
            lbl.Left = .Left
        End With
        pnl.Controls.Add(lbl)

        Dim objList As New ListView
        With objList
            .Name = C_LISTYUBIN3
            .Font = Me.Font
            .Top = lbl.Top + lbl.Height
            .Left = lbl.Left
            .Width = ClientSize.Width - lbl.Left - C_INTCONTROLOUTSIDE
            .Height = lbl.Height
            .Scrollable = False
            .HeaderStyle = ColumnHeaderStyle.None

            '表示モードで変わる
            .FullRowSelect = True
            .View = View.Details
            .BackColor = Color.White
            .Columns.Add("項目名", .Width)
            .Columns.Add("No", 0)
            AddHandler .MouseDoubleClick, AddressOf ListView_ADRESS_MouseDoublClick
        End With
        pnl.Controls.Add(objList)

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True

        If strFunction3 <> "" Or strOldFunc3 <> "" Then
            With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
                Dim strFunction As String = ""
                If strFunction3.PadRight(9).Substring(3, 3) <> "000" AndAlso strFunction3.PadRight(9).Substring(3, 3) <> "   " Then
                    strFunction = strFunction3.PadRight(9).Substring(3, 3)
                Else
                    strFunction = strOldFunc3.PadRight(9).Substring(3, 3)
                End If
                .SelectedItems.Clear()
                If strFunction.Trim(" "c) = "" Then
                    Exit Sub
                End If

                Dim strItem = .FindItemWithText(CType(strFunction, Integer).ToString())
                Dim objListItem As ListViewItem
                If Not strItem Is Nothing Then
                    .Items.Item(strItem.Index).Selected = True
                    objListItem = New ListViewItem
                    objListItem.Text = .Items.Item(strItem.Index).SubItems.Item(1).Text
                    objListItem.SubItems.Add(.Items.Item(strItem.Index).Text)
                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_LISTYUBIN3), ListView)
                        .Items.Add(objListItem)
                    End With
                End If
                strFunction = Mid(strFunction, 4)
            End With
        End If

    End Sub

    Private Sub S_RET_YUUBIN4()
        ' Page four of function 6, the last page: pnl4 inside pnl3, the third list disabled, and
        ' the code taken from characters 7 to 9. Next is withdrawn and Completion is offered.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("6"), "Label" & basXML.PF_XMLSTRING_INDEX("4")).InnerText

        Dim pnl As New Panel
        pnl.Name = C_PANEL4
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_LISTYUBIN3).Enabled = False
        Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls.Add(pnl)

        Dim lbl As New Label
        lbl.Name = "lblNAM1"
        lbl.Text = "社名２項目"
        With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_LISTYUBIN3), ListView)
            lbl.Top = .Top + .Height + C_INTCONTROLOUTSIDE
            lbl.Left = .Left
        End With
        pnl.Controls.Add(lbl)

        Dim objList As New ListView
        With objList
            .Name = C_LISTYUBIN4
            .Font = Me.Font
            .Top = lbl.Top + lbl.Height
            .Left = lbl.Left
            .Width = ClientSize.Width - lbl.Left - C_INTCONTROLOUTSIDE
            .Height = lbl.Height
            .Scrollable = False
            .HeaderStyle = ColumnHeaderStyle.None

            '表示モードで変わる
            .FullRowSelect = True
            .View = View.Details
            .BackColor = Color.White
            .Columns.Add("項目名", .Width)
            .Columns.Add("No", 0)
            AddHandler .MouseDoubleClick, AddressOf ListView_ADRESS_MouseDoublClick
        End With
        pnl.Controls.Add(objList)

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = True

        If strFunction3 <> "" Or strOldFunc3 <> "" Then
            With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
                Dim strFunction As String = ""
                If strFunction3.PadRight(9).Substring(6, 3) <> "000" AndAlso strFunction3.PadRight(9).Substring(6, 3) <> "   " Then
                    strFunction = strFunction3.PadRight(9).Substring(6, 3)
                Else
                    strFunction = strOldFunc3.PadRight(9).Substring(6, 3)
                End If
                .SelectedItems.Clear()
                If strFunction.Trim(" "c) = "" Then
                    Exit Sub
                End If

                Dim strItem = .FindItemWithText(CType(strFunction, Integer).ToString())
                Dim objListItem As ListViewItem
                If Not strItem Is Nothing Then
                    .Items.Item(strItem.Index).Selected = True
                    objListItem = New ListViewItem
                    objListItem.Text = .Items.Item(strItem.Index).SubItems.Item(1).Text
                    objListItem.SubItems.Add(.Items.Item(strItem.Index).Text)
                    With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_PANEL3).Controls(C_PANEL4).Controls(C_LISTYUBIN4), ListView)
                        .Items.Add(objListItem)
                    End With
                End If
            End With
        End If
    End Sub

    Private Sub S_RET_JYUUSYO()
        ' Page one of function 7: the field list alone. Selecting a field stores its number and
        ' offers Completion.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("7"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText

        S_LIST_FIELD_SET()

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False

    End Sub

    Private Sub S_RET_KASUTAMA1()
        ' Page one of function 8, built like function 6's first page but with lstYUUBIN, which
        ' loses its entry on double-click. The saved number, from strFunction2 or else
        ' strOldFunc2, selects a field; the field is copied into the list and Next is offered.
        Dim intCount As Integer = CType(basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView", "Count").InnerText, Integer)

        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("8"), "Label" & basXML.PF_XMLSTRING_INDEX("1")).InnerText
        S_LIST_FIELD_SET()

        Dim objList As ListView = CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
        Dim itemBounds As Rectangle = objList.GetItemRect(objList.Items.Count - 1)
        objList.ClientSize = New System.Drawing.Size(itemBounds.Width + itemBounds.Height, itemBounds.Height * intCount)
        Dim pnl As Panel = CType(Me.Controls(C_PANEL1), Panel)

        Dim lbl As New Label
        lbl.Name = "lblYUUBIN"
        lbl.Text = "郵便番号項目"
        With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
            lbl.Top = .Top
            lbl.Left = .Left + .Width + C_INTCONTROLOUTSIDE
        End With
        pnl.Controls.Add(lbl)

        Dim objListSetting As New ListView
        With objListSetting
            .Name = C_LISTYUUBIN
            .Font = Me.Font
            .Top = lbl.Top + lbl.Height
            .Left = lbl.Left
            .Width = ClientSize.Width - lbl.Left - C_INTCONTROLOUTSIDE
            .Height = lbl.Height
            .Scrollable = False
            .HeaderStyle = ColumnHeaderStyle.None

            '表示モードで変わる
            .FullRowSelect = True
            .View = View.Details
            .BackColor = Color.White
            .Columns.Add("項目名", .Width)
            .Columns.Add("No", 0)
            AddHandler .MouseDoubleClick, AddressOf ListView_ADRESS_MouseDoublClick
        End With
        pnl.Controls.Add(objListSetting)

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False

        Try
            If strFunction2 <> "" Or strOldFunc2 <> "" Then
                Dim intItemIndex As Integer = 0
                If strFunction2 <> "" Then
                    intItemIndex = CInt(strFunction2)
                Else
                    intItemIndex = CInt(strOldFunc2)
                End If
                Dim lvi = objList.FindItemWithText(intItemIndex.ToString())
                If lvi IsNot Nothing Then
                    objList.Items(lvi.Index).Selected = True
                End If
                'yubin1に選択リストの内容を設定する
                If 0 < objList.SelectedItems.Count Then
                    Dim objListItem As New ListViewItem
                    objListItem.Text = objList.SelectedItems.Item(0).SubItems.Item(1).Text
                    objListItem.SubItems.Add(objList.SelectedItems.Item(0).Text)
                    With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUUBIN), ListView)
                        .Items.Clear()
                        .Items.Add(objListItem)
                    End With
                    CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = True
                    CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub S_RET_KASUTAMA2()
        ' Page two of function 8: pnl2 inside pnl1, with lstADRESS under the page-one list. Saved
        ' codes are read three at a time from strFunction3, or else strOldFunc3, and each one that
        ' matches a field is appended in order; for example, 004011 adds fields 4 and 11. When
        ' saved codes exist, Completion is offered; otherwise the first double-clicked field
        ' offers it.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item" & basXML.PF_XMLSTRING_INDEX("8"), "Label" & basXML.PF_XMLSTRING_INDEX("2")).InnerText

        Dim pnl As New Panel
        pnl.Name = C_PANEL2 'gsFunctionPanel1
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls(C_PANEL1).Controls.Add(pnl)


        Dim lbl As New Label
        lbl.Name = "lblADRESS"
        lbl.Text = "住所項目"
        With CType(Me.Controls(C_PANEL1).Controls(C_LISTYUUBIN), ListView)
            lbl.Top = .Top + .Height + C_INTCONTROLOUTSIDE
            lbl.Left = .Left
        End With
        pnl.Controls.Add(lbl)

        Dim objList As New ListView
        With objList
            .Name = C_LISTADRESS
            .Font = Me.Font
            .Top = lbl.Top + lbl.Height
            .Left = lbl.Left
            .Width = ClientSize.Width - lbl.Left - C_INTCONTROLOUTSIDE
            ' Five label heights tall to leave room for several entries; the list does not scroll.
            .Height = lbl.Height * 5
            .Scrollable = False
            .HeaderStyle = ColumnHeaderStyle.None

            '表示モードで変わる
            .FullRowSelect = True
            .View = View.Details
            .BackColor = Color.White
            .Columns.Add("項目名", .Width)
            .Columns.Add("No", 0)
            AddHandler .MouseDoubleClick, AddressOf ListView_ADRESS_MouseDoublClick
        End With
        pnl.Controls.Add(objList)

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView).Select()

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False

        If strFunction3 <> "" Or strOldFunc3 <> "" Then
            With CType(Me.Controls(C_PANEL1).Controls(C_LISTFIELD), ListView)
                Dim strFunction As String = ""
                If strFunction3 <> "" Then
                    strFunction = strFunction3
                Else
                    strFunction = strOldFunc3
                End If

                ' Each pass takes the first three digits, then drops them by keeping the text from
                ' its fourth character on; the loop ends when the text is used up.
                While strFunction <> ""
                    Dim strItem = .FindItemWithText(CType(Strings.Left(strFunction, 3), Integer).ToString())

                    If Not strItem Is Nothing Then
                        .Items.Item(strItem.Index).Selected = True
                        Dim objListItem As New ListViewItem
                        objListItem.Text = .Items.Item(strItem.Index).SubItems.Item(1).Text
                        objListItem.SubItems.Add(.Items.Item(strItem.Index).Text)
                        With CType(Me.Controls(C_PANEL1).Controls(C_PANEL2).Controls(C_LISTADRESS), ListView)
                            .Items.Add(objListItem)
                        End With
                    End If
                    strFunction = Mid(strFunction, 4)
                End While
                ' The fields selected during the search are deselected again, so the field list
                ' shows no selection.
                .SelectedItems.Clear()
            End With
            CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = True

        End If


    End Sub

#End Region

#Region "共通処理"
    ''' <summary>
    ''' Creates pnl1 with the field list used by functions 6 to 9. Its rows come from the fSFset
    ''' grid: each row with a non-empty F_Name becomes an item whose text is the one-based row
    ''' number and whose second column is the name. For example, rows 1, 2 and 4 named and row 3
    ''' empty give items 1, 2 and 4. The handlers are attached before strOldFunc2 is reselected, so
    ''' the reselection runs the selection handler.
    ''' </summary>
    Private Sub S_LIST_FIELD_SET()
        Dim intC1 As Integer = 0
        Dim intC2 As Integer = 0
        Dim intDigit As Integer = 0
        Dim strTitle As String = ""


        Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)
        Dim nodCount As Integer = CType(basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView", "Count").InnerText, Integer)

        Dim objListField As New ListView
        Dim objListItem As New ListViewItem

        Dim strConrolName As String = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "fSFset", "DataGridView", "Name")
        Dim dgv As CS_DATAGRIDVIEW = DirectCast(My.Forms.fSFset.Controls(strConrolName), CS_DATAGRIDVIEW)

        Dim pnl As New Panel
        pnl.Name = C_PANEL1
        pnl.Dock = DockStyle.Fill
        pnl.BackColor = Color.Transparent
        Me.Controls.Add(pnl)

        '自動設定
        With objListField
            .Font = Me.Font
            .Name = C_LISTFIELD
            ' Placed 20 pixels under the hint label.
            .Top = objLabel.Top + objLabel.Height + 20
            .Left = C_INTCONTROLOUTSIDE
            .Width = ClientSize.Width
            .FullRowSelect = True
            '表示モードで変わる
            .View = View.Details
            .BackColor = Color.LightYellow
            .ShowItemToolTips = True

            Dim nodeChildNodes As System.Xml.XmlNodeList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("FieldLayout"), "Field")

            For intC1 = 0 To nodeChildNodes.Count - 1
                For intC2 = 0 To nodeChildNodes(intC1).ChildNodes.Count - 1
                    Select Case nodeChildNodes(intC1).ChildNodes(intC2).Name
                        Case "Text"
                            strTitle = nodeChildNodes(intC1).ChildNodes(intC2).InnerText
                        Case "Digit"
                            intDigit = CInt(nodeChildNodes(intC1).ChildNodes(intC2).InnerText)
                    End Select
                Next
                .Columns.Add(strTitle, BasForm.PF_FORM_STRINGSIZE(Me, Me.Font, intDigit).Width)
            Next

        End With

        pnl.Controls.Add(objListField)
        AddHandler objListField.ItemSelectionChanged, AddressOf ListView_FIELD_ItemSelectionChanged
        AddHandler objListField.MouseDoubleClick, AddressOf ListView_FIELD_MouseDoublClick

        For intC1 = 0 To dgv.RowCount - 1
            If dgv.Rows(intC1).Cells("F_Name").FormattedValue.ToString <> "" Then
                objListItem = New ListViewItem
                With objListItem
                    .Text = (intC1 + 1).ToString
                    .SubItems.Add(dgv.Rows(intC1).Cells("F_Name").FormattedValue.ToString)
                End With
                objListField.Items.Add(objListItem)
            End If
        Next

        '編集で使用 2015.01.22
        Dim itemBounds As Rectangle = objListField.GetItemRect(objListField.Items.Count - 1)
        ' The visible height is Count rows of the last item's height; this needs the fSFset grid
        ' to have at least one named row to measure.
        objListField.ClientSize = New System.Drawing.Size(objListField.ClientSize.Width, itemBounds.Height * nodCount)

        pnl.SendToBack()

        If strOldFunc2 <> "" Then
            ' The saved three-digit number is converted to an Integer so that 012 is matched as
            ' 12.
            Dim itm = objListField.FindItemWithText(CType(strOldFunc2, Integer).ToString())
            If Not itm Is Nothing Then
                objListField.Items.Item(itm.Index).Selected = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' "dSFFunction"Formの初期設定を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dSFFunction_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim intC1 As Integer = 0
        Dim intC2 As Integer = 0


        ' Sets the font and title, splits the Tag into the saved parts, then creates the hint
        ' label, the function list and the four buttons. It then sizes the form around them and
        ' selects the saved function if the list contains it.
        Me.Font = BasConst.PD_FONT_POPUP
        ' Title: the Form Text from the XML, followed by the Text the caller set, in angle
        ' brackets. Later page counters are appended to this.
        strMyText = basXML.PF_GETXMLSTRING(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Name, "Form", "Text") & " <" & Me.Text & "> "
        Me.Text = strMyText

        ' The Tag carries the row's existing F_Setting and is split into the same five parts the
        ' dialog writes. VB's comparison with Nothing treats an empty Tag text as no setting.
        If Nothing <> Me.Tag.ToString Then
            Select Case Me.Tag.ToString()
                ' These whole values are names with nothing after them.
                Case "印刷枚数", "印刷ＰＦ", "荷主番号", "荷主ＣＤ", "カーソル"
                    strOldFunc1 = Me.Tag.ToString
                Case Else
                    Select Case Me.Tag.ToString.Substring(0, 2)
                        ' A two-character name and a three-digit number; for example, 住所012 gives
                        ' 住所 and 012.
                        Case "選択", "住所", "外部"
                            strOldFunc1 = Me.Tag.ToString.Substring(0, 2)
                            strOldFunc2 = Me.Tag.ToString.Substring(2, 3)
                        ' A four-character name; everything after it is the number.
                        Case "フリ", "Li"
                            strOldFunc1 = Me.Tag.ToString.Substring(0, 4)
                            strOldFunc2 = Me.Tag.ToString.Substring(4)
                        Case "参照", "外参", "荷参"
                            strOldFunc1 = Me.Tag.ToString.Substring(0, 2)
                            strOldFunc2 = Me.Tag.ToString.Substring(2, 3)
                            strOldFunc3 = Me.Tag.ToString.Substring(5, 3)
                            '終わり
                            If -1 < Me.Tag.ToString.ToUpper.IndexOf("W"c) Then
                                strOldFunc4 = Me.Tag.ToString.Substring(Me.Tag.ToString.ToUpper.IndexOf("W"c))
                                If -1 < strOldFunc4.ToUpper.IndexOf("I"c) Then
                                    strOldFunc4 = strOldFunc4.Substring(0, strOldFunc4.ToUpper.IndexOf("I"c))
                                End If
                            Else
                                strOldFunc4 = ""
                            End If

                            If -1 < Me.Tag.ToString.ToUpper.IndexOf("I"c) Then
                                strOldFunc5 = Me.Tag.ToString.Substring(Me.Tag.ToString.ToUpper.IndexOf("I"c))
                                If -1 < strOldFunc5.ToUpper.IndexOf("W"c) Then
                                    strOldFunc5 = strOldFunc5.Substring(0, strOldFunc5.ToUpper.IndexOf("W"c))
                                End If
                            Else
                                strOldFunc5 = ""
                            End If

                        ' A four-character name, a three-digit number, then the run of address
                        ' codes.
                        Case "ｶｽ"
                            strOldFunc1 = Me.Tag.ToString.Substring(0, 4)
                            strOldFunc2 = Me.Tag.ToString.Substring(4, 3)
                            strOldFunc3 = Me.Tag.ToString.Substring(7)
                        ' A four-character name, with the rest told apart by its length. Lengths
                        ' 3, 6, 9 and 12 are a number followed by zero to three three-digit codes,
                        ' kept in strOldFunc3. Length 4, or any other length, has one extra
                        ' character after the number, kept in strOldFunc5, followed by any codes.
                        ' Example: a remainder of 012005006000 gives 012 and 005006000.
                        Case "郵便"
                            strOldFunc1 = Me.Tag.ToString.Substring(0, 4)
                            Select Case Me.Tag.ToString.Substring(4).Length
                                Case 0
                                Case 3
                                    strOldFunc2 = Me.Tag.ToString.Substring(4, 3)
                                Case 4
                                    strOldFunc2 = Me.Tag.ToString.Substring(4, 3)
                                    strOldFunc5 = Me.Tag.ToString.Substring(7, 1)
                                Case 6, 9, 12 '2015.06.18 郵便番号複数対応
                                    strOldFunc2 = Me.Tag.ToString.Substring(4, 3)
                                    strOldFunc3 = Me.Tag.ToString.Substring(7)
                                Case Else
                                    strOldFunc2 = Me.Tag.ToString.Substring(4, 3)
                                    strOldFunc3 = Me.Tag.ToString.Substring(8)
                                    strOldFunc5 = Me.Tag.ToString.Substring(7, 1)
                            End Select
                    End Select
            End Select
        End If

        ' The hint label is added before S_LISTFUNCTION_SET runs, because that method places the
        ' function list below the label.
        Dim objLabel As New Label
        With objLabel
            .Name = C_HINTTEXT
            .Top = C_INTCONTROLOUTSIDE
            .Left = C_INTCONTROLOUTSIDE
            .Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Label" & basXML.PF_XMLSTRING_INDEX("Function"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
            .AutoSize = True
        End With
        Me.Controls.Add(objLabel)

        Call S_LISTFUNCTION_SET()

        Dim objList As ListView = CType(Me.Controls(C_PANEL1).Controls(C_LISTFUNCTION), ListView)
        Dim objButton As New Button
        Dim strButton As String = ""
        ' Each button takes its Text and ToolTip from its Item node in the XML.
        Dim nodeChildNodes As System.Xml.XmlNode = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & basXML.PF_XMLSTRING_INDEX("Cancel"))
        With objButton
            .Name = C_BUTTONCANCEL
            .AutoSize = True
            For intC1 = 0 To nodeChildNodes.ChildNodes.Count - 1
                Select Case nodeChildNodes.ChildNodes(intC1).Name
                    Case "Text"
                        .Text = nodeChildNodes.ChildNodes(intC1).InnerText
                    Case "ToolTip"
                        ToolTip1.SetToolTip(objButton, nodeChildNodes.ChildNodes(intC1).InnerText)
                End Select
            Next
            .Left = C_INTCONTROLOUTSIDE
            ' The buttons sit one margin below the function list. Each later button starts one
            ' margin to the right of the previous one, which strButton tracks.
            .Top = objList.Top + objList.Height + C_INTCONTROLOUTSIDE
        End With
        Me.Controls.Add(objButton)
        strButton = objButton.Name
        AddHandler objButton.Click, AddressOf Cancel_Button_Click

        objButton = New Button

        nodeChildNodes = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & basXML.PF_XMLSTRING_INDEX("Return"))
        With objButton
            .Name = C_BUTTONRETURN
            .AutoSize = True
            For intC1 = 0 To nodeChildNodes.ChildNodes.Count - 1
                Select Case nodeChildNodes.ChildNodes(intC1).Name
                    Case "Text"
                        .Text = nodeChildNodes.ChildNodes(intC1).InnerText
                    Case "ToolTip"
                        ToolTip1.SetToolTip(objButton, nodeChildNodes.ChildNodes(intC1).InnerText)
                End Select
            Next
            Me.Controls.Add(objButton)

            .Left = CType(Me.Controls(strButton), Button).Right + C_INTCONTROLOUTSIDE
            strButton = objButton.Name
            .Top = objList.Top + objList.Height + C_INTCONTROLOUTSIDE
        End With
        AddHandler objButton.Click, AddressOf Return_Button_Click

        objButton = New Button

        nodeChildNodes = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & basXML.PF_XMLSTRING_INDEX("Next"))
        With objButton
            .Name = C_BUTTONNEXT
            .AutoSize = True
            For intC1 = 0 To nodeChildNodes.ChildNodes.Count - 1
                Select Case nodeChildNodes.ChildNodes(intC1).Name
                    Case "Text"
                        .Text = nodeChildNodes.ChildNodes(intC1).InnerText
                    Case "ToolTip"
                        ToolTip1.SetToolTip(objButton, nodeChildNodes.ChildNodes(intC1).InnerText)
                End Select
            Next
            .Left = CType(Me.Controls(strButton), Button).Right + C_INTCONTROLOUTSIDE
            strButton = objButton.Name
            .Top = objList.Top + objList.Height + C_INTCONTROLOUTSIDE
            Me.Controls.Add(objButton)
        End With
        AddHandler objButton.Click, AddressOf Next_Button_Click

        objButton = New Button

        nodeChildNodes = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Button", "Item" & basXML.PF_XMLSTRING_INDEX("Completion"))
        With objButton
            .Name = C_BUTTONCOMPLETION
            .AutoSize = True
            For intC1 = 0 To nodeChildNodes.ChildNodes.Count - 1
                Select Case nodeChildNodes.ChildNodes(intC1).Name
                    Case "Text"
                        .Text = nodeChildNodes.ChildNodes(intC1).InnerText
                    Case "ToolTip"
                        ToolTip1.SetToolTip(objButton, nodeChildNodes.ChildNodes(intC1).InnerText)
                End Select
            Next
            .Left = CType(Me.Controls(strButton), Button).Right + C_INTCONTROLOUTSIDE
            strButton = objButton.Name
            .Top = objList.Top + objList.Height + C_INTCONTROLOUTSIDE
            Me.Controls.Add(objButton)
        End With
        AddHandler objButton.Click, AddressOf Completion_Button_Click

        With CType(Me.Controls(strButton), Button)
            ' Form width is the right edge of the last button plus 30; the function list is then
            ' stretched to match it.
            Me.Width = .Left + .Width + 30
        End With

        objList.Width = Me.Width - objLabel.Left - 30

        ' The client height ends one margin below the buttons. Later pages size their lists and
        ' grids within this height.
        Me.ClientSize = New System.Drawing.Size(Me.ClientSize.Width, objButton.Top + objButton.Height + C_INTCONTROLOUTSIDE)

        'MenuBarボタンの状態
        CType(Me.Controls(C_BUTTONRETURN), Button).Enabled = False
        ' Nothing is chosen yet, so Next and Completion start disabled. Selecting a function
        ' enables one of them.
        CType(Me.Controls(C_BUTTONNEXT), Button).Enabled = False
        CType(Me.Controls(C_BUTTONCOMPLETION), Button).Enabled = False

        Me.Controls(C_PANEL1).SendToBack()
        ' With a saved setting, its name is searched in the function list including subitems,
        ' because each item's text begins with a running number. A match is selected; with no
        ' match, all saved parts are dropped.
        If strOldFunc1 <> "" Then
            Dim lvi2 = CType(Me.Controls(C_PANEL1).Controls(C_LISTFUNCTION), ListView)
            Dim lvi As ListViewItem
            lvi = lvi2.FindItemWithText(strOldFunc1, True, 0)
            If Not lvi Is Nothing Then
                lvi2.Items(lvi2.FindItemWithText(strOldFunc1, True, 0).Index).Selected = True
            Else
                strOldFunc1 = ""
                strOldFunc2 = ""
                strOldFunc3 = ""
                strOldFunc4 = ""
                strOldFunc5 = ""
            End If
            CType(Me.Controls(C_PANEL1).Controls(C_LISTFUNCTION), ListView).Select()
        End If

    End Sub

    ''' <summary>
    ''' Creates pnl1 with the function list from the Function Item nodes of the XML. Each entry
    ''' shows a running number and its Text, followed by columns for Name, ToolTip and the Index
    ''' attribute in that order; ListViewFunction and Return_Button_Click rely on the Index being
    ''' fourth. When sSyskbn is 2, entries with Index 0, 1 and 10 are left out and the running
    ''' number skips them; for example, with entries 0, 1 and 2 in that order, entry 2 is shown as
    ''' 1.
    ''' </summary>
    Private Sub S_LISTFUNCTION_SET()

        Dim intC1 As Integer = 0
        Dim intC2 As Integer = 0
        Dim intDigit As Integer = 0
        Dim strTitle As String = ""

        Dim objList As ListView
        Dim objListItem As ListViewItem
        Dim intCount As Integer = CType(basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView", "Count").InnerText, Integer)

        Dim objLabel As Label = CType(Controls(C_HINTTEXT), Label)

        Dim nodeChildNodes As System.Xml.XmlNodeList
        Dim nodeChildElement As System.Xml.XmlElement

        Dim pnl As New Panel
        With pnl
            .Name = C_PANEL1
            .Dock = DockStyle.Fill
            .BackColor = Color.Transparent
            .SendToBack()
            Me.Controls.Add(pnl)
        End With

        ' The hint is reset to the function-list text whenever the list is rebuilt, including on
        ' Return to the first page.
        CType(Me.Controls(C_HINTTEXT), Label).Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "Label" & basXML.PF_XMLSTRING_INDEX("Function"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText

        objList = New ListView
        With objList
            .Font = Me.Font
            .Name = C_LISTFUNCTION
            .Top = objLabel.Top + objLabel.Height + 20
            .Left = C_INTCONTROLOUTSIDE
            .Width = objLabel.Width
            .FullRowSelect = True
            '表示モードで変わる
            .View = View.Details
            .BackColor = Color.LightYellow
            .ShowItemToolTips = True

            nodeChildNodes = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Field")

            For intC1 = 0 To nodeChildNodes.Count - 1
                For intC2 = 0 To nodeChildNodes(intC1).ChildNodes.Count - 1
                    Select Case nodeChildNodes(intC1).ChildNodes(intC2).Name
                        Case "Text"
                            strTitle = nodeChildNodes(intC1).ChildNodes(intC2).InnerText
                        Case "Digit"
                            intDigit = CInt(nodeChildNodes(intC1).ChildNodes(intC2).InnerText)
                    End Select
                Next

                ' A Digit of 0 gives a zero-width column that holds data without being seen.
                If intDigit = 0 Then
                    .Columns.Add(strTitle, 0)
                Else
                    .Columns.Add(strTitle, BasForm.PF_FORM_STRINGSIZE(Me, Me.Font, intDigit).Width)
                End If

            Next

        End With
        pnl.Controls.Add(objList)
        AddHandler objList.ItemSelectionChanged, AddressOf ListView_Function_ItemSelectionChanged

        Dim nodeItem As System.Xml.XmlNodeList = basXML.PF_GETXMLSELECTNODELIST(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", Me.Name, "ListView" & basXML.PF_XMLSTRING_INDEX("Function"), "Item")
        Dim intItem As Integer = 0

        For intC1 = 0 To nodeItem.Count - 1
            nodeChildElement = CType(nodeItem.Item(intC1), System.Xml.XmlElement)
            If BasConst.PD_SYSTEM_SETTING.sSyskbn = 2 Then
                Dim str As String = nodeChildElement.GetAttribute("Index")
                If str = "0" OrElse str = "1" OrElse str = "10" Then
                    Continue For
                End If
            End If
            intItem += 1
            objListItem = New ListViewItem
            With objListItem
                For intC2 = 0 To nodeItem.Item(intC1).ChildNodes.Count - 1
                    Select Case nodeItem.Item(intC1).ChildNodes(intC2).Name
                        Case "Text"
                            ' intItem counts only the entries shown, so the numbering stays
                            ' consecutive when entries are skipped.
                            .Text = intItem.ToString & "." & nodeItem.Item(intC1).ChildNodes(intC2).InnerText
                        Case "Name"
                            .SubItems.Add(nodeItem.Item(intC1).ChildNodes(intC2).InnerText)
                        Case "ToolTip"
                            .SubItems.Add(nodeItem.Item(intC1).ChildNodes(intC2).InnerText)
                            .ToolTipText = nodeItem.Item(intC1).ChildNodes(intC2).InnerText
                    End Select
                Next
                ' The Index attribute is added last, after Name and ToolTip.
                .SubItems.Add(nodeChildElement.GetAttribute("Index"))
            End With
            objList.Items.Add(objListItem)
        Next

        ' The visible height is Count rows of the last item's height.
        Dim itemBounds As Rectangle = objList.GetItemRect(objList.Items.Count - 1)
        objList.ClientSize = New System.Drawing.Size(objList.ClientSize.Width, itemBounds.Height * intCount)

        CType(Me.Controls(C_PANEL1).Controls(C_LISTFUNCTION), ListView).Refresh()

    End Sub
#End Region


End Class
