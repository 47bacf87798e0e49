' Holds the designer-built layout form: an auto-scrolling image panel framed by two 18-pixel ruler
' strips and a menu bar, plus the state for editing print-image controls placed on it. Each placed
' control is tracked as a row of S_DATATABLE_FORMAT that carries the PictureBox itself with its
' bounds and its delete and select flags. StableRepare must run on a loaded table first, giving it
' column defaults and the editing columns that SretUndo and SretRedo later read. SrecUndoRedo
' pushes copies of that table into S_DATATABLE_UNDO. Undo and redo swap a copy back in, push each
' row's visibility and bounds onto its control, and resync the selection markers.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FSFormat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The child controls exist only after InitializeComponent returns, so any constructor code
    ''' that touches them must follow this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components owns ToolTip1 and popMenu, which InitializeComponent creates with
            ' Me.components, so disposing it releases both.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form is disposed even if disposing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FSFormat))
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
        'fSFormat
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
        Me.Name = "fSFormat"
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        CType(Me.picGuideY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGuideX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picBox.ResumeLayout(False)
        CType(Me.picCps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Left ruler strip, anchored top, bottom and left so it stretches with the form's height.
    ''' </summary>
    Friend WithEvents picGuideY As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Top ruler strip, anchored top, left and right so it stretches with the form's width.
    ''' </summary>
    Friend WithEvents picGuideX As System.Windows.Forms.PictureBox
    Friend WithEvents popMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents fncMenu As System.Windows.Forms.MenuStrip
    ''' <summary>
    ''' Auto-scrolling panel that hosts picCps at its origin, offset 18 pixels from each ruler
    ''' strip.
    ''' </summary>
    Friend WithEvents picBox As SyreVex.CS_IMGPANEL
    Friend WithEvents picCps As System.Windows.Forms.PictureBox

#Region "Global header"

    'Super routine and Global class
    Public CS_FormatTable As String = ""
    Public CS_FormNo As Integer = 0
    Public CS_FormName As String = ""
    Public Property CS_TESTPAGE As Integer = 0
    Public Property CS_DOTCOUNT As Boolean = False
    Public Property CS_PRINTGO As Boolean = False
    Public CS_UpdateCheck As Boolean = False

    Private S_EDITCHECK As Boolean = False
    Private S_SETTINGNO As Integer = 0
    Private S_LISTSETTING As Boolean = False

    'Form KeyDown Level
    Private S_KEYDOWNCOUNT As Long = 0

    'Printing
    Private S_PRINTDOC As Printing.PrintDocument
    Private S_PAPERSIZE_HEIGHT As Single = 0.0F
    Private S_PAPERSIZE_WIDTH As Single = 0.0F
    Private S_PAPERMARGIN_TOP As Single = 0.0F
    Private S_PAPERMARGIN_TOP_P As Integer = 0.0F
    Private S_PAPERMARGIN_LEFT As Single = 0.0F
    Private S_PAPERMARGIN_LEFT_P As Integer = 0.0F

    Private musDrgX As Integer
    Private musDrgY As Integer
    ''' <summary>
    ''' VB gives the upper bound, so this array holds 500 entries (0 to 499).
    ''' </summary>
    Private S_PRINTIMAGE(499) As BasConst.PC_PRINTIMAGE_CONTEXT
    Private S_PICIMGSIZE As System.Drawing.Size
    Private S_PICIMGPOINT As System.Drawing.Point
    Private S_MARKMOVE As Boolean = False
    Private S_MOUSEDOWN As String = ""

    'PrintImage　Control Add/Delete/Move/Resize
    '---selection mark---
    Private Const C_MARKWIDTH As Integer = 4
    Private Const C_MARKHEIGHT As Integer = 4
    Private Const C_MARKHALFWIDTH As Integer = 2
    ''' <summary>
    ''' Exactly half of C_MARKWIDTH and C_MARKHEIGHT (4 / 2 = 2).
    ''' </summary>
    Private Const C_MARKHALFHEIGHT As Integer = 2
    Private Const C_OBJ_NONSELECT As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Dot
    Private Const C_OBJ_RETSELECT As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
    Private Const C_LINE_LOCK As Single = 3.0!
    Private Const C_LINE_UNLOCK As Single = 1.0!

    Private Const GAP_LEFT As Integer = 0
    Private Const GAP_RIGHT As Integer = -4
    Private Const GAP_TOP As Integer = 0
    Private Const GAP_Bottom As Integer = -4
    Private Const GAP_Line As Integer = -2

    'Group Line
    Private Const GRP_LineWidth As Integer = 2

    'App height & Width defines
    '  convert point to mm
    Private Const CPtToMm As Single = 0.3528
    '  convert point to (DPI96-PX) Pixels
    Private Const CPtToPx As Single = 1.3333 'DPI96 Pixel
    ''' <summary>
    ''' Upper bound 14 gives 15 entries; the three arrays below each hold 5 (0 to 4).
    ''' </summary>
    Private S_LISTSECTION_HEIGHT(14) As Single '行区分の数だけ宣言
    Private S_LISTSECTION_GROUP(4) As Integer '行区分の数だけ宣言
    Private S_LISTSECTION_PAGE(4) As Boolean '行区分の数だけ宣言
    Private S_LISTSECTION_TOTAL(4) As Integer '行区分の数だけ宣言
    Private S_FORM_PCOUNT As Integer
    Private S_FORM_UPDATE As Boolean
    Private S_FORM_UPDATENAME As String
    Private S_FORM_RENBAN As String
    Private S_FORM_NEXTNO As Integer
    Private S_FORM_NEXTCHECK As Boolean
    Private S_FORM_CLASS As String
    Private S_FORM_REQUIRED As String
    Private S_FORM_LINKAGESETTING As Integer
    Private S_FORM_LINKAGEPRINT As Boolean
    Private S_MAINPICTUREBOX As System.Windows.Forms.PictureBox
    Private S_ORIGINALPOINT As System.Drawing.Point
    Private S_ORIGINALSIZE As System.Drawing.Size
    Private S_ORIGINALNAME As String = ""
    Private S_MAINPANELSTART As System.Drawing.Point
    Private S_MAINPANELEND As System.Drawing.Point
    Private S_CMPIXELS_X As Single = 0.0F
    Private S_CMPIXELS_Y As Single = 0.0F

    Private S_ADP As OleDb.OleDbDataAdapter 'アダプタオブジェクトの宣言
    Private S_CMD As OleDb.OleDbCommandBuilder
    Private S_TBL As DataTable

    Private S_ROW As DataRow
    Private S_ImpV As Integer = 0
    Private S_ImpH As Integer = 0
    Private S_ImpC As Integer = 0
    Private S_SizH As Single = 0.0#
    Private S_SizW As Single = 0.0#
    Private S_SpsV As Single = 0.0#
    Private S_SpsH As Single = 0.0#
    Private S_MOV As Single = 0.0#
    Private S_NAM As String = Nothing
    Private S_BMP As Bitmap = Nothing
    Private S_PRINTERDPIX As Integer = 0
    Private S_PRINTERDPIY As Integer = 0
    Private S_RATE As Single = 1.0F
    Private S_TEST As Boolean = False
    Private S_TBLLAYOUT As DataTable = New DataTable
    Private S_DATATABLE_FORMAT As DataTable = New DataTable
    ''' <summary>
    ''' Snapshot stack for undo and redo; S_INT_ACTION counts the snapshots at or below the current
    ''' state.
    ''' </summary>
    Private S_DATATABLE_UNDO() As DataTable
    Private S_INT_ACTION As Integer = 0
    Private S_SNGMOVEX As Single = 0.0F
    Private S_SNGMOVEY As Single = 0.0F
    Private S_KUSHIZASHI As Boolean = False
    Private SRctArea As Rectangle

