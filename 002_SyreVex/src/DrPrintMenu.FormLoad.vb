' Sets up and tears down a print menu form that opens as an MDI child of FMMain on behalf of an
' owner form. Load records each item of the owner's function menu (FRLines or FMMain) in
' SFncEnabled as "Name=True/False" and then disables it. FormClosing parses those strings back,
' restores each item and re-enables the owner form. Load also picks a preview mode from
' PD_SYSTEM_SETTING.sPreviewMenu, loads captions and menus from the XML message file, sizes and
' places the form inside FMMain's client area, and builds grid columns from XML before binding
' PD_DATATABLE_PRINTMENU. FPropetySize checks a settings byte array against the driver's DEVMODE
' size and caches that size per printer.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Xml
Imports System.Reflection
Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form

	Public WithEvents LabelPrinter As System.Windows.Forms.Label
	Public WithEvents LabelStep As System.Windows.Forms.Label
	Public WithEvents LabelStart As System.Windows.Forms.Label
	Public WithEvents LabelNinusiNo As System.Windows.Forms.Label
	Public WithEvents LabelPages As System.Windows.Forms.Label
	Public WithEvents LabelFormNo As System.Windows.Forms.Label
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents TextPrinter As System.Windows.Forms.TextBox

#Region "宣言ブロック"

    '============ 印刷前オブジェクトを設定 ============================
    Public Property CS_Syori As String          '処理名(List/Single/All...)
    Public Property CS_OwnerName As String 'オーナー名
    ''' <summary>
    ''' Must be set before the form is shown: Load and FormClosing both read its Name, and
    ''' FormClosing sets its Enabled back to True, so a missing owner makes both throw.
    ''' </summary>
    Public Property CS_OwnerForm As Form   'オーナーフォーム
    Public Property CS_LayoutName As String     '帳票名

    '============ 未使用 ==============================================
    Public Property CS_PrintPage As Integer
    Public Property CS_Search As Boolean
    Public Property CS_IndexStart As Integer
    Public Property CS_IndexEnd As Integer
    Public Property CS_NinusiNo As Integer
    Public Property CS_NinusiCD As String
    Public Property CS_TOTALPAGE As Integer
    Public Property CS_LISTORDER As String

#End Region

#Region "FPropetySize"
    '
    Private Function FPropetySize(ByVal BPropety() As Byte, ByVal SPrnNam As String) As Boolean
        ' Returns True only when the byte array fits within the DEVMODE size the printer driver
        ' reports, so a blob saved for another driver is rejected.
        Dim NRet As Integer
        If BPropety Is Nothing Then
            Return False
        End If
        ' SPropetyName and SPropetySize form a one-entry cache: the driver is queried only when
        ' the printer name differs from the last one measured, and repeated calls for the same
        ' printer reuse the stored size.
        If SPropetyName <> SPrnNam Then
            Dim NHandle As IntPtr = IntPtr.Zero
            Dim PPrt As PrintDocument = New PrintDocument
            PPrt.PrinterSettings.PrinterName = SPrnNam

            Try
                ' If the printer cannot be opened, False is returned before SPropetyName is
                ' updated, so the next call for that name queries the driver again.
                If Not OpenPrinter(SPrnNam, NHandle, IntPtr.Zero) Then
                    Return False
                End If
            Catch ex As DllNotFoundException
                ' No winspool on this host (Mono): no driver DEVMODE to measure the blob against.
                ' It is let through; LoadPrinterSetting's Catch then applies the named settings.
                Return True
            End Try
            SPropetyName = SPrnNam
            ' With null output and input buffers and a mode of 0, DocumentProperties returns the
            ' byte size of the driver's full DEVMODE instead of filling one in.
            NRet = DocumentProperties(Me.Handle, NHandle, SPrnNam, IntPtr.Zero, IntPtr.Zero, 0)
            ' The handle from OpenPrinter is closed right after the size query; only the size is
            ' kept.
            Call ClosePrinter(NHandle)
            SPropetySize = NRet
        Else
            NRet = SPropetySize
        End If
        ' Example: if the driver reports 1200 bytes, a 1300-byte array returns False and a
        ' 1200-byte or smaller one returns True. If NRet is negative, any array with at least one
        ' byte returns False.
        If BPropety.Length > NRet Then
            Return False
        End If
        Return True
    End Function
