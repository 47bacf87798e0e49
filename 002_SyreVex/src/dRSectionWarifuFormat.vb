' Lays out an editing window with two ruler strips, a menu bar, a context menu and a scrolling
' image panel, and keeps the layout of placed items in a DataTable whose rows each hold a
' PictureBox and its stored bounds. Undo and redo copy whole snapshots of that table in and out of
' an array indexed by a counter. They then push each row's visibility and bounds back onto its
' control and redraw through S_PICTURE_STRING. S_TABLEPREPARE must run on the loaded table before
' the rows are edited, because it adds columns such as CtlDelete that undo and redo read.
' F_GET_TOOLTIP turns a row's tag and data number into descriptive text, reading shared tables in
' BasConst and, for external links, querying the data connection.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dRSectionWarifuFormat
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' disposing is False when called from a finalizer, so managed components are released
            ' only on an explicit Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォームデザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dRSectionWarifuFormat))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picGuideY = New System.Windows.Forms.PictureBox()
        Me.picGuideX = New System.Windows.Forms.PictureBox()
        Me.popMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.fncMenu = New System.Windows.Forms.MenuStrip()
        Me.picBox = New SyreVex.CS_IMGPANEL()
        Me.picCps = New System.Windows.Forms.PictureBox()
        CType(Me.picGuideY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGuideX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picBox.SuspendLayout()
        CType(Me.picCps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picGuideY
        '
        Me.picGuideY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picGuideY.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.picGuideY.Location = New System.Drawing.Point(0, 18)
        Me.picGuideY.Name = "picGuideY"
        Me.picGuideY.Size = New System.Drawing.Size(18, 520)
        Me.picGuideY.TabIndex = 18
        Me.picGuideY.TabStop = False
        '
        'picGuideX
        '
        Me.picGuideX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picGuideX.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.picGuideX.Location = New System.Drawing.Point(18, 0)
        Me.picGuideX.Name = "picGuideX"
        Me.picGuideX.Size = New System.Drawing.Size(757, 18)
        Me.picGuideX.TabIndex = 17
        Me.picGuideX.TabStop = False
        '
        'popMenu
        '
        Me.popMenu.Name = "PopupMenu"
        Me.popMenu.Size = New System.Drawing.Size(61, 4)
        '
        'fncMenu
        '
        Me.fncMenu.Location = New System.Drawing.Point(0, 0)
        Me.fncMenu.Name = "fncMenu"
        Me.fncMenu.Padding = New System.Windows.Forms.Padding(7, 3, 0, 3)
        Me.fncMenu.Size = New System.Drawing.Size(775, 24)
        Me.fncMenu.TabIndex = 35
        '
        'picBox
        '
        Me.picBox.AutoScroll = True
        Me.picBox.AutoScrollControlIntoView = False
        Me.picBox.Controls.Add(Me.picCps)
        Me.picBox.Location = New System.Drawing.Point(18, 18)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(650, 500)
        Me.picBox.TabIndex = 36
        '
        'picCps
        '
        Me.picCps.Location = New System.Drawing.Point(0, 0)
        Me.picCps.Name = "picCps"
        Me.picCps.Size = New System.Drawing.Size(198, 180)
        Me.picCps.TabIndex = 0
        Me.picCps.TabStop = False
        '
        'dRSectionWarifuFormat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(775, 540)
        Me.Controls.Add(Me.picBox)
        Me.Controls.Add(Me.picGuideY)
        Me.Controls.Add(Me.picGuideX)
        Me.Controls.Add(Me.fncMenu)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "dRSectionWarifuFormat"
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        CType(Me.picGuideY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGuideX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picBox.ResumeLayout(False)
        CType(Me.picCps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ToolTip1 As ToolTip
    Friend WithEvents picGuideY As PictureBox
    Friend WithEvents picGuideX As PictureBox
    Friend WithEvents popMenu As ContextMenuStrip
    Friend WithEvents fncMenu As MenuStrip
    ''' <summary>
    ''' picBox scrolls and hosts picCps; with AutoScrollControlIntoView off, the panel does not jump
    ''' to a child control when that control takes focus.
    ''' </summary>
    Friend WithEvents picBox As CS_IMGPANEL
    Friend WithEvents picCps As PictureBox

    Private S_EDITCHECK As Boolean = False  '<< 後続プロセス(計算、保存）の起動確認
    Private S_TBLLAYOUT As New DataTable

    Public Property CS_TESTPAGE As Integer = 0 '検閲印刷用
    Public Property CS_DOTCOUNT As Boolean = False '検閲印刷用
    Public Property CS_PRINTGO As Boolean = False

    Private S_KEYDOWNCOUNT As Long = 0

    Private S_PAPERSIZE_HEIGHT As Single = 0    '用紙の高さ[mm]
    Private S_PAPERSIZE_WIDTH As Single = 0
    Private S_PAPERMARGIN_TOP As Single = 0     '上余白[mm]
    Private S_PAPERMARGIN_TOP_P As Integer = 0  '上余白[mm]
    Private S_PAPERMARGIN_LEFT As Single = 0    '左余白[mm]
    Private S_PAPERMARGIN_LEFT_P As Integer = 0 '左余白[mm]

    Private musDrgX As Integer
    Private musDrgY As Integer

    Private S_PICIMGSIZE As Size
    Private S_PICIMGPOINT As Point
    Private S_MARKMOVE As Boolean = False
    Private S_MOUSEDOWN As String = ""

    Private Const C_MARKWIDTH As Integer = 4
    Private Const C_MARKHEIGHT As Integer = 4
    Private Const C_MARKHALFWIDTH As Integer = 2
    Private Const C_MARKHALFHEIGHT As Integer = 2

    Private Const C_OBJ_NONSELECT As DashStyle = Drawing2D.DashStyle.Dot     'デフォルトの表示は点線
    Private Const C_OBJ_RETSELECT As DashStyle = Drawing2D.DashStyle.Solid   '選択中は実線
    Private Const C_LINE_LOCK As Single = 3.0F                              'マーカーON時の枠線の太さ
    Private Const C_LINE_UNLOCK As Single = 1.0F

    Private Const GAP_LEFT As Integer = 0
    Private Const GAP_RIGHT As Integer = -4
    Private Const GAP_TOP As Integer = 0
    Private Const GAP_Bottom As Integer = -4
    Private Const GAP_Line As Integer = -2

    Private Const GRP_LineWidth As Integer = 2


    Private S_MAINPICTUREBOX As PictureBox
    Private S_ORIGINALPOINT As Point
    Private S_ORIGINALSIZE As Size
    Private S_ORIGINALNAME As String = ""
    Private S_MAINPANELSTART As Point
    Private S_MAINPANELEND As Point
    Private S_CMPIXELS_X As Single = 0
    Private S_CMPIXELS_Y As Single = 0
    Private S_ADP As OleDbDataAdapter
    Private S_CMD As OleDbCommandBuilder
    Private S_TBL As DataTable
    Private S_ROW As DataRow
    Private S_MOV As Single = 0
    Private S_NAM As String = Nothing
    Private S_BMP As Bitmap = Nothing
    Private S_PRINTERDPIX As Integer = 0
    Private S_PRINTERDPIY As Integer = 0
    Private S_RATE As Single = 1
    ''' <summary>
    ''' Undo and redo replace this table with a copy, so a reference to the old table object taken
    ''' earlier no longer sees the live layout after either call.
    ''' </summary>
    Private S_DATATABLE_FORMAT As New DataTable
    ''' <summary>
    ''' Nothing until the first recording; slots above S_INT_ACTION - 1 hold states that redo can
    ''' return to.
    ''' </summary>
    Private S_DATATABLE_UNDO() As DataTable
    ''' <summary>
    ''' Number of snapshots before the current position; 0 means nothing can be undone.
    ''' </summary>
    Private S_INT_ACTION As Integer = 0
    Private S_SNGMOVEX As Single = 0    '基本ボタンオブジェクト間の横スペース
    Private S_SNGMOVEY As Single = 0    '　　　　　　　　　　　　　　縦方向

    ''' <summary>
    ''' Records a snapshot before an edit. S_INT_ACTION counts the stored snapshots. It grows by one
    ''' and the array is resized to it. After an undo it is smaller than the length, so the resize
    ''' drops every later snapshot. Example: with 3 snapshots and one undo, the count is 2, and the
    ''' array is cut to 3 with slot 2 replaced.
    ''' </summary>
    Private Sub S_REC_UNDOREDO()

        ' The first recording starts the array at one slot.
        If S_DATATABLE_UNDO Is Nothing Then
            S_INT_ACTION = 1
        Else
            ' A count of 0 means every snapshot has been undone, so recording restarts at slot 0
            ' and the redo states are lost.
            If S_INT_ACTION = 0 Then
                S_INT_ACTION = 1
            Else
                If S_INT_ACTION <= S_DATATABLE_UNDO.Length Then S_INT_ACTION += 1
            End If
        End If
        ' Array.Resize keeps the elements up to the new length, so shrinking the array discards
        ' the redo tail.
        Array.Resize(S_DATATABLE_UNDO, S_INT_ACTION)
        ' Copy stores a separate table, so later edits to the live table do not change the
        ' snapshot.
        S_DATATABLE_UNDO(S_INT_ACTION - 1) = S_DATATABLE_FORMAT.Copy

    End Sub

    ''' <summary>
    ''' Steps back one snapshot and reapplies it to the controls. With three recorded edits the
    ''' count is 3 and the length is 3: the current state goes into slot 3, the count becomes 2 and
    ''' slot 2 is loaded. A second undo loads slot 1 without saving anything.
    ''' </summary>
    Private Sub S_RET_UNDO()
        Dim PICBOX As PictureBox
        Dim RCTZAHYO As Rectangle

        ' This also covers a Nothing array, since the count stays 0 until the first recording.
        If 1 > S_INT_ACTION Then Exit Sub

        ' The state before the first undo is stored too, so a redo can bring it back.
        If S_INT_ACTION = S_DATATABLE_UNDO.Length Then
            Array.Resize(S_DATATABLE_UNDO, S_INT_ACTION + 1)
            S_DATATABLE_UNDO(S_INT_ACTION) = S_DATATABLE_FORMAT.Copy
        End If
        S_INT_ACTION -= 1
        ' A copy is loaded rather than the slot itself, so edits made after the undo leave the
        ' stored snapshot intact for a later redo.
        S_DATATABLE_FORMAT = S_DATATABLE_UNDO(S_INT_ACTION).Copy
        For Each RECROW As DataRow In S_DATATABLE_FORMAT.Rows
            ' The control is read from the row, so this column must already hold a PictureBox. The
            ' column has no default value.
            PICBOX = CType(RECROW.Item(BasConst.PD_IMAGEDATAwCtlObj), PictureBox)
            ' Only controls that the restored state marks as not deleted, but that are currently
            ' hidden, are shown again, and each gets a new marker.
            If CType(RECROW.Item("CtlDelete"), Boolean) = False Then
                If PICBOX.Visible = False Then
                    PICBOX.Visible = True
                    CSMarkerPictureBox_AddNew(RECROW)
                    ' Removing each handler before adding it keeps one subscription per event, so
                    ' a control restored more than once does not fire its handlers twice.
                    RemoveHandler PICBOX.MouseDown, New MouseEventHandler(AddressOf CSFormatPictureBox_MouseDown)
                    AddHandler PICBOX.MouseDown, New MouseEventHandler(AddressOf CSFormatPictureBox_MouseDown)
                    RemoveHandler PICBOX.MouseUp, New MouseEventHandler(AddressOf CSFormatPictureBox_MouseUp)
                    AddHandler PICBOX.MouseUp, New MouseEventHandler(AddressOf CSFormatPictureBox_MouseUp)

                    RemoveHandler PICBOX.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf PS_PreviewKeyDown)
                    AddHandler PICBOX.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf PS_PreviewKeyDown)
                    RemoveHandler PICBOX.KeyUp, New KeyEventHandler(AddressOf PS_KeyUp)
                    AddHandler PICBOX.KeyUp, New KeyEventHandler(AddressOf PS_KeyUp)
                End If
            End If
            ' Bounds are rebuilt from the stored Left, Top, Width and Height. Only controls whose
            ' bounds differ are moved, and their markers follow.
            RCTZAHYO = New Rectangle(CInt(RECROW.Item(BasConst.PD_IMAGEDATAwCtlLeft)), CInt(RECROW.Item(BasConst.PD_IMAGEDATAwCtlTop)), CInt(RECROW.Item(BasConst.PD_IMAGEDATAwCtlWidth)), CInt(RECROW.Item(BasConst.PD_IMAGEDATAwCtlHeight)))
            If RCTZAHYO <> PICBOX.Bounds Then
                PICBOX.Bounds = RCTZAHYO
                CSMarkerPictureBox_Move(RECROW)
            End If
        Next RECROW
        ' Redrawing happens once, after every row has been applied.
        S_PICTURE_STRING()

    End Sub
    ''' <summary>
    ''' Redo is allowed only while a snapshot exists above the count, meaning an undo has not yet
    ''' been overwritten by a new recording.
    ''' </summary>
    Private Sub S_RET_REDO()
        ' Trace: after one undo from a count of 3, the length is 4 and the count is 2. Redo passes
        ' 2 < 3, the count becomes 3, and slot 3 is loaded, which holds the state saved before the
        ' undo. The next redo stops because 3 >= 3.
        Dim PICBOX As PictureBox
        Dim RCTZAHYO As Rectangle
        If S_DATATABLE_UNDO Is Nothing Then Exit Sub
        If S_INT_ACTION >= S_DATATABLE_UNDO.Length - 1 Then Exit Sub

        S_INT_ACTION += 1
        S_DATATABLE_FORMAT = S_DATATABLE_UNDO(S_INT_ACTION).Copy
        For Each RECROW As DataRow In S_DATATABLE_FORMAT.Rows
            PICBOX = CType(RECROW.Item(BasConst.PD_IMAGEDATAwCtlObj), PictureBox)
            ' This mirrors undo: controls that the restored state marks as deleted and that are
            ' still visible are hidden. The marker and handler calls match the undo path.
            If CType(RECROW.Item("CtlDelete"), Boolean) = True Then
                If PICBOX.Visible = True Then
                    PICBOX.Visible = False
                    CSMarkerPictureBox_AddNew(RECROW)
                    RemoveHandler PICBOX.MouseDown, New MouseEventHandler(AddressOf CSFormatPictureBox_MouseDown)
                    AddHandler PICBOX.MouseDown, New MouseEventHandler(AddressOf CSFormatPictureBox_MouseDown)
                    RemoveHandler PICBOX.MouseUp, New MouseEventHandler(AddressOf CSFormatPictureBox_MouseUp)
                    AddHandler PICBOX.MouseUp, New MouseEventHandler(AddressOf CSFormatPictureBox_MouseUp)

                    RemoveHandler PICBOX.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf PS_PreviewKeyDown)
                    AddHandler PICBOX.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf PS_PreviewKeyDown)
                    RemoveHandler PICBOX.KeyUp, New KeyEventHandler(AddressOf PS_KeyUp)
                    AddHandler PICBOX.KeyUp, New KeyEventHandler(AddressOf PS_KeyUp)
                End If
            End If
            RCTZAHYO = New Rectangle(CInt(RECROW.Item(BasConst.PD_IMAGEDATAwCtlLeft)), CInt(RECROW.Item(BasConst.PD_IMAGEDATAwCtlTop)), CInt(RECROW.Item(BasConst.PD_IMAGEDATAwCtlWidth)), CInt(RECROW.Item(BasConst.PD_IMAGEDATAwCtlHeight)))
            If RCTZAHYO <> PICBOX.Bounds Then
                PICBOX.Bounds = RCTZAHYO
                CSMarkerPictureBox_Move(RECROW)
            End If
        Next RECROW
        S_PICTURE_STRING()

    End Sub

    ''' <summary>
    ''' Gives the loaded columns a default by type, then appends the editing columns. Columns.Add
    ''' throws DuplicateNameException for an existing name, so this runs once per table.
    ''' </summary>
    Private Sub S_TABLEPREPARE()

        Dim dataColumn As DataColumn
        Dim LNGI As Integer

        For LNGI = 0 To S_DATATABLE_FORMAT.Columns.Count - 1
            ' AutoNo keeps whatever default it already had.
            If S_DATATABLE_FORMAT.Columns(LNGI).ColumnName = "AutoNo" Then Continue For
            ' Matches on the full type name. Types not listed here, such as Double or DateTime,
            ' get no default, so new rows hold DBNull in those columns.
            Select Case S_DATATABLE_FORMAT.Columns(LNGI).DataType.ToString
                Case "System.String"
                    S_DATATABLE_FORMAT.Columns(LNGI).DefaultValue = ""
                Case "System.Int32", "System.Single", "System.Byte"
                    S_DATATABLE_FORMAT.Columns(LNGI).DefaultValue = 0
                Case "System.Boolean"
                    S_DATATABLE_FORMAT.Columns(LNGI).DefaultValue = False
            End Select
        Next LNGI

        With S_DATATABLE_FORMAT
            dataColumn = New DataColumn("CtlName", GetType(System.String)) With {.DefaultValue = ""}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("CtlTag", GetType(System.Int32)) With {.DefaultValue = 0}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("Font", GetType(Font)) With {.DefaultValue = BasConst.PD_FONT_PRINT}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("Digit", GetType(Int32)) With {.DefaultValue = 0}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("WorkDigit", GetType(Int32)) With {.DefaultValue = 0}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("FontColor", GetType(Color)) With {.DefaultValue = Color.Black}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("StringBegin", GetType(String)) With {.DefaultValue = ""}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("StringEnd", GetType(String)) With {.DefaultValue = ""}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("CtlDelete", GetType(Boolean)) With {.DefaultValue = False}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("CtlSelect", GetType(Boolean)) With {.DefaultValue = False}
            .Columns.Add(dataColumn)
            ' CtlObj has no default, so a new row holds DBNull here until a control is assigned.
            dataColumn = New DataColumn("CtlObj", GetType(PictureBox))
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("CtlTop", GetType(Int32)) With {.DefaultValue = 0}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("CtlLeft", GetType(Int32)) With {.DefaultValue = 0}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("CtlHeight", GetType(Int32)) With {.DefaultValue = 0}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("CtlWidth", GetType(Int32)) With {.DefaultValue = 0}
            .Columns.Add(dataColumn)
            dataColumn = New DataColumn("FieldDigit", GetType(Int32)) With {.DefaultValue = 0}
            .Columns.Add(dataColumn)
        End With

    End Sub
    ''' <summary>
    ''' Picks the category from the row's tag value and adds the item name found in the shared
    ''' tables. It returns Nothing when a lookup fails and no formula text follows.
    ''' </summary>
    Private Function F_GET_TOOLTIP(row As DataRow) As String
        Dim str1 As String = Nothing
        Dim strv As String = Nothing
        Dim numno As Integer = 0
        Dim numdouble As Integer
        Dim DTTABLZ As DataTable
        Dim ADPTERZ As OleDbDataAdapter

        ' DirectCast needs the value to be stored as an Integer; any other stored type throws
        ' InvalidCastException.
        numdouble = DirectCast(row.Item(BasConst.PD_IMAGEDATAwCtlTag), Integer)
        Select Case numdouble
            Case 0  'ラベル
                str1 = "ラベル"
            Case 1, 2, 3, 6
                numno = DirectCast(row.Item(BasConst.PD_IMAGEDATA_DATANO), Integer)
                Select Case numno
                    Case 0
                        str1 = "登録番号"
                    Case 501, 999
                        str1 = "作業連番"
                    Case Else
                        ' Row numno - 1 is accepted only if its F_No equals numno, so the mask
                        ' table is expected in F_No order from 1 (numno 5 reads row index 4). On a
                        ' mismatch str1 stays Nothing.
                        If numno > BasConst.PD_DATATABLE_MASKALL.Rows.Count Then
                            str1 = Nothing
                        ElseIf BasConst.PD_DATATABLE_MASKALL.Rows(numno - 1).Item("F_No").ToString = numno.ToString Then
                            str1 = BasConst.PD_DATATABLE_MASKALL.Rows(numno - 1).Item("F_Name").ToString
                        End If
                End Select
                Select Case numdouble
                    Case 1, 6
                        ' The prefix is added even when the lookup gave Nothing, because & treats
                        ' Nothing as an empty string.
                        str1 = "基本項目:" & str1
                    Case 2
                        str1 = "複行項目:" & str1 & "/ " & DirectCast(row.Item(BasConst.PD_IMAGEDATA_LINENO), Integer).ToString & "行目"
                    Case 3
                        str1 = "荷主項目:" & str1
                End Select
            Case 4
                str1 = "印刷メモリ:" & DirectCast(row.Item(BasConst.PD_IMAGEDATA_DATANO), Integer).ToString
            Case 5
                numno = DirectCast(row.Item(BasConst.PD_IMAGEDATA_DATANO), Integer)
                ' The constant's text comes from the message XML, with the item index taken from
                ' the data number.
                str1 = PF_GETXMLSELECTNODESINNERTEXT(BasConst.PD_SYSTEM_SETTING.sDspMessageXML, "DspMessage", "dSFieldAdd", "ListView", "Item" & PF_XMLSTRING_INDEX(numno.ToString), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                str1 = "定数:" & str1
            Case 7
                str1 = "図形"
            Case 11, 12
                str1 = "イメージ"
            Case 21 To 29
                ' The data number packs two values: integer division by 1000 gives the field, and
                ' Mod 1000 further down gives the item. For example, 12034 gives field 12 and item
                ' 34.
                numno = DirectCast(row.Item(BasConst.PD_IMAGEDATA_DATANO), Integer) \ 1000
                Select Case numno
                    Case 0
                        str1 = "登録番号"
                    Case 501
                        str1 = "作業連番"
                    Case Else
                        If numno > BasConst.PD_DATATABLE_MASKALL.Rows.Count Then
                            str1 = Nothing
                        ElseIf BasConst.PD_DATATABLE_MASKALL.Rows(numno - 1).Item("F_No").ToString = numno.ToString Then
                            str1 = BasConst.PD_DATATABLE_MASKALL.Rows(numno - 1).Item("F_Name").ToString
                            strv = BasConst.PD_DATATABLE_MASKALL.Rows(numno - 1).Item("F_Setting").ToString
                        End If
                End Select
                str1 = "外部リンク(設定項目:" & str1 & ") "

                ' Comparing a string with Nothing using = is also true for an empty string, so an
                ' empty setting stops here with only the prefix.
                If strv = Nothing Then Exit Select
                Dim stry() As String = strv.Split(CChar(","))
                ' The tag's last digit picks a 1-based entry in the comma list. Tag 23 with
                ' "a,b,c" selects "c"; with only two entries the Select is left.
                If numdouble Mod 10 > stry.Length Then Exit Select
                strv = stry(numdouble Mod 10 - 1)
                ' The three characters from index 2 are converted to an integer to match
                ' OutsideNo, so "007" matches 7.
                Dim rowB() As DataRow = BasConst.PD_DATATABLE_OUTSIDE.Select("OutsideNo='" & CInt(strv.Substring(2, 3)) & "'")
                If rowB.Length = 0 Then Exit Select
                Try
                    numno = DirectCast(row.Item(BasConst.PD_IMAGEDATA_DATANO), Integer) Mod 1000
                    str1 = str1 & rowB(0).Item("OutsideName").ToString & ":"
                    strv = rowB(0).Item("getMask").ToString
                    ' The getMask text with the item number appended is run as the query, and the
                    ' first row's F_Name completes the text.
                    strv = strv & numno.ToString
                    ADPTERZ = New OleDbDataAdapter(strv, BasConst.PD_connection_DATA)
                    DTTABLZ = New DataTable
                    ADPTERZ.Fill(DTTABLZ)
                    str1 = str1 & DTTABLZ.Rows(0).Item("F_Name").ToString
                    DTTABLZ.Dispose()
                    ADPTERZ.Dispose()
                Catch ex As Exception
                    If DTTABLZ IsNot Nothing Then DTTABLZ.Dispose()
                    If ADPTERZ IsNot Nothing Then ADPTERZ.Dispose()
                    ' Any failure discards the whole text, prefix included, and the result is
                    ' Nothing.
                    str1 = Nothing
                End Try
        End Select
        ' Nothing <> a string is true only when the string is not empty, so formula text is added
        ' only when present.
        If Nothing <> row.Item(BasConst.PD_IMAGEDATA_SIKI).ToString Then
            ' PadRight(7) makes Substring(7) safe on short values and keeps what follows the first
            ' seven characters: a 10-character value keeps its last 3, and a 5-character value
            ' yields an empty string.
            str1 = str1 & vbNewLine & "式設定：" & row.Item(BasConst.PD_IMAGEDATA_SIKI).ToString.PadRight(7).Substring(7)
        End If
        Return str1
    End Function
End Class
