' Builds the columns of a search-result DataGridView from the field rows in PD_DATATABLE_MASKBAS
' and, when the setting is on, overlays saved widths, visibility and order. Columns are added in a
' fixed sequence: an editable PrintCheck column for the FRList form only, D_No, one column per
' field row, then a hidden AutoNo. A running counter supplies each column's DisplayIndex. Widths
' are multiples of a per-character unit measured with PD_FONT_LIST. The saved layout in
' SMGridLayout finds columns by name, so it can only be applied after they are all added.
Option Explicit On

Partial Module BasForm

    Public Sub PS_SEARCHGRIDLOAD(ByRef ActFrm As Form, ByRef ActGrd As CS_DATAGRIDVIEW)

        Dim DGV_COLSTYLE As DataGridViewTextBoxColumn
        Dim DGV_COLSTYLECHK As DataGridViewCheckBoxColumn

        Dim intSumW As Integer = 0          'Gridの内部幅
        Dim intHeight As Integer = 0
        Dim RENUM As New ToolStripMenuItem
        ' ReDim without Preserve discards every earlier entry and leaves slots 0 to 999; this
        ' routine fills only slot 0, and only for FRList.
        ReDim PD_CARD_CONTROL(999)
        Dim intFNo As Integer = 0
        Dim intOrder As Integer = 0
        Dim intRowLoop As Integer = 0
        Dim intf As Integer

        ' Editable cells, the PrintCheck text cells and the checkbox field columns, enter edit
        ' mode as soon as they get focus, with no extra click or key.
        ActGrd.EditMode = DataGridViewEditMode.EditOnEnter

        Dim sizeW As Size = PF_FORMCONTROLSIZE(PD_FONT_LIST, CN_CONTROLSIZE_CHECKSTRING, 0, Nothing)

        ' Average character width used as the width unit for every column except AutoNo. For
        ' example, a 200 px wide measurement of a 20 character string gives 10. Convert.ToInt32
        ' rounds halves to even.
        Dim cCOLWIDTH As Integer = Convert.ToInt32(sizeW.Width / CN_CONTROLSIZE_CHECKSTRING.Length)


        Dim sTEXT As String = Nothing
        Dim sCONTROLNAME As String = Nothing
        Dim sCTLWIDTH As Single = 0
        Dim sTYPELENG As Integer = 0
        Dim sCTLLEFT As Integer = 0


        Dim sCTLTYPE As Byte = 0
        Dim ForeColor As Color = New Color
        Dim BackColor As Color = New Color
        Dim CTLMEMO As String = Nothing

        With ActGrd 'FORM項目

            .Enabled = True
            .ScrollBars = ScrollBars.Both
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' Header height is 1.2 times the text height. For example, a 15 px text gives 18 px.
            .ColumnHeadersHeight = Convert.ToInt32(PF_TEXTHEIGHT(PD_FONT_LIST) * 1.2)
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            intHeight = .ColumnHeadersHeight
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AlternatingRowsDefaultCellStyle.BackColor() = Color.WhiteSmoke
            .AutoGenerateColumns = False
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .RowTemplate.Height = sizeW.Height

            BackColor = .BackgroundColor
            ForeColor = .ForeColor
            Dim COL As DataGridViewColumn
            ' Only this form gets the PrintCheck column. It is also recorded in PD_CARD_CONTROL
            ' slot 0, since intFNo is still 0 here, so other code can look up its caption, name,
            ' width, fonts and colours.
            If "FRList" = ActFrm.Name Then
                DGV_COLSTYLE = New DataGridViewTextBoxColumn

                .Columns.Add(DGV_COLSTYLE)

                COL = .Columns(.Columns.Count - 1)
                COL.Name = "PrintCheck"
                ' intOrder counts columns as they are added, so D_No lands at display position 1
                ' when PrintCheck exists and 0 otherwise.
                COL.DisplayIndex = intOrder
                COL.HeaderText = "処理"
                COL.DataPropertyName = "PrintCheck"

                COL.Width = cCOLWIDTH * 5
                intSumW = intSumW + COL.Width
                COL.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                COL.ReadOnly = False
                COL.SortMode = DataGridViewColumnSortMode.Automatic
                COL.Tag = intFNo

                sTEXT = COL.HeaderText.ToString
                sCONTROLNAME = COL.Name.ToString()
                sCTLWIDTH = COL.Width

                COL = Nothing
                With PD_CARD_CONTROL(intFNo)
                    .sUSE = True
                    .sDATANO = 0
                    .sMAXDIGIT = 2
                    .sTEXT = sTEXT
                    .sCONTROLNAME = sCONTROLNAME
                    .sCTLWIDTH = sCTLWIDTH
                    .sFONT = PD_FONT_LIST
                    .sGRIDFONT = PD_FONT_LIST
                    .sREFERENCEFONT = PD_FONT_LIST
                    .sFORECOLOR = ForeColor
                    .sBACKCOLOR = BackColor

                End With
                intOrder = intOrder + 1
            End If
            DGV_COLSTYLE = New DataGridViewTextBoxColumn

            .Columns.Add(DGV_COLSTYLE)

            COL = .Columns(.Columns.Count - 1)
            COL.Name = "D_No"
            COL.DisplayIndex = intOrder
            COL.HeaderText = "登録番号"
            COL.DataPropertyName = "D_No"

            COL.Width = cCOLWIDTH * 8
            intSumW = intSumW + COL.Width
            COL.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            COL.ReadOnly = True
            COL.SortMode = DataGridViewColumnSortMode.Automatic
            ' intFNo is still 0 here, so D_No carries the same Tag as PrintCheck; field columns
            ' carry their F_No instead.
            COL.Tag = intFNo

            sTEXT = COL.HeaderText.ToString
            sCONTROLNAME = COL.Name.ToString()
            sCTLWIDTH = COL.Width

            COL = Nothing
            intOrder = intOrder + 1

            ' Each field row becomes one column named F plus its three-digit F_No, e.g. F_No 7
            ' gives F007. That name is also the DataPropertyName, so the bound source must expose
            ' columns with these names.
            For Each DR As DataRow In PD_DATATABLE_MASKBAS.Rows
                intFNo = DR.Item("F_No")
                sTEXT = DR.Item("F_Name").ToString
                sCONTROLNAME = "F" + intFNo.ToString("000")
                sTYPELENG = DR.Item("F_Leng")

                ' Only the type チェック yields a checkbox column; every other type, including unknown
                ' ones, falls to the text column branch.
                If DR.Item("F_Type").ToString = "チェック" Then
                    intf = 4
                Else
                    intf = 1
                End If

                Select Case intf

                    Case 4
                        DGV_COLSTYLECHK = New DataGridViewCheckBoxColumn
                        DGV_COLSTYLECHK.FlatStyle = FlatStyle.Standard
                        .Columns.Add(DGV_COLSTYLECHK)

                    Case Else
                        DGV_COLSTYLE = New DataGridViewTextBoxColumn

                        .Columns.Add(DGV_COLSTYLE)
                End Select

                COL = .Columns(.Columns.Count - 1)
                COL.Name = sCONTROLNAME
                COL.DisplayIndex = intOrder
                COL.HeaderText = sTEXT
                COL.DataPropertyName = sCONTROLNAME

                ' Two characters of padding are added to the field length. For example, F_Leng 10
                ' with a unit of 8 gives 96 px.
                COL.Width = cCOLWIDTH * (sTYPELENG + 2)
                intSumW = intSumW + COL.Width
                COL.DefaultCellStyle.WrapMode = DataGridViewTriState.True

                ' Numbers align right and dates and date-times centre. Checkbox columns keep the
                ' default alignment, and any other type aligns left.
                Select Case DR.Item("F_Type").ToString
                    Case "数値"
                        COL.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case "日付"
                        COL.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case "チェック"
                    Case "日時"
                        COL.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case Else
                        COL.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft


                End Select

                ' Field columns cannot be sorted by header click, unlike D_No and PrintCheck.
                COL.SortMode = DataGridViewColumnSortMode.NotSortable
                COL.Tag = intFNo

                sCTLWIDTH = COL.Width

                COL = Nothing
                intOrder = intOrder + 1
            Next
            ' The AutoNo column is tagged 999 rather than with a field number.
            intFNo = 999

            DGV_COLSTYLE = New DataGridViewTextBoxColumn

            .Columns.Add(DGV_COLSTYLE)

            COL = .Columns(.Columns.Count - 1)
            COL.Name = "AutoNo"
            COL.DisplayIndex = intOrder
            COL.HeaderText = "AutoNo"
            COL.DataPropertyName = "AutoNo"

            ' AutoNo is sized from an 8-character measurement against the form, not from
            ' cCOLWIDTH.
            COL.Width = PF_FORM_STRINGSIZE(ActFrm, PD_FONT_LIST, 8, Nothing).Width
            intSumW = intSumW + COL.Width
            COL.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            COL.ReadOnly = True
            COL.SortMode = DataGridViewColumnSortMode.NotSortable
            COL.Tag = intFNo
            COL.Visible = False

            COL = Nothing
        End With

        ' Saved layout rows are read for the current menu only. A Nothing menu code is passed as
        ' an empty string.
        If PD_SYSTEM_SETTING.sGridLayout = True Then
            'Grid幅復元

            Dim DT_GridLayoutWork As New DataTable
            PD_SQLWORK = "SELECT * FROM SMGridLayout Where MenuRet=? Order By ColumnID"

            Dim DA As New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            DA.SelectCommand.Parameters.AddWithValue("@MenuRet", If(PD_SYORI.sMenuRet, ""))

            DA.Fill(DT_GridLayoutWork)

            If DT_GridLayoutWork.Rows.Count > 0 Then
                Dim ColumnID As Integer
                Dim ColumnName As String = ""

                Dim DspIDExists As Boolean

                ' Checked once on the first row. Every row of a DataTable has the same columns, so
                ' the answer holds for the whole loop.
                DspIDExists = PF_FIELDEXISTS(DT_GridLayoutWork.Rows(0), "DspID")
                Try
                    IEnd_i = DT_GridLayoutWork.Rows.Count - 1
                    ' A saved ColumnName with no matching grid column gives Nothing from the
                    ' collection and throws. A DspID outside the column range also throws. Either
                    ' way the catch below runs.
                    For I = 0 To IEnd_i
                        ColumnID = DT_GridLayoutWork.Rows(I).Item("ColumnID")
                        ColumnName = DT_GridLayoutWork.Rows(I).Item("ColumnName").ToString
                        Select Case ColumnID
                            ' Rows with ColumnID -1 are skipped, so that column keeps the size and
                            ' order built above.
                            Case -1
                            Case 0
                                ActGrd.Columns(ColumnName).Width = DT_GridLayoutWork.Rows(I).Item("ColumnWidth")
                                ActGrd.Columns(ColumnName).Visible = DT_GridLayoutWork.Rows(I).Item("ColumnVew")
                                If DspIDExists = True Then
                                    ActGrd.Columns(ColumnName).DisplayIndex = DT_GridLayoutWork.Rows(I).Item("DspID")
                                End If
                            Case Else
                                ' For menu MS0101 the saved settings of a W_No column are ignored.
                                If PD_SYORI.sMenuRet = "MS0101" Then
                                    If ColumnName = "W_No" Then Continue For
                                End If

                                ActGrd.Columns(ColumnName).Width = DT_GridLayoutWork.Rows(I).Item("ColumnWidth")
                                ActGrd.Columns(ColumnName).Visible = DT_GridLayoutWork.Rows(I).Item("ColumnVew")
                                If DspIDExists = True Then
                                    ActGrd.Columns(ColumnName).DisplayIndex = DT_GridLayoutWork.Rows(I).Item("DspID")
                                End If

                        End Select
                    Next
                Catch ex As Exception
                    ' After the message, the whole SMGridLayout table is dropped, so every menu
                    ' loses its saved layout and later loads keep the default columns.
                    PF_XMLMSGBOX(PD_SYSTEM_SETTING.sErrMessageXML, "ErrMessage", "MsgBox" + PF_XMLSTRING_INDEX("GridLayoutErr"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    PD_SQLWORK = "Drop Table SMGridLayout"

                    PF_EXECUTENONQUERY(PD_SQLWORK, 0, False)

                End Try
                ' A saved layout may have set AutoNo visible, so it is hidden again after
                ' restoring. This runs only when saved rows were found.
                ActGrd.Columns("AutoNo").Visible = False
            End If
            DT_GridLayoutWork.Dispose()

            DA.Dispose()

        End If

    End Sub

End Module