#End Region

    '********************************************************************
    'クラス名　：DrPrint.DrPrint_FormClosed
    '機能　　　：フォームを閉じた後の処理
    '引数　　　：sender：押されたコントロール
    '　　　　　：e：イベント状態
    '戻り値　　：無し
    '備考　　　：
    '********************************************************************
#Region "DrPrint_FormClosed"
    Private Sub DrPrintMenu_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Errors are swallowed so the close goes ahead even when the shared table is Nothing or
        ' has already been disposed.
        Try
            '印刷メニュー用：データテーブル開放
            PD_DATATABLE_PRINTMENU.Dispose()
        Catch ex As Exception
        End Try
    End Sub
#End Region

    '********************************************************************
    'クラス名　：DrPrintMenu.DrPrintMenu_FormClosing
    '機能　　　：フォームを閉じる時の処理
    '引数　　　：sender：押されたコントロール
    '　　　　　：e：イベント状態
    '戻り値　　：無し
    '備考　　　：
    '********************************************************************
#Region "DrPrintMenu_FormClosing"
    Private Sub DrPrintMenu_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim STmp() As String
        Dim BEnabled As Boolean
        '実行前フォームを有効に
        CS_OwnerForm.Enabled = True

        ' Branches on the same owner name that Load used, so the states are written back to the
        ' menu they were read from.
        If CS_OwnerForm.Name = "FRLines" Then
            ' Load may maximize the form when sPrintMenuLocation is 7; on the FRLines path it is
            ' returned to normal before it closes.
            If Me.WindowState = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Normal
            End If
            For cno As Integer = 0 To SFncEnabled.Length - 1
                ' Each entry was built in Load as item name, "=", Boolean. For example,
                ' "PrintBtn=False" gives the key "PrintBtn" and the state "False". Any value other
                ' than "false" in any case restores the item as enabled.
                STmp = SFncEnabled(cno).Split("="c)
                If String.Equals(STmp(1), "false", StringComparison.OrdinalIgnoreCase) Then
                    BEnabled = False
                Else
                    BEnabled = True
                End If
                ' The item is looked up by its Name key, so the owner's menu must still hold items
                ' with the same names that Load recorded.
                FRLines.FncMenu.Items(STmp(0)).Enabled = BEnabled
            Next
        Else
            For cno As Integer = 0 To SFncEnabled.Length - 1
                STmp = SFncEnabled(cno).Split("="c)
                If String.Equals(STmp(1), "false", StringComparison.OrdinalIgnoreCase) Then
                    BEnabled = False
                Else
                    BEnabled = True
                End If
                FMMain.FncMenu.Items(STmp(0)).Enabled = BEnabled
            Next
        End If
    End Sub
#End Region

    '********************************************************************
    'クラス名　：DrPrint.DrPrintMenu_KeyDown
    '機能　　　：フォーム上でのキー状態を判断して処理する
    '引数　　　：sender：押されたコントロール
    '　　　　　：e：イベント状態
    '戻り値　　：無し
    '備考　　　：
    '********************************************************************
