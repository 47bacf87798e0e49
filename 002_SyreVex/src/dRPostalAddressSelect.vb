''' <summary>
''' Shows the rows of an address DataTable supplied by the caller in a list box and reports which
''' row the user picks. The caller sets CS_TBL, and optionally CS_OPT, before showing the form, and
''' Load closes at once when no table was given. CS_OPT "ADRPOST" switches each list line to postal
''' code, FADR and ADR4 and swaps the hint label text; any other value joins ADR1 to ADR3.
''' Double-click or Enter stores the list index in CS_SELECT_ROWINDEX and closes with Yes, while
''' Escape closes with No.
''' </summary>
Public Class dRPostalAddressSelect
    ''' <summary>
    ''' ダイアログ<-->呼び出しクラス間のデータテーブル設定/取得
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CS_TBL As System.Data.DataTable = Nothing
    ''' <summary>
    ''' ダイアログのリスト選択インデックス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CS_SELECT_ROWINDEX As Integer = -1
    ''' <summary>
    ''' リスト表示時に使用する条件
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CS_OPT As String = ""
    ''' <summary>
    ''' フォームクローズ時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dRPostalAddressSelect_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ''データテーブル解放
        If Me.CS_TBL IsNot Nothing Then Me.CS_TBL = Nothing
    End Sub
    ''' <summary>
    ''' フォームロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dRPostalAddressSelect_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Without a table there is nothing to list, so the form closes before any setup and
        ' CS_SELECT_ROWINDEX keeps its initial -1.
        If Me.CS_TBL Is Nothing Then Me.Close() : Exit Sub

        ''全項目フォント設定
        Me.Font = PD_FONT_POPUP

        ''フォームテキスト設定
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        ''コントロールテキスト・ツールチップ設定。
        PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, Me.ToolTip1, Nothing)

        ' Only the exact value "ADRPOST" changes the hint; the same test below picks the line
        ' format, so the label and the list stay consistent.
        If Me.CS_OPT = "ADRPOST" Then       ''郵便番号形式指定はラベルの表示を変更する（自動入力パラメーター指定の時のみ表示）
            Me.labelHint.Text = PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("labelHint2"), "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText
        End If

        ''リストボックスに表示
        With Me.CS_TBL
            ' Items are added in table row order, so list index i always refers to row i, which is
            ' what makes CS_SELECT_ROWINDEX usable as a row index.
            For i As Integer = 0 To .Rows.Count - 1
                If Me.CS_OPT = "ADRPOST" Then       ''郵便番号形式指定の場合
                    ' Fields are separated by single spaces, for example postal code, full address
                    ' and ADR4 appear as three space-separated parts on one line.
                    Me.listAddress.Items.Add(.Rows(i).Item("YBNO").ToString & " " & .Rows(i).Item("FADR").ToString & " " & .Rows(i).Item("ADR4").ToString)
                Else
                    ' The three address parts are joined with no separator between them.
                    Me.listAddress.Items.Add(.Rows(i).Item("ADR1").ToString & .Rows(i).Item("ADR2").ToString & .Rows(i).Item("ADR3").ToString)
                End If
            Next
        End With
        ''リストの初期選択インデックス
        Me.listAddress.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' リスト：ダブルクリック＝行選択＆OK
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub listAddress_DoubleClick(sender As Object, e As EventArgs) Handles listAddress.DoubleClick
        ' FormClosed clears CS_TBL afterwards, so the caller has to read the row through its own
        ' reference to the table.
        Me.CS_SELECT_ROWINDEX = Me.listAddress.SelectedIndex
        ''OKにして終了
        Me.DialogResult = DialogResult.Yes
    End Sub
    ''' <summary>
    ''' リスト：キー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub listAddress_KeyDown(sender As Object, e As KeyEventArgs) Handles listAddress.KeyDown
        ' Other keys fall through untouched, and on Escape CS_SELECT_ROWINDEX is left as it was,
        ' normally -1.
        Select Case e.KeyCode
            Case Keys.Enter
                Me.CS_SELECT_ROWINDEX = Me.listAddress.SelectedIndex
                ''OKにして終了
                Me.DialogResult = DialogResult.Yes
            Case Keys.Escape
                ''キャンセルにして終了
                Me.DialogResult = DialogResult.No
        End Select
    End Sub
End Class