#End Region

#Region "Form Function"

    ''' <summary>
    ''' Stores in SRctArea the screen rectangle of the editing area: right of the left ruler, below
    ''' the top ruler and menu, less the scroll bar sizes. With the designer's 775x540 client, a
    ''' 24-pixel menu and 17-pixel scroll bars, the origin is client (18, 42) and the size is
    ''' 740x481.
    ''' </summary>
    Private Sub SGetArea()
        Dim intX As Integer = 18
        ' The top ruler sits under the menu bar, so the menu height is added to the 18-pixel ruler
        ' offset.
        Dim intY As Integer = 18 + Me.fncMenu.Height
        SRctArea = New Rectangle(Me.PointToScreen(New Point(intX, intY)).X,
                                 Me.PointToScreen(New Point(intX, intY)).Y,
                                 Me.ClientSize.Width - intX - SystemInformation.VerticalScrollBarWidth,
                                 Me.ClientSize.Height - intY - SystemInformation.HorizontalScrollBarHeight)
    End Sub

    ''' <summary>
    ''' Records S_DATATABLE_FORMAT as the newest undo snapshot. On the first call the array is
    ''' Nothing, so it becomes one slot holding the current table at index 0 and S_INT_ACTION
    ''' becomes 1.
    ''' </summary>
    Private Sub SrecUndoRedo()
        If S_DATATABLE_UNDO Is Nothing Then
            S_INT_ACTION = 1
        Else
            ' S_INT_ACTION is 0 with an array present only after undoing down to the first
            ' snapshot; the resize then keeps one slot and the new snapshot replaces index 0.
            If S_INT_ACTION = 0 Then
                S_INT_ACTION = 1
            Else
                If S_INT_ACTION <= S_DATATABLE_UNDO.Length Then
                    S_INT_ACTION += 1
                End If
            End If
        End If
        ' After an undo S_INT_ACTION is below the array length, so this resize drops every later
        ' snapshot and redo history is lost once a new change is recorded. With 3 snapshots and
        ' S_INT_ACTION 3, a new record grows the array to 4 and stores at index 3; after one undo
        ' (S_INT_ACTION 2) it cuts the array back to 3 and stores at index 2.
        Array.Resize(S_DATATABLE_UNDO, S_INT_ACTION)
        ' Copy gives the snapshot its own rows, so later edits to S_DATATABLE_FORMAT leave it
        ' unchanged.
        S_DATATABLE_UNDO(S_INT_ACTION - 1) = S_DATATABLE_FORMAT.Copy()
    End Sub

    ''' <summary>
    ''' Steps back one snapshot. From 3 snapshots with S_INT_ACTION 3, the current table is saved at
    ''' index 3, S_INT_ACTION drops to 2 and index 2 is loaded; a later SretRedo returns to index 3.
    ''' </summary>
    Private Sub SretUndo()
        ' With S_INT_ACTION 0 nothing older remains, and a never-recorded form also stops here.
        If 1 > S_INT_ACTION Then Exit Sub
        Dim picObj As PictureBox
        Dim rctBounds As Rectangle
        ' The state before the first undo is stored too, so a redo can bring it back.
        If S_INT_ACTION = S_DATATABLE_UNDO.Length Then
            Array.Resize(S_DATATABLE_UNDO, S_INT_ACTION + 1)
            S_DATATABLE_UNDO(S_INT_ACTION) = S_DATATABLE_FORMAT.Copy()
        End If
        S_INT_ACTION -= 1
        S_DATATABLE_FORMAT = S_DATATABLE_UNDO(S_INT_ACTION).Copy()
        For Each dtRow As DataRow In S_DATATABLE_FORMAT.Rows
            picObj = DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlObj), PictureBox)
            ' Only rows not marked deleted whose control is hidden are revived: the control is
            ' shown, its marker is rebuilt and its handlers are reattached.
            If Not DirectCast(dtRow("CtlDelete"), Boolean) Then
                If Not picObj.Visible Then
                    picObj.Visible = True
                    CSMarkerPictureBox_AddNew(dtRow)
                    ' Each RemoveHandler before its AddHandler keeps a control from receiving the
                    ' same event twice, since removing a handler that is not attached does
                    ' nothing.
                    RemoveHandler picObj.MouseDown, AddressOf CSFormatPictureBox_MouseDown
                    AddHandler picObj.MouseDown, AddressOf CSFormatPictureBox_MouseDown
                    RemoveHandler picObj.MouseUp, AddressOf CSFormatPictureBox_MouseUp
                    AddHandler picObj.MouseUp, AddressOf CSFormatPictureBox_MouseUp
                    RemoveHandler picObj.PreviewKeyDown, AddressOf PspreviewKeydown
                    AddHandler picObj.PreviewKeyDown, AddressOf PspreviewKeydown
                    RemoveHandler picObj.KeyUp, AddressOf PsKeyup
                    AddHandler picObj.KeyUp, AddressOf PsKeyup
                End If
            End If
            ' Bounds come from the snapshot row, so the control is moved only when it differs from
            ' what the row records.
            rctBounds = New Rectangle(DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlLeft), Integer),
                                      DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlTop), Integer),
                                      DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlWidth), Integer),
                                      DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlHeight), Integer))
            If Not (rctBounds = picObj.Bounds) Then
                picObj.Bounds = rctBounds
                ' The marker is removed and rebuilt so it follows the new bounds.
                CSMarkerPictureBox_Delete(dtRow)
                CSMarkerPictureBox_AddNew(dtRow)
            End If
        Next
        ' Runs once after every row has been applied.
        SpictureString()
    End Sub

    ''' <summary>
    ''' Steps forward one snapshot, the reverse of SretUndo, hiding controls whose row is marked
    ''' deleted and moving the rest to their recorded bounds.
    ''' </summary>
    Private Sub SretRedo()
        If S_DATATABLE_UNDO Is Nothing Then Exit Sub
        ' Redo is possible only while a snapshot remains above S_INT_ACTION.
        If Not (S_INT_ACTION < S_DATATABLE_UNDO.Length - 1) Then Exit Sub
        Dim picObj As PictureBox
        Dim rctBounds As Rectangle
        S_INT_ACTION += 1
        S_DATATABLE_FORMAT = S_DATATABLE_UNDO(S_INT_ACTION).Copy()
        For Each dtRow As DataRow In S_DATATABLE_FORMAT.Rows
            picObj = DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlObj), PictureBox)
            If DirectCast(dtRow("CtlDelete"), Boolean) Then
                ' Only rows marked deleted whose control is still visible are hidden here, with
                ' their selection marker removed.
                If picObj.Visible Then
                    picObj.Visible = False
                    CSMarkerPictureBox_Delete(dtRow)
                    RemoveHandler picObj.MouseDown, AddressOf CSFormatPictureBox_MouseDown
                    AddHandler picObj.MouseDown, AddressOf CSFormatPictureBox_MouseDown
                    RemoveHandler picObj.MouseUp, AddressOf CSFormatPictureBox_MouseUp
                    AddHandler picObj.MouseUp, AddressOf CSFormatPictureBox_MouseUp
                    RemoveHandler picObj.PreviewKeyDown, AddressOf PspreviewKeydown
                    AddHandler picObj.PreviewKeyDown, AddressOf PspreviewKeydown
                    RemoveHandler picObj.KeyUp, AddressOf PsKeyup
                    AddHandler picObj.KeyUp, AddressOf PsKeyup
                End If
            End If
            rctBounds = New Rectangle(DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlLeft), Integer),
                                      DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlTop), Integer),
                                      DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlWidth), Integer),
                                      DirectCast(dtRow(BasConst.PD_IMAGEDATAwCtlHeight), Integer))
            If Not (rctBounds = picObj.Bounds) Then
                picObj.Bounds = rctBounds
                ' Redo shifts the existing marker with CSMarkerPictureBox_Move instead of deleting
                ' and re-adding it as SretUndo does.
                CSMarkerPictureBox_Move(dtRow)
            End If
        Next
        SpictureString()
    End Sub

    ''' <summary>
    ''' Prepares a freshly loaded S_DATATABLE_FORMAT for editing: it gives the loaded columns
    ''' type-based defaults and appends the in-memory columns for each control's object, bounds and
    ''' flags. The appended names must not already exist, since DataColumnCollection.Add rejects a
    ''' duplicate name, so this runs once per loaded table.
    ''' </summary>
    Private Sub StableRepare()
        Dim dtcolumn As DataColumn
        'Load time format datatable reapear
        For intcount As Integer = 0 To S_DATATABLE_FORMAT.Columns.Count - 1
            ' The AutoNo column keeps its own settings.
            If "AutoNo" = S_DATATABLE_FORMAT.Columns(intcount).ColumnName Then
                Continue For
            End If
            ' DataType.ToString yields the full type name; a column of any other type, such as
            ' Double or DateTime, keeps no default.
            Select Case S_DATATABLE_FORMAT.Columns(intcount).DataType.ToString
                Case "System.String"
                    S_DATATABLE_FORMAT.Columns(intcount).DefaultValue = ""
                Case "System.Int32", "System.Single", "System.Byte"
                    S_DATATABLE_FORMAT.Columns(intcount).DefaultValue = 0
                Case "System.Boolean"
                    S_DATATABLE_FORMAT.Columns(intcount).DefaultValue = False
            End Select
        Next

        ' These columns hold editing state, so a new row starts empty, unselected and not deleted.
        With S_DATATABLE_FORMAT
            dtcolumn = New DataColumn("CtlName", GetType(String))
            dtcolumn.DefaultValue = ""
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("CtlTag", GetType(Integer))
            dtcolumn.DefaultValue = 0
            .Columns.Add(dtcolumn)

            ' Every row that does not set a font shares the single BasConst.PD_FONT_PRINT object
            ' as its default.
            dtcolumn = New DataColumn("Font", GetType(System.Drawing.Font))
            dtcolumn.DefaultValue = BasConst.PD_FONT_PRINT
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("Digit", GetType(Integer))
            dtcolumn.DefaultValue = 0
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("WorkDigit", GetType(Integer))
            dtcolumn.DefaultValue = 0
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("FontColor", GetType(System.Drawing.Color))
            dtcolumn.DefaultValue = Drawing.Color.Black
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("StringBegin", GetType(String))
            dtcolumn.DefaultValue = ""
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("StringEnd", GetType(String))
            dtcolumn.DefaultValue = ""
            .Columns.Add(dtcolumn)

            ' SretUndo and SretRedo read this flag to decide whether a row's control is shown or
            ' hidden.
            dtcolumn = New DataColumn("CtlDelete", GetType(Boolean))
            dtcolumn.DefaultValue = False
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("CtlSelect", GetType(Boolean))
            dtcolumn.DefaultValue = False
            .Columns.Add(dtcolumn)

            ' No default is set, so each row's PictureBox must be assigned before undo or redo
            ' reads it.
            dtcolumn = New DataColumn("CtlObj", GetType(System.Windows.Forms.PictureBox))
            .Columns.Add(dtcolumn)

            ' These four bounds columns are what undo and redo compare against and apply to each
            ' control's Bounds.
            dtcolumn = New DataColumn("CtlTop", GetType(Integer))
            dtcolumn.DefaultValue = 0
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("CtlLeft", GetType(Integer))
            dtcolumn.DefaultValue = 0
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("CtlHeight", GetType(Integer))
            dtcolumn.DefaultValue = 0
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("CtlWidth", GetType(Integer))
            dtcolumn.DefaultValue = 0
            .Columns.Add(dtcolumn)

            dtcolumn = New DataColumn("FieldDigit", GetType(Integer))
            dtcolumn.DefaultValue = 0
            .Columns.Add(dtcolumn)
        End With

    End Sub
#End Region

End Class