#Region "DrPrintMenu_KeyDown"
    ''' <summary>
    ''' Load sets KeyPreview to True, so this handler sees keys before the focused control does.
    ''' </summary>
    Private Sub DrPrintMenu_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim s_Key As System.Windows.Forms.Keys
        s_Key = e.KeyCode

        '----------------------------------------
        '数値キー
        '----------------------------------------
        If (s_Key >= System.Windows.Forms.Keys.NumPad0 And s_Key <= System.Windows.Forms.Keys.NumPad9) Then
            '無変換。
        ElseIf s_Key = Keys.Enter _
           Or s_Key = Keys.Down _
           Or s_Key = Keys.Up Then
            'エンター、上下キー
            PS_FORMKEYDOWN(e, Me)
        ElseIf s_Key = Keys.F5 Then
            '再表示
        ElseIf s_Key = Keys.F10 Then
            e.Handled = True  'メニューにフォーカス加わらない
        ElseIf s_Key = Keys.F12 Then
            '終了
            Me.Close()
        End If

    End Sub

#End Region

#Region "DrPrintMenu_Load"
    Private Sub DrPrintMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim InsCol As InstalledFontCollection
        Dim Farray() As FontFamily
        Dim ParentFont As System.Drawing.Font
        Dim SYORI As String

        '実行前フォームを無効に
        If CS_OwnerForm.Name = "FRLines" Then
            ' The array is sized to the owner menu's item count, and FormClosing walks every
            ' entry, so each slot must be filled in this loop.
            ReDim SFncEnabled(FRLines.FncMenu.Items.Count - 1)
            For ino As Integer = 0 To FRLines.FncMenu.Items.Count - 1
                SFncEnabled(ino) = FRLines.FncMenu.Items(ino).Name & "=" & FRLines.FncMenu.Items(ino).Enabled
                FRLines.FncMenu.Items(ino).Enabled = False
            Next
        Else
            ReDim SFncEnabled(FMMain.FncMenu.Items.Count - 1)
            Console.WriteLine("Load = " & SFncEnabled.Length.ToString)
            For ino As Integer = 0 To FMMain.FncMenu.Items.Count - 1
                Console.WriteLine(FMMain.FncMenu.Items(ino).Name & "=" & FMMain.FncMenu.Items(ino).Enabled)
                SFncEnabled(ino) = FMMain.FncMenu.Items(ino).Name & "=" & FMMain.FncMenu.Items(ino).Enabled
                FMMain.FncMenu.Items(ino).Enabled = False
            Next
        End If

        ' The form stays hidden while controls, size, position and grid are built, and is shown
        ' only after the data table is bound at the end.
        Me.Visible = False
        Me.Name = "DrPrintMenu"
        ' The form always becomes an MDI child of FMMain, whatever the owner is, so its size and
        ' location below are measured against FMMain's client area.
        Me.MdiParent = FMMain
        '変数を初期化する
        SPrintOrPreview = False
        Me.Font = PD_FONT_PMENU
        Me.KeyPreview = True
        ' SListCheck later chooses between the "List" and "Print" control sets loaded from XML.
        If CS_Syori = "List" Then
            SListCheck = True
        Else
            SListCheck = False
        End If

        '//           
        'コネクションState
        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
        '//
        '[フォント名]を全て取得
        '
        InsCol = New InstalledFontCollection()
        ' The list of installed font family names is rebuilt in PD_FONTARRAY each time the form
        ' loads.
        Farray = InsCol.Families
        'Collection型の変数を作成
        PD_FONTARRAY = New ArrayList()
        Dim fcnt As Integer = 0
        For Each fmly As FontFamily In Farray
            'ArrayListに追加
            PD_FONTARRAY.Add(fmly.Name)
        Next
        PD_FONTNOTHING = ""
        '
        Select Case PD_SYSTEM_SETTING.sPreviewMenu
            ' Mode 1 disposes every preview control, mode 2 keeps only the picture box, and any
            ' other value keeps the PrintPreviewControl. The ClientSize step later uses the same
            ' three cases.
            Case 1
                '非表示
                PrtPreview.Dispose()
                PicturePrint.Dispose()
                PanelPicture.Dispose()
            Case 2
                'PICTUREBOXを使用
                PrtPreview.Dispose()
            Case Else
                'PrintPreviewControlを使用
                PrtPreview.AutoZoom = False
                ' AutoZoom is turned off and the zoom is fixed at 1, which is 100 percent of page
                ' size.
                PrtPreview.Zoom = 1
                PicturePrint.Dispose()
                PanelPicture.Dispose()
                '
                _Type = GetType(PrintPreviewControl) 'プレビューコントロールの型を取得
                ' Reflection fetches the non-public "position" field and the
                ' "SetPositionNoInvalidate" method of PrintPreviewControl into the shared _Finfo
                ' and _Minfo. If the runtime's control lacks them, GetField and GetMethod return
                ' Nothing.
                _Finfo = _Type.GetField("position", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.ExactBinding) 'プレビューコントロールのフィールド情報positionを取得
                _Minfo = _Type.GetMethod("SetPositionNoInvalidate", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.ExactBinding) 'プレビューコントロール内のメソッドinvalidatedフラグを変更させる"SetPositionNoInvalidate"を取得
        End Select
        '
        'XMLで設定された文言に変更する
        SYORI = ""
        ' Any CS_Syori other than "List" or "All", including Nothing, is treated as "Single". That
        ' value selects the XML caption and which menu items are kept.
        Select Case CS_Syori
            Case "List"
                SYORI = "List"
            Case "All"
                SYORI = "All"
            Case Else
                SYORI = "Single"
        End Select
        Me.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text" & PF_XMLSTRING_INDEX(SYORI)).InnerText

        If SListCheck Then
            PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, "List")
        Else
            PF_FORMCONTROLSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, Me, ToolTip1, "Print")
        End If

        LabelNinusiNo.Text = basXML.PF_GETXMLSELECTNODES(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Control", "Item" & PF_XMLSTRING_INDEX("LabelNinusiNo"), "Text" & PF_XMLSTRING_INDEX("No")).InnerText

        '//메뉴 설정__________________________________________________________
        Try
            '메뉴 설정 초기화 
            FncMenu.Font = Me.Font
            ' The XML menu is loaded into FncMenu inside a Try whose errors are swallowed, so a
            ' failure here can leave the menu partly built or partly wired.
            If PF_MENUSTRIPSET(PD_SYSTEM_SETTING.sRunMessageXML, Me.Name, "", FncMenu, True) = False Then

            End If

            'XMLに登録されたメニューを設定する。
            With FncMenu
                ' Click handlers are attached to top-level ToolStripMenuItems and to the
                ' ToolStripMenuItems directly under them. Separators and other item types are
                ' skipped, and deeper sub-items get no handler.
                For Each mnuitem1 As ToolStripItem In .Items
                    If TypeOf mnuitem1 Is ToolStripMenuItem = False Then
                        Continue For
                    End If
                    AddHandler mnuitem1.Click, AddressOf FncMenu_Click
                    For Each mnuitem2 As ToolStripItem In CType(mnuitem1, ToolStripMenuItem).DropDownItems
                        If TypeOf mnuitem2 Is ToolStripMenuItem Then AddHandler mnuitem2.Click, AddressOf FncMenu_Click
                    Next
                Next
            End With

        Catch ex As Exception

        End Try

        Try
            ' SYORI can only be "List", "All" or "Single" here. "All" keeps the page controls and
            ' sets the page box wide enough for 8 characters, starting at "1/" plus the total, for
            ' example "1/12" when CS_TOTALPAGE is 12. The other two modes remove the range,
            ' rotation and paging items.
            If SYORI <> "Single" AndAlso SYORI <> "List" Then
                If SYORI = "All" Then
                    'ページレイアウトで有効化
                    CType(FncMenu.Items("textPage"), ToolStripTextBox).Width = PF_STRINGWIDTH(Me.Font, "", 8)
                    CType(FncMenu.Items("textPage"), ToolStripTextBox).Text = "1/" & CS_TOTALPAGE.ToString
                End If
            Else
                With FncMenu.Items
                    .RemoveByKey("RangeSet")      '範囲設定
                    .RemoveByKey("Pointing")     '回転
                    .RemoveByKey("PageUp")
                    .RemoveByKey("textPage")
                    .RemoveByKey("PageDown")
                End With
            End If
        Catch ex As Exception

        End Try

        '
        Select Case PD_SYSTEM_SETTING.sPreviewMenu
            ' With no preview, the client area is sized to the grid's right edge and the printer
            ' combo's bottom. The other modes size it to the preview control plus room for both
            ' scroll bars, and anchor that control on all sides so it stretches with the form.
            Case 1
                '非表示
                Me.ClientSize = New Size(Me.GridFormList.Right + 8, ComboPrinter.Bottom + 10)
            Case 2
                'PICTUREBOXを使用
                Me.ClientSize = New Size(PanelPicture.Right + SystemInformation.VerticalScrollBarWidth, _
                                         PanelPicture.Bottom + SystemInformation.HorizontalScrollBarHeight)
                PanelPicture.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Top
            Case Else
                'PrintPreviewControlを使用
                Me.ClientSize = New Size(PrtPreview.Right + SystemInformation.VerticalScrollBarWidth, _
                                         PrtPreview.Bottom + SystemInformation.HorizontalScrollBarHeight)
                PrtPreview.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Top
        End Select
        '//メニューバーの位置調整 
        Dim wf_ClientSize As Size = FMMain.ClientSize
        Dim pos As Point = FMMain.PointToScreen(FMMain.ClientRectangle.Location)

        ' A form larger than FMMain's client area is cut down to fit and made scrollable, so the
        ' placement below always works with a form no larger than that area.
        If Me.Height > wf_ClientSize.Height Then
            Me.AutoSize = False
            Me.Height = wf_ClientSize.Height
            Me.VScroll = True
        End If
        If Me.Width > wf_ClientSize.Width Then
            Me.AutoSize = False
            Me.Width = wf_ClientSize.Width
            Me.HScroll = True
        End If
        ' Positions are relative to FMMain's client area. Example for the default center: a
        ' 1000x700 area and a 600x500 form give (200,100). The right-hand cases also subtract the
        ' vertical scroll bar width, so with a 17-pixel bar x is 1000-600-17=383.
        Select Case PD_SYSTEM_SETTING.sPrintMenuLocation
            Case 1
                '右上
                Me.Location = New Point(wf_ClientSize.Width - Me.Width - SystemInformation.VerticalScrollBarWidth, 0)
            Case 2
                '右下
                Me.Location = New Point(wf_ClientSize.Width - Me.Width - SystemInformation.VerticalScrollBarWidth, _
                        wf_ClientSize.Height - Me.Height)
            Case 3
                '中央上下
                Me.Location = New Point(wf_ClientSize.Width - Me.Width - SystemInformation.VerticalScrollBarWidth, _
                        (wf_ClientSize.Height - Me.Height) \ 2)
            Case 4
                '左上
                Me.Location = New Point(0, 0)
            Case 5
                '左下
                Me.Location = New Point(0, wf_ClientSize.Height - Me.Height)
            Case 6
                '中央左右
                Me.Location = New Point(0, (wf_ClientSize.Height - Me.Height) \ 2)
            Case 7
                '最大化
                Me.WindowState = FormWindowState.Maximized
            Case Else
                '中央
                Me.Location = New Point((wf_ClientSize.Width - Me.Width) \ 2, (wf_ClientSize.Height - Me.Height) \ 2)
        End Select
        '
        Application.DoEvents()

        ' Each "Field" node under this form's DataGridView section in the XML becomes one grid
        ' column, in document order.
        Dim XNode_DataGridView As XmlNodeList = basXML.PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", _
                                                                                      Me.Name, "DataGridView", "Field")

        ParentFont = PD_FONT_LIST
        '１文字の横幅取得           
        Dim cs As System.Drawing.Size = PF_FORMCONTROLSIZE(ParentFont, CN_CONTROLSIZE_CHECKSTRING, 0)
        '１文字の横幅
        Dim CheckStringWidth As Integer = cs.Width \ CN_CONTROLSIZE_CHECKSTRING.Length
        '
        'グリッドビューの作成
        With GridFormList
            Dim status As Integer
            Dim Colwidth As Integer
            Dim col As DataGridViewTextBoxColumn
            .Enabled = True
            .ScrollBars = ScrollBars.Both
            'ヘッダーﾌｫﾝﾄｻｲｽﾞの変更が可能にする
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' For example, a text height of 15 gives an 18-pixel header.
            .ColumnHeadersHeight = CInt(PF_TEXTHEIGHT(PD_FONT_LIST) * 1.2)
            'ヘッダー内の文字数が多いとき折り返しをせず省略し表示する
            .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            '１行ごとに色を変化させる
            .AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
            '行の選択
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            '列を自動で追加しない
            .AutoGenerateColumns = False
            'セル内での行の高さを自動にしない
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            '
            IEnd_i = XNode_DataGridView.Count - 1 'Xmlノード数
            For I = 0 To IEnd_i
                Dim Node As XmlElement = CType(XNode_DataGridView.Item(I), XmlElement)
                'データグリッドビュー列情報
                col = New DataGridViewTextBoxColumn()
                '
                With XNode_DataGridView.Item(I)
                    '抽出したノードの下のノード数
                    IEnd_ii = .ChildNodes.Count - 1
                    ' Child nodes are matched by name. Unrecognized names are ignored, and a
                    ' property with no node keeps the column's default.
                    For II = 0 To IEnd_ii
                        Select Case .ChildNodes(II).Name 'ノードの値(Digit,Name,Text~Value)
                            Case "Digit"                                  '項目幅
                                ' The width is the character count times the one-character width,
                                ' so Digit 12 at 8 pixels gives 96. A Digit of "0" hides the
                                ' column. A non-numeric Digit makes Integer.Parse throw, and
                                ' nothing in Load catches that.
                                col.Width = CheckStringWidth * Integer.Parse(.ChildNodes(II).InnerText)
                                If "0" = .ChildNodes(II).InnerText Then
                                    col.Visible = False
                                Else
                                    col.Visible = True
                                End If
                            Case "Name"
                                col.Name = .ChildNodes(II).InnerText
                            Case "Text"
                                col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                col.HeaderText = .ChildNodes(II).InnerText              'ヘッダーのタイトル名
                            Case "Mapping"
                                ' The DataPropertyName must match a column name of
                                ' PD_DATATABLE_PRINTMENU, or the column stays empty after binding.
                                col.DataPropertyName = .ChildNodes(II).InnerText
                            Case "ToolTip"
                                col.ToolTipText = .ChildNodes(II).InnerText
                            Case "Alignment"                'データグリッドのタイトル行の調整
                                ' "右" aligns cells right, "中" centers them, and any other text,
                                ' including an empty one, aligns them left.
                                Select Case XNode_DataGridView.Item(I).ChildNodes(II).InnerText
                                    Case "右"
                                        '右寄り
                                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case "中"
                                        '中央寄り
                                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        '左寄り
                                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                        End Select
                    Next
                End With
                ' The column is added after all its child nodes are read, so each column's
                ' settings are complete when it enters the grid.
                .Columns.Add(col)
            Next
        End With
        '作成したグリッドビューにデータテーブルを追加
        GridFormList.DataSource = PD_DATATABLE_PRINTMENU
        '表示
        Me.Visible = True
        ' Lets pending paint messages run so the newly shown form draws before Load returns.
        Application.DoEvents()

    End Sub
#End Region

#Region "FncMenu_Click"
    Private Sub FncMenu_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)
        ' Only ToolStripMenuItems were wired to this handler, so the cast holds. Each wired item
        ' needs a Tag, whose text is passed to FunctionRet; an item with no Tag makes ToString
        ' throw.
        Call FunctionRet(CType(Sender, ToolStripMenuItem).Tag.ToString)
    End Sub
#End Region

End Class
