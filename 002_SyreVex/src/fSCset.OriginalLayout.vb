' Builds an on-screen and printable layout preview of a card form from the SMCARDFORM table. Each
' row fills a slot in the shared BasConst.PD_CARD_CONTROL array. Ordinary rows also get a
' transparent RectangleShape on S_CONT whose Tag is the slot number. The type-110 row becomes a
' framed area holding an off-screen DataGridView, with one column per row of PD_DATATABLE_MASKDBL,
' and that grid is rendered into S_BMPLINE. S_RET_PICPRINT must run after the slots and S_BMPLINE
' exist; it resolves each shape through its Tag and paints S_PICTBMP, so F_FORMORIGINAL_EDIT calls
' it last. S_POINTGET separately rebuilds the SWLocated work table from the rectangles whose
' border is PD_TARGETCOLOR.
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class fSCset
    Inherits Form

    ''' <summary>
    ''' Rebuilds PD_CARD_CONTROL and the shapes from scratch. Rows arrive sorted by type, then top,
    ''' then left, so regular controls take slot numbers in that order and the grid columns continue
    ''' after them. Slots 0 to 998 are handed out by the running PD_CONTROLCOUNT, and slot 999 is
    ''' kept for the type 100/110 rows.
    ''' </summary>
    Public Sub F_FORMORIGINAL_EDIT()
        Dim PS_ReffTable As OleDbDataAdapter

        BasConst.PD_SYSTEM_SETTING.sYbCdCk = vbNullString

        Dim PS_DataTable As DataTable = New DataTable

        'フォームオブジェクトコントロールＰＶ
        BasConst.PD_SQLWORK = "Select * From SMCARDFORM Order By CtlType,CtlTop,CtlLeft"

        '操作テーブル作成
        PS_ReffTable = New OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)

        '参照テーブル作成
        PS_ReffTable.Fill(PS_DataTable)

        Dim W_FCTLSETTING As String = vbNullString
        Dim W_FCTLWIDTH As Integer = 0
        Dim W_FCTLTOP As Integer = 0
        Dim W_FCTLSPACE As Integer = 0
        Dim W_FCTLLINE As Integer
        Dim W_FCTLLINEHEIGHT As Integer
        '
        Dim W_Work As Integer = 0
        ' W_Work and W_WorkH, the one above, collect the grid's total pixel width and height; they
        ' start at zero once per call, not once per grid.
        Dim W_WorkH As Integer = 0
        Dim W_Loop As Integer
        Dim W_LoopX As Integer = 0
        Dim W_VBorder As Integer = 10
        Dim W_CTLTYPE As Integer
        '
        Dim W_DATATABLE As DataTable = New DataTable
        Dim CS_DGR As CS_DATAGRIDVIEW = New CS_DATAGRIDVIEW
        Dim CS_DGRCOLUMNTEXT As DataGridViewTextBoxColumn
        Dim CS_DGRCOLUMNCOMBO As DataGridViewComboBoxColumn
        Dim CS_DGRCOLUMNCHECK As DataGridViewCheckBoxColumn
        '
        Dim W_RECTSHAPE As RectangleShape
        '
        Dim gpSIZE As RectangleF = New RectangleF
        Dim gpPOINTTAG As Integer = 0
        Dim gpPOINTNAME As String = vbNullString
        Dim gpPOINTF As String = vbNullString
        Dim gpPOINTSIZE As Single = 0
        Dim gpPOINTLEFT As Integer = 0
        Dim gpPOINTWIDTH As Integer = 0
        Dim gpPOINTCR As Byte = 0
        Dim gpPOINTBACK As Color = New Color
        Dim gpPOINTFORE As Color = New Color

        Dim PICKCTL As String = vbNullString

        ' Reset so that regular rows and grid columns are numbered from slot 0 again.
        BasConst.PD_CONTROLCOUNT = 0
        '
        ''印刷項目コントロール格納域
        '頁数コントロール
        BasConst.PD_CARD_CONTROL = New BasConst.PC_FORMCONTROL_CONTEXT(999) {}
        '
        For W_Loop = 0 To PS_DataTable.Rows.Count - 1
            '
            If W_Loop = 42 Then
                Debug.Print(W_Loop.ToString)
            End If
            '
            Select Case PS_DataTable.Rows(W_Loop)("CtlType").ToString
                ' Types 100 and 110 share the reserved slot 999 instead of the next running slot;
                ' because the query sorts by CtlType, a 110 row is handled after any 100 row and
                ' its values are the ones left in slot 999.
                Case "100", "110"
                    W_LoopX = 999
                Case Else
                    W_LoopX = BasConst.PD_CONTROLCOUNT
            End Select
            '
            With BasConst.PD_CARD_CONTROL(W_LoopX)
                '
                .sALIGN = CInt(PS_DataTable.Rows(W_Loop)("CtlAlign").ToString)
                ' Color columns hold a packed 32-bit ARGB integer, which FromArgb unpacks
                ' including the alpha byte.
                .sBACKCOLOR = Color.FromArgb(CInt(PS_DataTable.Rows(W_Loop)("CtlBackColor").ToString))
                .sBORDERCOLOR = Color.FromArgb(CInt(PS_DataTable.Rows(W_Loop)("CtlBorderColor").ToString))
                .sBORDERWIDTH = CSng(PS_DataTable.Rows(W_Loop)("CtlBorderWidth").ToString)
                '
                .sCTLHEIGHT = CSng(PS_DataTable.Rows(W_Loop)("CtlHeight").ToString)
                .sCTLLEFT = CSng(PS_DataTable.Rows(W_Loop)("CtlLeft").ToString)
                .sCTLTOP = CSng(PS_DataTable.Rows(W_Loop)("CtlTop").ToString)
                .sCTLWIDTH = CSng(PS_DataTable.Rows(W_Loop)("CtlWidth").ToString)
                .sDATANO = CInt(PS_DataTable.Rows(W_Loop)("CtlDataNo").ToString)
                '
                .sFONT = New Font(PS_DataTable.Rows(W_Loop)("CtlFontName").ToString, CSng(PS_DataTable.Rows(W_Loop)("CtlFontSize").ToString))
                '
                If CBool(PS_DataTable.Rows(W_Loop)("CtlFontBold")) = True Then
                    ' Each set flag builds a new Font from the previous one with its style ORed
                    ' in, so Bold plus Italic gives FontStyle.Bold Or FontStyle.Italic.
                    .sFONT = New Font(.sFONT, .sFONT.Style Or FontStyle.Bold)
                End If
                If CBool(PS_DataTable.Rows(W_Loop)("CtlFontItalic")) = True Then
                    .sFONT = New Font(.sFONT, .sFONT.Style Or FontStyle.Italic)
                End If
                If CBool(PS_DataTable.Rows(W_Loop)("CtlFontStrike")) = True Then
                    .sFONT = New Font(.sFONT, .sFONT.Style Or FontStyle.Strikeout)
                End If
                If CBool(PS_DataTable.Rows(W_Loop)("CtlFontUnderLine")) = True Then
                    .sFONT = New Font(.sFONT, .sFONT.Style Or FontStyle.Underline)
                End If
                .sFORECOLOR = Color.FromArgb(CInt(PS_DataTable.Rows(W_Loop)("CtlForeColor").ToString))
                '
                .sGRIDCOLUMNWIDTH = PS_DataTable.Rows(W_Loop)("CtlGridColumnWidth").ToString
                .sGRIDROWHEIGHT = CInt(PS_DataTable.Rows(W_Loop)("CtlGridRowHeight").ToString)
                '
                .sGRIDWINDOWLEFT = CSng(PS_DataTable.Rows(W_Loop)("CtlGridWindowLeft").ToString) + 4.752F
                ' Both grid window coordinates, and the reference coordinates below, keep the
                ' stored value plus 4.752, e.g. 10 becomes 14.752.
                .sGRIDWINDOWTOP = CSng(PS_DataTable.Rows(W_Loop)("CtlGridWindowTop").ToString) + 4.752F
                '
                .sGRIDFONT = New Font(PS_DataTable.Rows(W_Loop)("CtlGridFontName").ToString, CSng(PS_DataTable.Rows(W_Loop)("CtlGridFontSize").ToString))
                '
                .sMAXDIGIT = CInt(PS_DataTable.Rows(W_Loop)("CtlMaxDigit").ToString)
                .sMULTILINEDIGIT = CInt(PS_DataTable.Rows(W_Loop)("CtlMultiLineDigit").ToString)
                .sMULTILINELINE = CInt(PS_DataTable.Rows(W_Loop)("CtlMultiLineLine").ToString)
                '
                .sREFERENCELEFT = CSng(PS_DataTable.Rows(W_Loop)("CtlReferenceLeft").ToString) + 4.752F
                .sREFERENCETOP = CSng(PS_DataTable.Rows(W_Loop)("CtlReferenceTop").ToString) + 4.752F
                '
                .sREFERENCEFONT = New Font(PS_DataTable.Rows(W_Loop)("CtlReferenceFontName").ToString, CSng(PS_DataTable.Rows(W_Loop)("CtlReferenceFontSize").ToString))
                '
                .sREFERENCEHEIGHT = CSng(PS_DataTable.Rows(W_Loop)("CtlReferenceHeight").ToString)
                .sREFERENCEWIDTH = CSng(PS_DataTable.Rows(W_Loop)("CtlReferenceWidth").ToString)
                '
                .sTABINDEX = CInt(PS_DataTable.Rows(W_Loop)("CtlTabIndex").ToString)
                '
                .sTEXT = PS_DataTable.Rows(W_Loop)("CtlText").ToString
                .sTYPE = CInt(PS_DataTable.Rows(W_Loop)("CtlType").ToString)
                '
                .sUSE = True
                '
                Select Case CInt(PS_DataTable.Rows(W_Loop)("CtlType").ToString)
                    ' Ordinary controls get a transparent placeholder whose size and position are
                    ' the stored values divided by PD_PIXELSMM_X across and PD_PIXELSMM_Y down,
                    ' rounded by CInt; e.g. a width of 50 with a divisor of 0.25 gives 200.
                    Case Is < 100
                        W_RECTSHAPE = New RectangleShape

                        With W_RECTSHAPE
                            .Name = "CTL" & CStr(W_LoopX)
                            .Height = CInt(BasConst.PD_CARD_CONTROL(W_LoopX).sCTLHEIGHT / BasConst.PD_PIXELSMM_Y)
                            .Width = CInt(BasConst.PD_CARD_CONTROL(W_LoopX).sCTLWIDTH / BasConst.PD_PIXELSMM_X)
                            .BackColor = Color.Transparent
                            .BackStyle = BackStyle.Transparent
                            .BorderStyle = DashStyle.Solid
                            .BorderColor = BasConst.PD_CARD_CONTROL(W_LoopX).sBORDERCOLOR
                            .BorderWidth = CInt(BasConst.PD_CARD_CONTROL(W_LoopX).sBORDERWIDTH)
                            .SelectionColor = Color.Transparent
                            .Location = New Point(CInt(BasConst.PD_CARD_CONTROL(W_LoopX).sCTLLEFT / BasConst.PD_PIXELSMM_X), CInt(BasConst.PD_CARD_CONTROL(W_LoopX).sCTLTOP / BasConst.PD_PIXELSMM_Y))
                            ' The Tag holds the slot index; S_RET_PICPRINT reads it back to find
                            ' this control's settings, so it must stay numeric.
                            .Tag = W_LoopX
                            BasConst.PD_CARD_CONTROL(W_LoopX).sCONTROLNAME = .Name
                        End With

                        ' Setting Parent puts the shape into S_CONT.Shapes, the collection that
                        ' S_POINTGET and S_RET_PICPRINT walk.
                        W_RECTSHAPE.Parent = S_CONT
                        BasConst.PD_CONTROLCOUNT += 1
                    ' Type 100 rows match no case, so they only fill slot 999 and get no shape.
                    ' Any other type of 100 or more fills the running slot without advancing
                    ' PD_CONTROLCOUNT, so the next row reuses that slot.
                    Case 110
                        W_RECTSHAPE = New RectangleShape

                        With W_RECTSHAPE
                            .Name = "CTL" & CStr(999)
                            .Height = CInt(BasConst.PD_CARD_CONTROL(999).sCTLHEIGHT / BasConst.PD_PIXELSMM_Y)
                            .Width = CInt(BasConst.PD_CARD_CONTROL(999).sCTLWIDTH / BasConst.PD_PIXELSMM_X)
                            '
                            '上欄の外枠
                            .BackColor = BasConst.PD_CARD_CONTROL(999).sBACKCOLOR
                            .BackStyle = BackStyle.Opaque
                            '
                            .BorderStyle = DashStyle.Solid
                            .BorderColor = BasConst.PD_CARD_CONTROL(999).sBORDERCOLOR
                            .BorderWidth = CInt(BasConst.PD_CARD_CONTROL(999).sBORDERWIDTH)
                            .SelectionColor = Color.Transparent
                            .Location = New Point(CInt(BasConst.PD_CARD_CONTROL(999).sCTLLEFT / BasConst.PD_PIXELSMM_X), CInt(BasConst.PD_CARD_CONTROL(W_LoopX).sCTLTOP / BasConst.PD_PIXELSMM_Y))
                            .Tag = 999
                            BasConst.PD_CARD_CONTROL(999).sCONTROLNAME = .Name
                        End With

                        W_RECTSHAPE.Parent = S_CONT
                        ' The count advances although this row wrote to slot 999, so the running
                        ' slot current when the row arrived is passed over and the grid columns
                        ' start one later.
                        BasConst.PD_CONTROLCOUNT += 1
                        'DataGridView1ラインデータへ
                        BasConst.PD_CARD_CONTROL(999).sFORECOLOR = Color.Black
                        '
                        '項目リスト作成
                        CS_DGR = New CS_DATAGRIDVIEW
                        CS_DGR.Name = "CTL" & CStr(999)
                        CS_DGR.Font = BasConst.PD_CARD_CONTROL(999).sGRIDFONT
                        CS_DGR.EditMode = DataGridViewEditMode.EditOnEnter
                        CS_DGR.Location = New Point(CInt(BasConst.PD_CARD_CONTROL(999).sCTLLEFT / BasConst.PD_PIXELSMM_X) + 1, CInt(BasConst.PD_CARD_CONTROL(W_LoopX).sCTLTOP / BasConst.PD_PIXELSMM_Y) + 1)
                        CS_DGR.BorderStyle = BorderStyle.None
                        With CS_DGR
                            '
                            .Enabled = False
                            .ScrollBars = ScrollBars.Both
                            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                            .AllowUserToAddRows = False
                            .AllowUserToDeleteRows = False
                            '
                            .AlternatingRowsDefaultCellStyle.BackColor = Color.LightGray
                            '
                            CS_DGR.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
                            '
                            W_DATATABLE = BasConst.PD_DATATABLE_MASKDBL
                            '
                            For i As Integer = 0 To W_DATATABLE.Rows.Count - 1
                                'マスク項目
                                W_FCTLLINE = CInt(W_DATATABLE.Rows(i)("F_No").ToString)
                                ' e.g. F_No 7 gives "F007"; the same string becomes the column
                                ' Name and its DataPropertyName.
                                gpPOINTF = "F" & W_FCTLLINE.ToString("000")
                                gpPOINTNAME = W_DATATABLE.Rows(i)("F_Name").ToString
                                W_FCTLLINEHEIGHT = CInt(W_DATATABLE.Rows(i)("F_Leng").ToString)
                                '
                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sUSE = True
                                ' Each mask field takes the next running slot, numbered after the
                                ' regular controls.
                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sDATANO = CInt(W_DATATABLE.Rows(i)("F_No").ToString)
                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sMAXDIGIT = CInt(W_DATATABLE.Rows(i)("F_Leng").ToString)
                                '指定項目
                                W_FCTLSETTING = W_DATATABLE.Rows(i)("F_Setting").ToString

                                ' VB string comparison treats Nothing and "" as equal, so an empty
                                ' F_Setting also takes the F_Type branch.
                                If vbNullString <> W_FCTLSETTING Then
                                    ' PadRight(2) lets a one-character setting reach Substring(0,
                                    ' 2) without an exception. Only the first two characters
                                    ' choose the kind, and a setting that matches none of them is
                                    ' searched for 印刷ＰＦ anywhere in its text.
                                    Select Case W_FCTLSETTING.PadRight(2).Substring(0, 2)
                                        Case "選択"
                                            BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTYPE = 122
                                            W_CTLTYPE = 2

                                        Case "参照"
                                            BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTYPE = 126
                                            W_CTLTYPE = 6

                                        Case "外参"
                                            BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTYPE = 127
                                            W_CTLTYPE = 7

                                        Case "荷参"
                                            BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTYPE = 128
                                            W_CTLTYPE = 8

                                        Case Else
                                            If W_FCTLSETTING.IndexOf("印刷ＰＦ") > -1 Then
                                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTYPE = 123
                                                W_CTLTYPE = 3
                                            Else
                                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTYPE = 121
                                                W_CTLTYPE = 1
                                            End If

                                    End Select
                                Else
                                    ' Without a setting, F_Type decides the kind, and both
                                    ' spellings of the memo-image type map to 125.
                                    Select Case W_DATATABLE.Rows(i)("F_Type").ToString
                                        Case "メモ画像", "ﾒﾓ画像"
                                            BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTYPE = 125
                                            W_CTLTYPE = 5
                                        Case "チェック"
                                            BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTYPE = 124
                                            W_CTLTYPE = 4

                                        Case Else
                                            BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTYPE = 121
                                            W_CTLTYPE = 1
                                    End Select
                                End If

                                '
                                '参照項目
                                Select Case W_CTLTYPE
                                    ' W_CTLTYPE always equals sTYPE minus 120 and only picks the
                                    ' column class: 2 and 3 get combo columns, 4 gets a checkbox,
                                    ' and the rest get text.
                                    Case 2, 3
                                        CS_DGRCOLUMNCOMBO = New DataGridViewComboBoxColumn

                                        With CS_DGRCOLUMNCOMBO
                                            .FlatStyle = FlatStyle.Flat
                                            ' DisplayStyle.Nothing draws combo cells as plain text
                                            ' without the drop-down button.
                                            .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                                        End With

                                        .Columns.Add(CS_DGRCOLUMNCOMBO)
                                    Case 4
                                        CS_DGRCOLUMNCHECK = New DataGridViewCheckBoxColumn

                                        With CS_DGRCOLUMNCHECK
                                            .FlatStyle = FlatStyle.Flat
                                        End With

                                        .Columns.Add(CS_DGRCOLUMNCHECK)
                                    Case Else
                                        CS_DGRCOLUMNTEXT = New DataGridViewTextBoxColumn
                                        .Columns.Add(CS_DGRCOLUMNTEXT)
                                End Select

                                ' Columns(i) is the column just added, because the grid starts
                                ' with no columns and each mask row adds exactly one; adding
                                ' columns anywhere else would shift this index.
                                With .Columns(i)
                                    .Name = gpPOINTF
                                    .HeaderText = gpPOINTNAME
                                    .DataPropertyName = gpPOINTF
                                    ' The width is the pixel width PF_FORM_STRINGSIZE reports for
                                    ' F_Leng in the grid font; W_Work adds one more pixel per
                                    ' column on top of it.
                                    .Width = PF_FORM_STRINGSIZE(Me, CS_DGR.Font, W_FCTLLINEHEIGHT, Nothing).Width
                                    W_Work += .Width + 1

                                    Select Case W_DATATABLE.Rows(i)("F_Type").ToString
                                        Case "数値"
                                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                        Case "日付"
                                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                        Case Else
                                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    End Select

                                    .ReadOnly = True
                                    .SortMode = DataGridViewColumnSortMode.NotSortable
                                    '
                                    .Tag = BasConst.PD_CONTROLCOUNT
                                    '
                                    BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sTEXT = .HeaderText
                                    ' The slot mirrors the column's header text, name and width,
                                    ' and the Tag above links the column back to that slot.
                                    BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sCONTROLNAME = .Name
                                    BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sCTLWIDTH = .Width
                                End With

                                '通常書式フォント調整
                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sFONT = .Font

                                'グリッド書式フォント調整
                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sGRIDFONT = .Font

                                '参照書式フォント調整
                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sREFERENCEFONT = .Font

                                'DataGridView1ラインデータへ
                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sFORECOLOR = .ForeColor
                                ' Mask slots take their fonts and colors from the grid, not from
                                ' SMCARDFORM.
                                BasConst.PD_CARD_CONTROL(BasConst.PD_CONTROLCOUNT).sBACKCOLOR = .BackColor
                                '
                                BasConst.PD_CONTROLCOUNT += 1

                            Next

                            ' sLinesCount empty rows are added. It must be at least 1, because the
                            ' header height below is copied from Rows(0).
                            For i As Integer = 0 To BasConst.PD_SYSTEM_SETTING.sLinesCount - 1
                                .Rows.Add()
                                W_WorkH += .Rows(i).Height + 1
                            Next


                            ' Headers are made as tall as a data row, whose height already follows
                            ' AutoSizeRowsMode with the grid font.
                            .ColumnHeadersHeight = .Rows(0).Height
                            ' e.g. columns of 50 and 80 give W_Work 132; with a 40-pixel row
                            ' header and a 17-pixel scroll bar the grid is 189 wide. The height is
                            ' built the same way from the row heights, the header height and the
                            ' horizontal scroll bar.
                            W_Work += .RowHeadersWidth + SystemInformation.VerticalScrollBarWidth

                            W_WorkH += .ColumnHeadersHeight + SystemInformation.HorizontalScrollBarHeight
                            .Size = New Size(W_Work, W_WorkH)
                            ' The frame is resized to one pixel more than the grid each way,
                            ' replacing the size read from the table; the grid itself sits one
                            ' pixel right of and below the frame's location.
                            W_RECTSHAPE.Size = New Size(.Width + 1, .Height + 1)

                        End With

                        '枠線の作成
                        S_BMPLINE = New Bitmap(W_RECTSHAPE.Width, W_RECTSHAPE.Height)
                        ' S_BMPLINE has the frame's size, so S_RET_PICPRINT's DrawImage into the
                        ' frame rectangle places it without scaling.
                        CS_DGR.DrawToBitmap(S_BMPLINE, New Rectangle(0, 0, W_RECTSHAPE.Width, W_RECTSHAPE.Height))
                        ' Only the bitmap outlives the grid; a later type-110 row would replace
                        ' S_BMPLINE.
                        CS_DGR.Dispose()

                End Select

            End With

        Next

        ' PD_CONTROLCOUNT keeps the running count of filled slots kept above (0 for an empty
        ' table).

        PS_DataTable.Dispose()

        ' Painting comes last because S_RET_PICPRINT looks up each shape's slot through its Tag
        ' and needs S_BMPLINE for slot 999.
        S_RET_PICPRINT()
    End Sub

    ''' <summary>
    ''' Replaces the SWLocated work table with one row per rectangle currently drawn in
    ''' PD_TARGETCOLOR, recording its index, bounds and name.
    ''' </summary>
    Private Sub S_POINTGET()

        Dim W_CNT As Integer = 0
        Dim I As Integer = 0
        Dim W_NAMELIST As String = vbNullString
        '
        Dim W_TABLE As DataTable
        Dim W_DRBOLT As DataRow
        Dim W_CMD_CB As OleDbCommandBuilder
        Dim W_ADOBOLT As OleDbDataAdapter
        '
        '削除條件SQL設定
        'ロケート表テーブル

        If PF_TABLEEXISTS("SWLocated", 1, Nothing, False) = True Then
            ' The table is dropped and created again, so rows from earlier calls never remain.
            BasConst.PD_SQLWORK = "DROP TABLE SWLocated"
            PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 1, False)
        End If

        '
        BasConst.PD_SQLWORK = "CREATE TABLE SWLocated (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,WIndex LONG, WTop LONG, WHeight LONG, WLeft LONG, WWidth LONG,WName Nvarchar(30) NULL)"
        ' AutoNo is an identity key, so inserted rows leave it for the database to number.
        PF_EXECUTENONQUERY(BasConst.PD_SQLWORK, 1, False)
        '
        W_ADOBOLT = New OleDbDataAdapter("Select * From SWLocated", BasConst.PD_connection_WORK)
        ' Filling from the newly created table gives an empty DataTable that carries its schema,
        ' so NewRow has the right columns.
        W_TABLE = New DataTable

        'テーブル作成
        W_ADOBOLT.Fill(W_TABLE)
        '
        For I = 0 To S_CONT.Shapes.Count - 1
            If TypeOf S_CONT.Shapes.Item(I) Is RectangleShape Then
                With CType(S_CONT.Shapes.Item(I), RectangleShape)
                    ' Only rectangles whose border is exactly PD_TARGETCOLOR are saved.
                    If .BorderColor = BasConst.PD_TARGETCOLOR Then
                        W_NAMELIST = W_NAMELIST & "," & .Name.ToString
                        W_CNT += 1

                        W_DRBOLT = W_TABLE.NewRow
                        ' WIndex is the position in S_CONT.Shapes counting every shape, not just
                        ' the saved ones.
                        W_DRBOLT("Windex") = I      'C2v1.1.1.9 2018/12/19 追加
                        ' The bounds are the shape's pixel values, not the stored units from
                        ' SMCARDFORM.
                        W_DRBOLT("WTop") = .Top
                        W_DRBOLT("WHeight") = .Height
                        W_DRBOLT("WLeft") = .Left
                        W_DRBOLT("WWidth") = .Width
                        W_DRBOLT("WName") = .Name.ToString
                        W_TABLE.Rows.Add(W_DRBOLT)
                    End If
                End With
            End If
        Next

        ' CommandBuilder に SELECT コマンド設定するだけで設定される
        W_CMD_CB = New OleDbCommandBuilder(W_ADOBOLT)
        ' The command builder derives an INSERT from the adapter's SELECT, and Update sends every
        ' added row.
        W_ADOBOLT.Update(W_TABLE)

        W_CMD_CB.Dispose()
        W_TABLE.Dispose()
        W_ADOBOLT.Dispose()
        '
    End Sub

    ''' <summary>
    ''' Paints S_PICTBMP from the shapes on S_CONT and the slot each Tag points to, then shows the
    ''' result in S_PICT.
    ''' </summary>
    Private Sub S_RET_PICPRINT()
        'プリントイメージを作る
        Dim W_I As Integer = 0
        Dim W_CTG As Graphics = Graphics.FromImage(S_PICTBMP)
        ' Clearing to transparent removes any earlier picture before the shapes are painted again.
        W_CTG.Clear(Color.Transparent)
        Dim W_FTOP As Integer = 0
        Dim W_FSTR As StringFormat = New StringFormat
        Dim W_fSOLDBRUSH As Brush
        '
        Dim W_RECTSHAPE As RectangleShape = Nothing
        Dim W_REALF As RectangleF = New RectangleF
        Dim W_REALT As Integer = 0
        '
        For W_I = S_CONT.Shapes.Count - 1 To 0 Step -1
            '
            If TypeOf S_CONT.Shapes(W_I) Is RectangleShape Then

                ' Shapes are visited from the last index down to 0, so the shape at index 0 is
                ' painted last and ends up on top.
                W_RECTSHAPE = CType(S_CONT.Shapes(W_I), RectangleShape)

                With W_RECTSHAPE
                    '
                    If .Tag Is Nothing Then Continue For
                    ' Shapes without a numeric Tag have no slot and are skipped.
                    If Not IsNumeric(.Tag.ToString) Then Continue For
                    '
                    W_REALT = CInt(.Tag)
                    '
                    W_FTOP = BasConst.PD_CARD_CONTROL(W_REALT).sFONT.Height
                    ' The drawing rectangle uses the shape's pixel bounds, which
                    ' F_FORMORIGINAL_EDIT derived from the stored sizes.
                    W_REALF = New RectangleF(CSng(.Left), CSng(.Top), CSng(.Width), CSng(.Height))
                End With

                ' The flags are reset for each shape because the single-line branch adds
                ' FitBlackBox, which must not carry over to a multi-line shape painted next.
                With W_FSTR
                    .Alignment = StringAlignment.Near
                    .LineAlignment = StringAlignment.Near
                    .FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                End With

                With BasConst.PD_CARD_CONTROL(W_REALT)

                    ' Slots of type 0 get no background; any other slot is filled with sBACKCOLOR,
                    ' even when its on-screen shape is transparent.
                    If Not .sTYPE = 0 Then
                        Using W_BGBRUSH As New SolidBrush(.sBACKCOLOR)
                            W_CTG.FillRectangle(W_BGBRUSH, W_REALF)
                        End Using
                    End If

                    ' Slot 999 shows the rendered grid instead of text, and nothing is drawn if no
                    ' type-110 row created S_BMPLINE.
                    If W_REALT = 999 Then

                        If Not S_BMPLINE Is Nothing Then
                            W_CTG.DrawImage(S_BMPLINE, W_REALF)
                        End If
                    Else

                        W_fSOLDBRUSH = New SolidBrush(.sFORECOLOR)

                        If .sMULTILINELINE > 1 Then
                            ' Text starts at the bottom of the first line band minus one font
                            ' height; e.g. height 60, 3 lines and font height 15 give 60/3 − 15 =
                            ' 5, so y is the top plus 5.
                            W_CTG.DrawString(.sTEXT, .sFONT, W_fSOLDBRUSH, W_REALF.X, W_REALF.Y + CInt(Math.Ceiling(W_REALF.Height / .sMULTILINELINE - W_FTOP)), W_FSTR)
                        Else

                            W_FSTR.FormatFlags = StringFormatFlags.FitBlackBox Or StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                            ' Single-line text is centred vertically; e.g. height 30 and font
                            ' height 14 give ceiling(8) = 8 pixels below the top.
                            W_CTG.DrawString(.sTEXT, .sFONT, W_fSOLDBRUSH, W_REALF.X, W_REALF.Y + CInt(Math.Ceiling((W_REALF.Height - W_FTOP) * 0.5)), W_FSTR)
                        End If
                        W_fSOLDBRUSH.Dispose()

                    End If

                End With

            End If

        Next

        With S_PICT
            ' The finished bitmap is shown through S_PICT.
            .Image = S_PICTBMP
        End With
        '
        W_CTG.Dispose()

    End Sub

End Class
