' Lets the user pick a destination field and one or two number ranges from the YMT_QNO table,
' checks that the ranges have enough free numbers for every row of PD_DATATABLE_DATA, and reserves
' those numbers by advancing each range's stored next number. Load fills the field list and builds
' S_TBL, a display table of ranges with their remaining counts, which both combo boxes bind to as
' separate copies. The SelectedValueChanged handlers and buttonNumber re-check capacity whenever a
' choice changes, and enable Run only when a looping range is chosen or the two remaining counts
' together reach the row count. Run re-reads the table from the database, repeats the check,
' writes the new next numbers back, records each range's starting values in the cs1/cs2 properties
' and returns OK with the chosen field in customField. The first combo's handler is attached in
' code after binding, so it is detached around each rebinding to keep it from running on
' half-updated lists.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports VBBarCode4.BarCode

Partial Public Class dRMailNumbering

    ''' <summary>
    ''' 「リモートフォームでcustomFieldを追加　戻り値をcustomFieldにする」
    ''' </summary>
    Public Property customField As String = ""

    ''' <summary>
    ''' Set by buttonRun from the first chosen range before its next number is advanced, so cs1Num
    ''' is the first number reserved from it; they stay 0 and False when no first range is chosen.
    ''' </summary>
    Public Property cs1Num As Long = 0
    Public Property cs1Min As Long = 0
    Public Property cs1Max As Long = 0
    Public Property cs1Lop As Boolean = False

    ''' <summary>
    ''' Same as the cs1 values but for the second range, which only receives the records the first
    ''' range could not take.
    ''' </summary>
    Public Property cs2Num As Long = 0
    Public Property cs2Min As Long = 0
    Public Property cs2Max As Long = 0
    Public Property cs2Lop As Boolean = False

    ''' <summary>
    ''' Range list built from YMT_QNO with a leading placeholder row whose YMT_ID is 0, meaning no
    ''' range; the capacity handlers look up row indexes in this table, not in the combos' own
    ''' filtered copies.
    ''' </summary>
    Private S_TBL As DataTable = Nothing
    ''' <summary>
    ''' Text from the message XML placed between each range's name and its remaining count in the
    ''' Dsp column.
    ''' </summary>
    Private S_DSP As String = Nothing
    Private sMsg As PD_XML_MSGBOX_TYPE = Nothing
    ''' <summary>
    ''' Combo values captured when each combo gets focus.
    ''' </summary>
    Dim S_SELECT1 As Integer = 0
    Dim S_SELECT2 As Integer = 0

    ''' <summary>
    ''' Escキーを有効することため
    ''' </summary>
    ''' <param name="keyData"></param>
    ''' <returns></returns>
    <Security.Permissions.UIPermission(Security.Permissions.SecurityAction.Demand, Window:=Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        'アクティブなコントロールがButtonの場合
        If TypeOf Me.ActiveControl Is System.Windows.Forms.Button Then
            ' Buttons keep the default handling, so Enter still clicks them.
            Return MyBase.ProcessDialogKey(keyData)
        End If
        '何かキーが押されているか調べる
        'ただし、Alt、Ctrl、Shiftキーは調べない
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso _
        (keyData And (Keys.Control Or Keys.Alt)) = 0 Then
            'ENTERキーが押された時の処理
            Me.ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            ' Returning True marks Enter as handled once it has moved focus like Tab (backward
            ' when Shift is held), so it goes no further.
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    ''' Validates the choices, re-reads the ranges, checks capacity again and writes the advanced
    ''' next numbers back to YMT_QNO; the dialog closes with OK only when the update has run.
    ''' </summary>
    Private Sub buttonRun_Click(sender As Object, e As EventArgs) Handles buttonRun.Click
        ' Sum of free numbers in the chosen ranges, compared with the record count.
        Dim F_SEQ As Long = 0
        ' Number of records to number; the allocation below reduces it as each range takes its
        ' share.
        Dim F_Count As Integer = PD_DATATABLE_DATA.Rows.Count
        ' "0" means no range, matching the placeholder row's YMT_ID.
        Dim F_NO1 As String = "0"
        Dim F_NO2 As String = "0"

        If comboField.Text = "" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("NothingField"))
            Exit Sub
        End If
        If comboSelect.Text = "" Then
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("NothingSelect"))
            Exit Sub
        End If

        ' Confirmation prompt; answering No leaves the database untouched.
        sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("Run"))
        If MsgBoxResult.No = MsgBox(comboField.Text & sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE) Then Exit Sub

        ' SelectedValue is the range's YMT_ID, since both combos use it as ValueMember.
        If Not comboSelect.SelectedValue Is Nothing Then F_NO1 = comboSelect.SelectedValue.ToString
        If Not comboSelect2.SelectedValue Is Nothing Then F_NO2 = comboSelect2.SelectedValue.ToString

        Dim F_SEQ1 As Integer = 0
        Dim F_SEQ2 As Integer = 0

        Dim Ymt_Table As New DataTable
        ' Fresh read of all columns, because the remaining counts shown in the combos may be
        ' stale, and the command builder below forms its UPDATE from this same SELECT.
        Dim Ymt_da As New OleDbDataAdapter("Select * From YMT_QNO Order by YMT_ID", PDCONNECTION_HOJYO)
        'CLASSコネクション使用すると結果はＯＫでしたが、再ビルド後、エラー発生
        Ymt_da.Fill(Ymt_Table)
        ' With no ranges at all the dialog closes as Cancel.
        If Ymt_Table.Rows.Count = 0 Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("TableNothing"))
            MsgBox(comboField.Text & sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE)
            Ymt_Table.Dispose()
            Ymt_da.Dispose()
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        ' Finds the chosen row and adds its capacity: a looping range counts as 1000000, a fixed
        ' range as Max - No + 1. Example: No 991 and Max 1000 give 10 free numbers.
        If Not "0" = F_NO1 Then
            For I As Integer = 0 To Ymt_Table.Rows.Count - 1
                If Ymt_Table.Rows(I)("YMT_ID").ToString = F_NO1 Then
                    F_SEQ1 = I
                    If CBool(Ymt_Table.Rows(I)("LoopOK").ToString) Then
                        F_SEQ += 1000000
                    Else
                        F_SEQ += CLng(Ymt_Table.Rows(I)("YMT_MAX").ToString) - CLng(Ymt_Table.Rows(I)("YMT_No").ToString) + 1
                    End If
                    Exit For
                End If
            Next
        End If
        ' The second range adds to the same total, so two short ranges can together cover the
        ' records.
        If Not "0" = F_NO2 Then
            For I As Integer = 0 To Ymt_Table.Rows.Count - 1
                If Ymt_Table.Rows(I)("YMT_ID").ToString = F_NO2 Then
                    F_SEQ2 = I
                    If CBool(Ymt_Table.Rows(I)("LoopOK").ToString) Then
                        F_SEQ += 1000000
                    Else
                        F_SEQ += CLng(Ymt_Table.Rows(I)("YMT_MAX").ToString) - CLng(Ymt_Table.Rows(I)("YMT_No").ToString) + 1
                    End If
                    Exit For
                End If
            Next
        End If
        ' Example: 500 records with 300 free in the first range and 150 in the second gives 450 <
        ' 500, so nothing is written.
        If F_SEQ < F_Count Then
            sMsg = PF_GETXMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("buttonRun"), "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))
            MsgBox(comboField.Text & sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE)
            Ymt_Table.Dispose()
            Ymt_da.Dispose()
            Exit Sub
        End If


        ' Allocation: the first range takes as many records as it can, and whatever is left in
        ' F_Count goes to the second.
        Dim D_NO As Long = 0
        Dim D_MAX As Long = 0
        Dim D_MIN As Long = 0
        If Not "0" = F_NO1 Then
            ' DataRow column lookup ignores case when the name is unique, so YMT_NO and YMT_No
            ' name the same column.
            D_NO = CLng(Ymt_Table.Rows(F_SEQ1)("YMT_NO").ToString)
            D_MAX = CLng(Ymt_Table.Rows(F_SEQ1)("YMT_Max").ToString)
            D_MIN = CLng(Ymt_Table.Rows(F_SEQ1)("YMT_Min").ToString)
            ' Recorded before the next number is advanced, so the caller sees where numbering
            ' starts.
            cs1Num = D_NO
            cs1Max = D_MAX
            cs1Min = D_MIN
            cs1Lop = CBool(Ymt_Table.Rows(F_SEQ1)("LoopOK").ToString)
            If CBool(Ymt_Table.Rows(F_SEQ1)("LoopOK").ToString) Then
                D_NO += F_Count
                ' A loop range wraps back to YMT_Min after YMT_Max. Example: No 95, Max 100, Min 1
                ' and 10 records gives (105 - 1) Mod 100 + 1 = 5, so numbers 95 to 100 and 1 to 4 are
                ' used and 5 is stored as the next number.
                If D_NO > D_MAX Then D_NO = (D_NO - D_MIN) Mod (D_MAX - D_MIN + 1) + D_MIN
                Ymt_Table.Rows(F_SEQ1)("YMT_NO") = D_NO
                ' A looping range absorbs every remaining record, leaving none for the second
                ' range.
                F_Count = 0
            Else
                ' Example: No 91, Max 100 and 25 records exceed the range, so 101 is stored
                ' (remaining count 0) and 25 - 10 = 15 records pass to the second range; with 5
                ' records, 96 is stored instead.
                If D_NO + F_Count > D_MAX Then
                    Ymt_Table.Rows(F_SEQ1)("YMT_NO") = D_MAX + 1
                    F_Count = F_Count - CInt(D_MAX - D_NO + 1)
                Else
                    Ymt_Table.Rows(F_SEQ1)("YMT_NO") = D_NO + F_Count
                    F_Count = 0
                End If
            End If
        End If
        ' Same rules for the second range; when the first range took everything, F_Count is 0 and
        ' its next number is stored unchanged.
        If Not "0" = F_NO2 Then
            D_NO = CLng(Ymt_Table.Rows(F_SEQ2)("YMT_NO").ToString)
            D_MAX = CLng(Ymt_Table.Rows(F_SEQ2)("YMT_Max").ToString)
            D_MIN = CLng(Ymt_Table.Rows(F_SEQ2)("YMT_Min").ToString)
            cs2Num = D_NO
            cs2Max = D_MAX
            cs2Min = D_MIN
            cs2Lop = CBool(Ymt_Table.Rows(F_SEQ2)("LoopOK").ToString)
            If CBool(Ymt_Table.Rows(F_SEQ2)("LoopOK").ToString) Then
                D_NO += F_Count
                If D_NO > D_MAX Then D_NO = (D_NO - D_MIN) Mod (D_MAX - D_MIN + 1) + D_MIN
                Ymt_Table.Rows(F_SEQ2)("YMT_NO") = D_NO
                F_Count = 0
            Else
                If D_NO + F_Count > D_MAX Then
                    Ymt_Table.Rows(F_SEQ2)("YMT_NO") = D_MAX + 1
                    F_Count = F_Count - CInt(D_MAX - D_NO + 1)
                Else
                    Ymt_Table.Rows(F_SEQ2)("YMT_NO") = D_NO + F_Count
                    F_Count = 0
                End If
            End If
        End If
        Ymt_Table.Rows(F_SEQ2).EndEdit()

        ' The command builder generates the UPDATE from the adapter's SELECT, and Update sends
        ' only the rows whose YMT_NO was changed.
        Dim NO_B As New OleDbCommandBuilder(Ymt_da)
        Ymt_da.Update(Ymt_Table)

        Ymt_Table.Dispose()
        NO_B.Dispose()
        Ymt_da.Dispose()

        ' customField is set only on this successful path, so a cancelled dialog leaves it empty.
        customField = comboField.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without touching the database or customField.
    ''' </summary>
    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Prepares texts, fills the field list, builds S_TBL and binds both combos with Run disabled.
    ''' </summary>
    Private Sub dRMailNumbering_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Form caption and the S_DSP separator come from the message XML.
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text")
        S_DSP = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Dsp")
        Me.Font = PD_FONT_POPUP

        ' Errors while applying control texts are ignored, so the form still opens with its
        ' designer texts.
        Try
            PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1)
        Catch ex As Exception

        End Try

        With comboField
            ' The loop starts at 1, so row 0 of PD_DATATABLE_MASKBAS is never offered.
            For I As Integer = 1 To PD_DATATABLE_MASKBAS.Rows.Count - 1
                .Items.Add(PD_DATATABLE_MASKBAS.Rows(I)("F_Name"))
            Next
        End With

        S_TBL = New DataTable
        S_TBL.Columns.Add("YMT_ID", Type.GetType("System.Int32"))
        S_TBL.Columns.Add("Dsp", Type.GetType("System.String"))
        S_TBL.Columns.Add("Zansu", Type.GetType("System.Int64"))
        S_TBL.Columns.Add("LoopOK", Type.GetType("System.Boolean"))

        Dim Ymt_Table As New DataTable
        ' Dsp is the range text (or its ID when YMT_TEXT is null), two spaces, S_DSP, then "Loop"
        ' or the remaining count; quotes in S_DSP are doubled to keep the SQL string literal
        ' intact. Zansu is Max - No + 1, or 0 when that is not numeric. Example: Max 100, No 91
        ' give Zansu 10.
        Dim Ymt_Qury As String = "Select YMT_ID,IIF(IsNull(YMT_TEXT),YMT_ID,YMT_TEXT) & '  " & If(S_DSP, "").Replace("'", "''") & "' & iif(LoopOK=True,'Loop',iif(isnumeric(YMT_MAX-YMT_NO+1),YMT_MAX-YMT_NO+1,0)) As Dsp,iif(isnumeric(YMT_MAX-YMT_NO+1),YMT_MAX-YMT_NO+1,0) As Zansu,LoopOK From YMT_QNO Order By YMT_ID"
        Dim Ymt_da As New OleDbDataAdapter(Ymt_Qury, PDCONNECTION_HOJYO)
        Ymt_da.Fill(Ymt_Table)

        Dim Ymt_ROW As DataRow
        ' Placeholder row with ID 0, empty text, no capacity and no loop, so each combo can show
        ' no range.
        Ymt_ROW = S_TBL.NewRow()
        Ymt_ROW("YMT_ID") = 0
        Ymt_ROW("DSP") = Nothing
        Ymt_ROW("Zansu") = 0
        Ymt_ROW("LoopOK") = False
        S_TBL.Rows.Add(Ymt_ROW)

        If Ymt_Table.Rows.Count > 0 Then

            For I As Integer = 0 To Ymt_Table.Rows.Count - 1
                Ymt_ROW = S_TBL.NewRow()
                Ymt_ROW("YMT_ID") = CInt(Ymt_Table.Rows(I)("YMT_ID").ToString)
                Ymt_ROW("DSP") = (Ymt_Table.Rows(I)("DSP").ToString)
                Ymt_ROW("Zansu") = CLng(Ymt_Table.Rows(I)("Zansu").ToString)
                Ymt_ROW("LoopOK") = CBool(Ymt_Table.Rows(I)("LoopOK").ToString)
                S_TBL.Rows.Add(Ymt_ROW)
            Next

        End If
        Ymt_Table.Dispose()
        Ymt_da.Dispose()

        With comboSelect
            .DisplayMember = "Dsp"
            .ValueMember = "YMT_ID"
            ' Each combo gets its own copy, so the two keep separate selections and rows can be
            ' removed from one list without affecting the other.
            .DataSource = S_TBL.Copy
            .SelectedIndex = 0
        End With
        With comboSelect2
            .DisplayMember = "Dsp"
            .ValueMember = "YMT_ID"
            .DataSource = S_TBL.Copy
            ' The second combo stays disabled until the first range alone proves too small.
            .Enabled = False
            .SelectedIndex = 0
        End With

        S_SELECT1 = 0
        S_SELECT2 = 0
        ' Run stays disabled until a handler confirms enough capacity.
        buttonRun.Enabled = False
        ' Attached only after binding and SelectedIndex are set, so setup does not run the
        ' capacity check; comboSelect2's handler is first attached when one of the other handlers
        ' rebinds it.
        AddHandler comboSelect.SelectedValueChanged, AddressOf comboSelect1_SelectedValueChanged
    End Sub

    ''' <summary>
    ''' Opens dRMailNumberTable modally, then rebuilds S_TBL from the database, rebinds both combos
    ''' keeping the previous choices and re-checks capacity.
    ''' </summary>
    Private Sub buttonNumber_Click(sender As Object, e As EventArgs) Handles buttonNumber.Click
        ' Any exception silently ends the refresh, leaving the combos and Run in whatever state
        ' was reached.
        Try
            ' Choices are captured before the modal dialog so they can be restored after
            ' rebinding.
            Dim F_No1 As String = "0"
            Dim F_No2 As String = "0"
            If Not comboSelect.SelectedValue Is Nothing Then F_No1 = comboSelect.SelectedValue.ToString
            If Not comboSelect2.SelectedValue Is Nothing Then F_No2 = comboSelect2.SelectedValue.ToString
            Dim F_SEQ1 As Integer = 0
            Dim F_SEQ2 As Integer = 0
            Dim F_SEQ As Integer = 0
            Dim F_Frm As New dRMailNumberTable
            F_Frm.StartPosition = FormStartPosition.CenterParent
            F_Frm.ShowDialog(Me)
            S_TBL = New DataTable
            S_TBL.Columns.Add("YMT_ID", Type.GetType("System.Int32"))
            S_TBL.Columns.Add("Dsp", Type.GetType("System.String"))
            S_TBL.Columns.Add("Zansu", Type.GetType("System.Int32"))
            S_TBL.Columns.Add("LoopOK", Type.GetType("System.Boolean"))
            Dim Ymt_Table As New DataTable
            Dim Ymt_Qury As String = "Select YMT_ID,IIF(IsNull(YMT_TEXT),YMT_ID,YMT_TEXT) & '  " & If(S_DSP, "").Replace("'", "''") & "' & iif(LoopOK=True,'Loop',iif(isnumeric(YMT_MAX-YMT_NO+1),YMT_MAX-YMT_NO+1,0)) As Dsp,iif(isnumeric(YMT_MAX-YMT_NO+1),YMT_MAX-YMT_NO+1,0) As Zansu,LoopOK From YMT_QNO Order By YMT_ID"
            Dim Ymt_da As New OleDbDataAdapter(Ymt_Qury, PDCONNECTION_HOJYO)
            Ymt_da.Fill(Ymt_Table)

            Dim Ymt_ROW As DataRow
            Ymt_ROW = S_TBL.NewRow()
            Ymt_ROW("YMT_ID") = 0
            Ymt_ROW("DSP") = Nothing
            Ymt_ROW("Zansu") = 0
            Ymt_ROW("LoopOK") = False
            S_TBL.Rows.Add(Ymt_ROW)

            If Ymt_Table.Rows.Count > 0 Then
                For I As Integer = 0 To Ymt_Table.Rows.Count - 1
                    Ymt_ROW = S_TBL.NewRow()
                    Ymt_ROW("YMT_ID") = CInt(Ymt_Table.Rows(I)("YMT_ID").ToString)
                    Ymt_ROW("DSP") = (Ymt_Table.Rows(I)("DSP").ToString)
                    Ymt_ROW("Zansu") = CInt(Ymt_Table.Rows(I)("Zansu").ToString)
                    Ymt_ROW("LoopOK") = CBool(Ymt_Table.Rows(I)("LoopOK").ToString)
                    S_TBL.Rows.Add(Ymt_ROW)
                Next
            End If

            Ymt_Table.Dispose()
            Ymt_da.Dispose()

            ' Handlers are detached so rebinding and restoring the choices run no checks against
            ' half-updated lists.
            RemoveHandler comboSelect.SelectedValueChanged, AddressOf comboSelect1_SelectedValueChanged
            RemoveHandler comboSelect2.SelectedValueChanged, AddressOf comboSelect2_SelectedValueChanged

            Ymt_Table = New DataTable
            Ymt_Table = S_TBL.Copy

            ' The first list omits the range chosen in the second, and the second list below omits
            ' the first's, so one range cannot be chosen twice.
            If Not "0" = F_No2 Then
                For I As Integer = 0 To Ymt_Table.Rows.Count - 1
                    If F_No2 = Ymt_Table.Rows(I)("YMT_ID").ToString Then
                        Ymt_Table.Rows.RemoveAt(I)
                        Exit For
                    End If
                Next
            End If
            comboSelect.DataSource = Ymt_Table

            Ymt_Table = New DataTable
            Ymt_Table = S_TBL.Copy

            If Not "0" = F_No1 Then
                For I As Integer = 0 To Ymt_Table.Rows.Count - 1
                    If F_No1 = Ymt_Table.Rows(I)("YMT_ID").ToString Then
                        Ymt_Table.Rows.RemoveAt(I)
                        Exit For
                    End If
                Next
            End If
            comboSelect2.DataSource = Ymt_Table

            ' As Integer, the type of YMT_ID: Mono's ComboBox finds a SelectedValue by Equals only (.NET's DataView
            ' converts it), so a String cleared both choices under Mono.
            comboSelect.SelectedValue = CInt(F_No1)
            comboSelect2.SelectedValue = CInt(F_No2)

            AddHandler comboSelect.SelectedValueChanged, AddressOf comboSelect1_SelectedValueChanged
            AddHandler comboSelect2.SelectedValueChanged, AddressOf comboSelect2_SelectedValueChanged

            F_SEQ1 = 0
            F_SEQ2 = 0
            F_SEQ = 0
            ' Index 0 is kept when the value is "0" or not found; that is the placeholder row,
            ' which adds nothing to the sum and does not loop.
            For I As Integer = 0 To S_TBL.Rows.Count - 1
                If S_TBL.Rows(I)("YMT_ID").ToString = F_No1 Then
                    F_SEQ1 = I
                    Exit For
                End If
            Next
            For I As Integer = 0 To S_TBL.Rows.Count - 1
                If S_TBL.Rows(I)("YMT_ID").ToString = F_No2 Then
                    F_SEQ2 = I
                    Exit For
                End If
            Next
            ' A looping range, first or second, covers any count, so Run is enabled without summing.
            If CBool(S_TBL.Rows(F_SEQ1)("LoopOK").ToString) OrElse CBool(S_TBL.Rows(F_SEQ2)("LoopOK").ToString) Then
                buttonRun.Enabled = True
            Else
                ' Example: 300 + 150 free numbers against 500 records leaves Run disabled and
                ' shows the shortage message.
                F_SEQ = CInt(S_TBL.Rows(F_SEQ1)("Zansu").ToString) + CInt(S_TBL.Rows(F_SEQ2)("Zansu").ToString)
                If F_SEQ < PD_DATATABLE_DATA.Rows.Count Then
                    buttonRun.Enabled = False
                    ' The message names the first combo while no first range is chosen, and the
                    ' second otherwise.
                    If comboSelect.SelectedValue.ToString = "0" Then
                        '選択番号1の空き数が不足しています
                        Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboSelect"), "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))
                    Else
                        '選択番号2の空き数が不足しています
                        Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboSelect2"), "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))
                        ' The first list is rebound without the second's range, with its handler
                        ' detached so the rebinding runs no check.
                        If Not F_No2 = "0" Then
                            Dim Dta1 As New DataTable
                            Dta1 = S_TBL.Copy
                            For I As Integer = 0 To Dta1.Rows.Count - 1
                                If Dta1.Rows(I)("YMT_ID").ToString = F_No2 Then
                                    Dta1.Rows.RemoveAt(I)
                                    Exit For
                                End If
                            Next
                            RemoveHandler comboSelect.SelectedValueChanged, AddressOf comboSelect1_SelectedValueChanged
                            With comboSelect
                                .DataSource = Dta1
                                .SelectedValue = CInt(F_No1)            ' Integer for Mono, as above
                            End With
                            AddHandler comboSelect.SelectedValueChanged, AddressOf comboSelect1_SelectedValueChanged
                        End If
                    End If
                Else
                    buttonRun.Enabled = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Re-checks capacity when the first range changes and opens the second combo when the first
    ''' falls short.
    ''' </summary>
    Private Sub comboSelect1_SelectedValueChanged(sender As Object, e As EventArgs)
        Dim F_SEQ As Long = 0
        Dim F_SEQ1 As Integer = 0
        Dim F_SEQ2 As Integer = 0

        Try
            ' SelectedValue can be Nothing while the list is being rebound.
            If comboSelect.SelectedValue Is Nothing Then Exit Sub
            ' Choosing no range resets and disables the second combo, disables Run and rebinds the
            ' first list to a full copy, so a range removed earlier is offered again.
            If comboSelect.SelectedValue.ToString = "0" Then
                comboSelect2.SelectedIndex = 0
                comboSelect2.Enabled = False
                buttonRun.Enabled = False
                RemoveHandler comboSelect.SelectedValueChanged, AddressOf comboSelect1_SelectedValueChanged
                With comboSelect
                    .DataSource = S_TBL.Copy
                End With
                AddHandler comboSelect.SelectedValueChanged, AddressOf comboSelect1_SelectedValueChanged

                Exit Sub
            End If

            Dim F_No1 As String = comboSelect.SelectedValue.ToString
            Dim F_No2 As String = comboSelect2.SelectedValue.ToString
            For I As Integer = 0 To S_TBL.Rows.Count - 1
                If S_TBL.Rows(I)("YMT_ID").ToString = F_No1 Then
                    F_SEQ1 = I
                    Exit For
                End If
            Next
            For I As Integer = 0 To S_TBL.Rows.Count - 1
                If S_TBL.Rows(I)("YMT_ID").ToString = F_No2 Then
                    F_SEQ2 = I
                    Exit For
                End If
            Next
            ' A looping first range covers any count, so the second is reset to none and disabled,
            ' with its handler detached so the reset runs no check.
            If CBool(S_TBL.Rows(F_SEQ1)("LoopOK").ToString) Then
                RemoveHandler comboSelect2.SelectedValueChanged, AddressOf comboSelect2_SelectedValueChanged
                comboSelect2.SelectedIndex = 0
                comboSelect2.Enabled = False
                AddHandler comboSelect2.SelectedValueChanged, AddressOf comboSelect2_SelectedValueChanged
                buttonRun.Enabled = True
            Else
                F_SEQ = CLng(S_TBL.Rows(F_SEQ1)("Zansu").ToString) + CLng(S_TBL.Rows(F_SEQ2)("Zansu").ToString)
                If F_SEQ < PD_DATATABLE_DATA.Rows.Count Then
                    buttonRun.Enabled = False
                    ' With no second range yet, the second combo is enabled and bound to a list
                    ' without the first's range, so the user can add more capacity; with one
                    ' already chosen, only the message is shown.
                    If comboSelect2.SelectedValue.ToString = "0" Then
                        '選択番号1の空き数が不足しています
                        Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboSelect"), "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))

                        Dim dta1 As New DataTable
                        dta1 = S_TBL.Copy
                        For I As Integer = 0 To dta1.Rows.Count - 1
                            If dta1.Rows(I)("YMT_ID").ToString = F_No1 Then
                                dta1.Rows.RemoveAt(I)
                                Exit For
                            End If
                        Next
                        RemoveHandler comboSelect2.SelectedValueChanged, AddressOf comboSelect2_SelectedValueChanged
                        With comboSelect2
                            .Enabled = True
                            .DataSource = dta1
                        End With
                        AddHandler comboSelect2.SelectedValueChanged, AddressOf comboSelect2_SelectedValueChanged
                    Else
                        '選択番号2の空き数が不足しています
                        Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboSelect2"), "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))
                    End If
                Else
                    buttonRun.Enabled = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Re-checks capacity when the second range changes.
    ''' </summary>
    Private Sub comboSelect2_SelectedValueChanged(sender As Object, e As EventArgs)
        Dim F_SEQ As Integer = 0
        Dim F_SEQ1 As Integer = 0
        Dim F_SEQ2 As Integer = 0

        Try
            If comboSelect2.SelectedValue Is Nothing Then Exit Sub

            Dim F_No1 As String = "0"
            Dim F_No2 As String = "0"
            If Not comboSelect.SelectedValue Is Nothing Then F_No1 = comboSelect.SelectedValue.ToString
            If Not comboSelect2.SelectedValue Is Nothing Then F_No2 = comboSelect2.SelectedValue.ToString

            For I As Integer = 0 To S_TBL.Rows.Count - 1
                If S_TBL.Rows(I)("YMT_ID").ToString = F_No1 Then
                    F_SEQ1 = I
                    Exit For
                End If
            Next
            For I As Integer = 0 To S_TBL.Rows.Count - 1
                If S_TBL.Rows(I)("YMT_ID").ToString = F_No2 Then
                    F_SEQ2 = I
                    Exit For
                End If
            Next
            ' Only the second range's loop flag is checked here, since a looping first range
            ' disables this combo in the first handler.
            If CBool(S_TBL.Rows(F_SEQ2)("LoopOK").ToString) Then
                buttonRun.Enabled = True
            Else
                F_SEQ = CInt(S_TBL.Rows(F_SEQ1)("Zansu").ToString) + CInt(S_TBL.Rows(F_SEQ2)("Zansu").ToString)
                If F_SEQ < PD_DATATABLE_DATA.Rows.Count Then
                    buttonRun.Enabled = False
                    ' The message names the first combo while no first range is chosen, and the
                    ' second otherwise.
                    If comboSelect.SelectedValue.ToString = "0" Then
                        '選択番号1の空き数が不足しています
                        Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboSelect"), "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))
                    Else
                        '選択番号2の空き数が不足しています
                        Call PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("comboSelect2"), "MsgBox" & PF_XMLSTRING_INDEX("RangeOut"))
                        ' The first list is rebuilt without the second's range and the first
                        ' choice restored, with its handler detached so the rebinding runs no
                        ' check.
                        If Not F_No2 = "0" Then
                            Dim Dta1 As New DataTable
                            Dta1 = S_TBL.Copy
                            For I As Integer = 0 To Dta1.Rows.Count - 1
                                If Dta1.Rows(I)("YMT_ID").ToString = F_No2 Then
                                    Dta1.Rows.RemoveAt(I)
                                    Exit For
                                End If
                            Next
                            RemoveHandler comboSelect.SelectedValueChanged, AddressOf comboSelect1_SelectedValueChanged
                            With comboSelect
                                .DataSource = Dta1
                                .SelectedValue = CInt(F_No1)            ' Integer for Mono, as above
                            End With
                            AddHandler comboSelect.SelectedValueChanged, AddressOf comboSelect1_SelectedValueChanged
                        End If
                    End If
                Else
                    buttonRun.Enabled = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Records the value when the combo gains focus; a missing selection throws here and is
    ''' ignored, leaving the old value.
    ''' </summary>
    Private Sub comboSelect_GotFocus(sender As Object, e As EventArgs) Handles comboSelect.GotFocus
        Try
            S_SELECT1 = CInt(comboSelect.SelectedValue.ToString)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub comboSelect2_GotFocus(sender As Object, e As EventArgs) Handles comboSelect2.GotFocus
        Try
            S_SELECT2 = CInt(comboSelect2.SelectedValue.ToString)
        Catch ex As Exception
        End Try
    End Sub

End Class
