' Builds DataGridView columns and a function menu from XML settings, and measures how much room
' text needs in a given font. The two grid methods fetch the Field nodes for an owner and grid
' index through PF_GETXMLSELECTNODELIST. They add one column per recognised Style, then apply each
' child node of the Field to that column: width in digits, name, header, binding, tooltip,
' alignment and combo items, with widths computed by PF_STRINGWIDTH. The menu method rebuilds
' FMMain.FncMenu from the menu XML selected by the current display code, while the remaining
' functions render sample text or a sample control off-screen and return pixel or millimetre
' sizes. PF_BITMAPSTRINGAREA finds the bounding box of non-background pixels, and the counters III
' and IEnd_iii live at module level, shared by both grid methods.
Option Explicit On
Imports System.Xml
Imports VB = Microsoft.VisualBasic

Partial Module BasForm


    ''' <summary>
    ''' Module-level counter for the ComboBoxList item loops; because it is not local, its value
    ''' persists between calls and each grid method overwrites it.
    ''' </summary>
    Dim III As Integer

    ''' <summary>
    ''' Upper bound for the loop over III, set from the item count of the current ComboBoxList node.
    ''' </summary>
    Dim IEnd_iii As Integer
    Public Sub PS_FORM_GRIDSET(ByRef setGrid As CS_DATAGRIDVIEW, ByVal strOwnerName As String, Optional ByVal strIndex As String = "", Optional ByVal sXMLFile As String = Nothing)
        Dim oFields As XmlNodeList
        Dim oField As XmlElement
        Dim oChildField As XmlElement
        Dim ColText As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim ColCheck As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()
        Dim ColCombo As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn()

        ' VB compares a string to Nothing as if it were empty, so an empty sXMLFile also falls
        ' back to the system display-message file.
        If sXMLFile = Nothing Then sXMLFile = PD_SYSTEM_SETTING.sDspMessageXML

        Dim strDsp As String = ""
        Dim intNum As Integer = 0
        Dim strKind As String = ""
        ' An empty index reads the plain DataGridView node; otherwise PF_XMLSTRING_INDEX turns
        ' strIndex into a suffix of the node name.
        If "" = strIndex Then
            strDsp = "DataGridView"
        Else
            strDsp = "DataGridView" & PF_XMLSTRING_INDEX(strIndex)
        End If

        With setGrid
            oFields = PF_GETXMLSELECTNODELIST(sXMLFile, "DspMessage", strOwnerName, strDsp, "Field", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            IEnd_i = oFields.Count - 1
            For I = 0 To IEnd_i
                oField = oFields.Item(I)
                ' A Field whose Style is none of these three adds no column, and Columns(I) below
                ' then refers to a different column or to none.
                Select Case oField.GetAttribute("Style")
                    Case "TextBox"
                        ColText = New DataGridViewTextBoxColumn
                        .Columns.Add(ColText)
                    Case "CheckBox"
                        ColCheck = New DataGridViewCheckBoxColumn
                        .Columns.Add(ColCheck)
                    Case "ComboBox"
                        ColCombo = New DataGridViewComboBoxColumn
                        ' With DisplayStyle Nothing the combo cells are drawn without a drop-down
                        ' button outside edit mode.
                        ColCombo.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                        .Columns.Add(ColCombo)
                End Select
                With .Columns(I)
                    ' Programmatic sort mode disables automatic sorting on header clicks; the grid
                    ' sorts only when code asks it to.
                    .SortMode = DataGridViewColumnSortMode.Programmatic
                    IEnd_ii = oFields.Item(I).ChildNodes.Count - 1
                    For II = 0 To IEnd_ii
                        strKind = oFields.Item(I).ChildNodes.Item(II).InnerText
                        ' Child nodes are applied in document order, so a later node with the same
                        ' name overwrites an earlier one, and unknown names are ignored.
                        Select Case oFields(I).ChildNodes(II).Name
                            Case "Digit"
                                ' Digit is a character count converted implicitly to Integer; the
                                ' width is that of intNum zeros in the grid font, so Digit 5 gives
                                ' the pixel width of "00000". Digit 0 measures empty text and
                                ' hides the column.
                                intNum = strKind
                                ' Mono refuses a width below MinimumWidth where .NET raises it to that minimum.
                                .Width = Math.Max(.MinimumWidth, PF_STRINGWIDTH(setGrid.Font, "", intNum))
                                If 0 = intNum Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                End If
                            Case "Name"
                                .Name = strKind
                            Case "Text"
                                .HeaderText = strKind
                            Case "Mapping"
                                .DataPropertyName = strKind
                            Case "ToolTip"
                                .ToolTipText = strKind
                            Case "Alignment"
                                Select Case strKind
                                    ' The value 右 gives right alignment, 中 gives centre, and any
                                    ' other value, including empty text, gives left.
                                    Case "右"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case "中"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                            Case "ComboBoxList"
                                IEnd_iii = oFields.Item(I).ChildNodes.Item(II).ChildNodes.Count - 1
                                For III = 0 To IEnd_iii
                                    oChildField = oFields.Item(I).ChildNodes.Item(II).ChildNodes.Item(III)
                                    DirectCast(setGrid.Columns(I), DataGridViewComboBoxColumn).Items.Add(oFields.Item(I).ChildNodes.Item(II).ChildNodes.Item(III).InnerText)
                                Next
                        End Select
                    Next
                End With
            Next
        End With
    End Sub
    ''' <summary>
    ''' Builds columns the same way as PS_FORM_GRIDSET with two differences: Digit width is not
    ''' raised to MinimumWidth, and combo items are CL_COMBOCOLUMN objects built from each item's
    ''' Index attribute and text instead of plain strings.
    ''' </summary>
    Public Sub PS_GRID_COMBO_LIST(ByRef setGrid As CS_DATAGRIDVIEW, ByVal strOwnerName As String, Optional ByVal strIndex As String = "", Optional ByVal sXMLFile As String = Nothing)
        Dim oFields As XmlNodeList
        Dim oField As XmlElement
        Dim oChildField As XmlElement
        Dim ColText As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim ColCheck As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()
        Dim ColCombo As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn()

        Dim strKind As String = ""
        If sXMLFile = Nothing Then sXMLFile = PD_SYSTEM_SETTING.sDspMessageXML

        Dim strDsp As String = ""
        If "" = strIndex Then
            strDsp = "DataGridView"
        Else
            strDsp = "DataGridView" & PF_XMLSTRING_INDEX(strIndex)
        End If

        With setGrid
            oFields = PF_GETXMLSELECTNODELIST(sXMLFile, "DspMessage", strOwnerName, strDsp, "Field", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            IEnd_i = oFields.Count - 1
            For I = 0 To IEnd_i
                oField = oFields(I)
                Select Case oField.GetAttribute("Style")
                    Case "TextBox"
                        ColText = New DataGridViewTextBoxColumn
                        .Columns.Add(ColText)
                    Case "CheckBox"
                        ColCheck = New DataGridViewCheckBoxColumn
                        .Columns.Add(ColCheck)
                    Case "ComboBox"
                        ColCombo = New DataGridViewComboBoxColumn
                        ColCombo.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                        .Columns.Add(ColCombo)
                End Select
                With .Columns.Item(I)
                    .SortMode = DataGridViewColumnSortMode.Programmatic
                    IEnd_ii = oFields.Item(I).ChildNodes.Count - 1
                    For II = 0 To IEnd_ii
                        strKind = oFields.Item(I).ChildNodes.Item(II).InnerText
                        Select Case oFields(I).ChildNodes(II).Name
                            Case "Digit"
                                ' strKind goes straight to the digit-count parameter through
                                ' implicit conversion. Visibility compares text rather than a
                                ' number, so only the exact text "0" hides the column.
                                .Width = PF_STRINGWIDTH(setGrid.Font, "", strKind)
                                If "0" = strKind Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                End If
                            Case "Name"
                                .Name = strKind
                            Case "Text"
                                .HeaderText = strKind
                            Case "Mapping"
                                .DataPropertyName = strKind
                            Case "ToolTip"
                                .ToolTipText = strKind
                            Case "Alignment"
                                Select Case strKind
                                    Case "右"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                    Case "中"
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    Case Else
                                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                End Select
                            Case "ComboBoxList"
                                IEnd_iii = oFields.Item(I).ChildNodes.Item(II).ChildNodes.Count - 1
                                For III = 0 To IEnd_iii
                                    oChildField = oFields.Item(I).ChildNodes.Item(II).ChildNodes.Item(III)
                                    ' CInt parses the Index attribute, so a missing or non-numeric
                                    ' attribute throws InvalidCastException.
                                    DirectCast(setGrid.Columns(I), DataGridViewComboBoxColumn).Items.Add(New CL_COMBOCOLUMN(CInt(oChildField.GetAttribute("Index")), oFields.Item(I).ChildNodes.Item(II).ChildNodes.Item(III).InnerText))
                                Next
                        End Select
                    Next
                End With
            Next
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the main function menu for the screen code in PD_SYORI.sDispMenu, where MM0101,
    ''' MM0301 and MM0201 select the Menu_Main, Menu_Setting and Menu_Support nodes. Each Item node
    ''' becomes one ToolStripMenuItem, and its Run text is stored in Tag for whatever handles the
    ''' click.
    ''' </summary>
    Public Sub PS_FORM_FUNCTIONSET()
        Dim MenuItem As ToolStripMenuItem
        Dim strGetNode As String = Nothing
        Dim oItems As XmlNodeList

        ' Any other code leaves strGetNode as Nothing, and the lookup runs with no node name.
        Select Case PD_SYORI.sDispMenu
            Case "MM0101"
                strGetNode = "Menu_Main"
            Case "MM0301"
                strGetNode = "Menu_Setting"
            Case "MM0201"
                strGetNode = "Menu_Support"
        End Select
        ' Clearing first makes a repeated call replace the menu rather than append duplicates.
        FMMain.FncMenu.Items.Clear()

        '機能セット｜メニュー表示件数設定
        FMMain.FncMenu.CanOverflow = True

        oItems = PF_GETXMLNODELIST(PD_SYSTEM_SETTING.sMenuListXML, "DspMessage", strGetNode, "Item", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        IEnd_i = oItems.Count - 1
        For I = 0 To IEnd_i
            MenuItem = New ToolStripMenuItem()
            ' With CanOverflow enabled on the strip, AsNeeded moves items that do not fit into the
            ' overflow drop-down.
            MenuItem.Overflow = ToolStripItemOverflow.AsNeeded
            IEnd_ii = oItems.Item(I).ChildNodes.Count - 1
            For II = 0 To IEnd_ii
                Select Case oItems.Item(I).ChildNodes.Item(II).Name
                    Case "Text"
                        MenuItem.Text = oItems.Item(I).ChildNodes.Item(II).InnerText
                    Case "ToolTip"
                        MenuItem.ToolTipText = oItems.Item(I).ChildNodes.Item(II).InnerText
                    Case "Run"
                        MenuItem.Tag = oItems.Item(I).ChildNodes.Item(II).InnerText
                    Case "KeyCode"
                        ' KeyCode holds the numeric Keys value, modifiers included, parsed with
                        ' CInt.
                        MenuItem.ShortcutKeys = CInt(oItems.Item(I).ChildNodes.Item(II).InnerText)
                End Select
            Next
            FMMain.FncMenu.Items.Add(MenuItem)
        Next
    End Sub
    ''' <summary>
    ''' Measures text with GDI+ on a scratch bitmap and returns the size rounded to whole pixels.
    ''' With no strText the sample is intLeng + 1 zeros, so the default intLeng of 1 measures "00".
    ''' </summary>
    Public Function PF_FORM_STRINGSIZE(ByVal prmForm As Form, ByVal prmFont As Font, Optional ByVal intLeng As Integer = 1, Optional strText As String = Nothing) As Size
        Dim TextLeng As Size
        ' The scratch bitmap copies prmForm's current size, so the form needs a non-zero width and
        ' height for the Bitmap constructor to succeed.
        Dim Temp_Bitmap As New Bitmap(prmForm.Width, prmForm.Height)
        Dim Temp_Graphics As Graphics = Graphics.FromImage(Temp_Bitmap)
        Dim Temp_Format As New Drawing.StringFormat()
        Dim strCut As String = Nothing

        ' An empty strText compares equal to Nothing, so it too falls back to the zero sample.
        If strText <> Nothing Then
            strCut = strText
        Else
            strCut = New String("0", intLeng + 1)
        End If
        Temp_Graphics.DrawString(strCut, prmFont, Brushes.Black, 0, 0, Temp_Format)
        ' A layout width of 1000 makes longer text wrap onto more lines, which raises the returned
        ' height.
        Dim TextSize As SizeF = Temp_Graphics.MeasureString(strCut, prmFont, 1000, Temp_Format)

        Temp_Graphics.Dispose()
        Temp_Bitmap.Dispose()

        ' Assigning a Single to an Integer field rounds to the nearest whole number, so 37.6
        ' becomes 38.
        TextLeng.Width = TextSize.Width
        TextLeng.Height = TextSize.Height
        Return TextLeng
    End Function
    ''' <summary>
    ''' Measures text with GDI through TextRenderer on a scratch bitmap sized like prmSetPic. A
    ''' non-zero intLeng measures that many zeros, and intLeng 0 measures strText instead.
    ''' </summary>
    Public Function PF_STRINGSIZE(ByVal prmSetPic As Microsoft.VisualBasic.PowerPacks.RectangleShape, ByVal prmFont As Font, Optional ByVal intLeng As Integer = 0, Optional ByVal strText As String = "") As Size

        '機能：文字列サイズを取得
        Dim intFWidth As Integer
        Dim intFHeight As Integer

        ' Each zero side is replaced by 500 below, because a Bitmap cannot be created with a zero
        ' dimension.
        intFWidth = prmSetPic.Width
        intFHeight = prmSetPic.Height

        ' イメージオブジェクトの作成
        If intFWidth = 0 Then intFWidth = 500
        If intFHeight = 0 Then intFHeight = 500

        Dim pict As New Bitmap(intFWidth, intFHeight)
        Dim g As Graphics = Graphics.FromImage(pict)

        Dim sTextcut As String = New String("0", intLeng)
        If intLeng = 0 Then sTextcut = strText

        Dim stringSize As Size
        Dim fmt As System.Drawing.StringFormat = New StringFormat
        '縦に書くフォントの場合は縦書きにする

        If prmFont.GdiVerticalFont = True Then
            fmt.FormatFlags = StringFormatFlags.DirectionVertical Or StringFormatFlags.DirectionRightToLeft
        Else
            fmt.FormatFlags = 0
        End If

        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        TextRenderer.DrawText(g, sTextcut, prmFont,
                              New Point(0, 0), Color.Black)
        ' The returned size comes from MeasureText alone; the DrawText call before it only paints
        ' the scratch bitmap.
        stringSize = TextRenderer.MeasureText(g, sTextcut, prmFont)
        pict.Dispose()
        g.Dispose()

        Return stringSize
    End Function

    ''' <summary>
    ''' Works like PF_STRINGSIZE but on a fixed 1600-pixel bitmap and without drawing. A non-zero
    ''' intLeng overrides strText, and when both are left at their defaults the empty text is
    ''' measured.
    ''' </summary>
    Public Function PF_PRINTOBJSIZE(ByVal prmFont As Font, Optional ByVal intLeng As Integer = 0, Optional ByVal strText As String = "") As Size
        Dim pict As New Bitmap(1600, 1600)
        Dim g As Graphics = Graphics.FromImage(pict)

        Dim sCutText As String = strText
        If intLeng <> 0 Then sCutText = New String("0", intLeng)


        Dim stringSize As Size
        Dim fmt As System.Drawing.StringFormat = New StringFormat
        '縦に書くフォントの場合は縦書きにする

        If prmFont.GdiVerticalFont = True Then
            fmt.FormatFlags = StringFormatFlags.DirectionVertical Or StringFormatFlags.DirectionRightToLeft
        Else
            fmt.FormatFlags = 0
        End If

        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        stringSize = TextRenderer.MeasureText(g, sCutText, prmFont)
        g.Dispose()
        pict.Dispose()
        Return stringSize
    End Function
    ''' <summary>
    ''' Returns the GDI pixel width of intLeng zeros, or of strText when intLeng is 0, measured
    ''' against a proposed size of 1000 by 1000. Both grid methods size columns with it, passing
    ''' empty text, so a digit count of 0 measures an empty string.
    ''' </summary>
    Public Function PF_STRINGWIDTH(ByVal prmFont As Font, ByVal strText As String, Optional ByVal intLeng As Integer = 0) As Integer


        '機能：文字列サイズを取得


        'イメージオブジェクトの作成
        Dim pict As New Bitmap(1000, 1000)
        Dim g As Graphics = Graphics.FromImage(pict)

        Dim strCut = New String("0", intLeng)
        If intLeng = 0 Then strCut = strText

        Dim stringSize As Size

        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        TextRenderer.DrawText(g, strCut, prmFont,
                              New Point(0, 0), Color.Black)
        stringSize = TextRenderer.MeasureText(g, strCut, prmFont, New Size(1000, 1000))
        pict.Dispose()
        g.Dispose()

        Return stringSize.Width
    End Function
    ''' <summary>
    ''' Returns a GDI+ width in millimetres, because PageUnit is set to Millimeter before measuring.
    ''' Unlike the pixel functions, a non-empty strText takes priority over intLeng, and any
    ''' exception returns 50.
    ''' </summary>
    Public Function PF_GETWIDTHMM_STRING(ByVal prmFont As Font, ByVal strText As String, Optional ByVal intLeng As Integer = 0) As Single
        Dim Temp_Bitmap As Bitmap
        Dim Temp_Graphics As Graphics
        Dim Temp_Format As StringFormat
        Dim strCut As String
        Try
            Temp_Bitmap = New Bitmap(5000, 5000)
            Temp_Graphics = Graphics.FromImage(Temp_Bitmap)
            Temp_Graphics.PageUnit = GraphicsUnit.Millimeter
            Temp_Format = New StringFormat()
            strCut = Nothing
            If strText <> Nothing Then
                strCut = strText
            Else
                strCut = New String("0", intLeng)
            End If
            Temp_Graphics.DrawString(strCut, prmFont, Brushes.Black, 0, 0, Temp_Format)
            Dim TextSize As SizeF = Temp_Graphics.MeasureString(strCut, prmFont, 5000, Temp_Format)

            Temp_Graphics.Dispose()
            Temp_Bitmap.Dispose()

            Return TextSize.Width
        Catch ex As Exception
            ' 50 is the fixed width returned when creating the bitmap, drawing or measuring
            ' throws.
            Return 50
        End Try
    End Function
    ''' <summary>
    ''' Height counterpart of PF_GETWIDTHMM_STRING, also in millimetres, with the same text choice;
    ''' it returns 5 when an exception occurs.
    ''' </summary>
    Public Function PF_GETHEIGHTMM_STRING(ByVal prmFont As Font, ByVal strText As String, Optional ByVal intLeng As Integer = 0) As Single
        Dim Temp_Bitmap As Bitmap
        Dim Temp_Graphics As Graphics
        Dim Temp_Format As StringFormat
        Dim strCut As String
        Try
            Temp_Bitmap = New Bitmap(5000, 5000)
            Temp_Graphics = Graphics.FromImage(Temp_Bitmap)
            Temp_Graphics.PageUnit = GraphicsUnit.Millimeter
            Temp_Format = New StringFormat()
            strCut = Nothing
            If strText <> Nothing Then
                strCut = strText
            Else
                strCut = New String("0", intLeng)
            End If
            Temp_Graphics.DrawString(strCut, prmFont, Brushes.Black, 0, 0, Temp_Format)
            Dim TextSize As SizeF = Temp_Graphics.MeasureString(strCut, prmFont, 5000, Temp_Format)

            Temp_Graphics.Dispose()
            Temp_Bitmap.Dispose()

            Return TextSize.Height
        Catch ex As Exception
            Return 5
        End Try
    End Function
    ''' <summary>
    ''' Height counterpart of PF_STRINGWIDTH: the GDI pixel height of intLeng zeros, or of strText
    ''' when intLeng is 0.
    ''' </summary>
    Public Function PF_STRINGHEIGHT(ByVal prmFont As Font, ByVal strText As String, Optional ByVal intLeng As Integer = 0) As Integer


        '機能：文字列サイズを取得


        'イメージオブジェクトの作成
        Dim pict As New Bitmap(1000, 1000)
        Dim g As Graphics = Graphics.FromImage(pict)

        Dim strCut = New String("0", intLeng)
        If intLeng = 0 Then strCut = strText


        Dim stringSize As Size

        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        TextRenderer.DrawText(g, strCut, prmFont,
                              New Point(0, 0), Color.Black)
        stringSize = TextRenderer.MeasureText(g, strCut, prmFont, New Size(1000, 1000))
        pict.Dispose()
        g.Dispose()

        Return stringSize.Height
    End Function
    ''' <summary>
    ''' Combines the GDI+ width of the text in pixels with the height a ComboBox takes in prmFont.
    ''' The combo is parented to prmForm, or to FMMain when no form is given, only while its Height
    ''' is read, then removed and disposed.
    ''' </summary>
    Public Function PF_FORMCONTROLSIZE(ByVal prmFont As Font, ByVal strText As String, Optional ByVal intLeng As Integer = 0, Optional ByRef prmForm As Form = Nothing) As Size
        Dim Temp_Bitmap As New Bitmap(1000, 1000)
        Dim Temp_Graphics As Graphics = Graphics.FromImage(Temp_Bitmap)
        Dim Temp_Format As New Drawing.StringFormat()
        Dim strCut As String = New String("0", intLeng)

        ' A non-zero intLeng measures that many zeros; intLeng 0 measures strText.
        If intLeng = 0 Then strCut = strText

        Temp_Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        Temp_Graphics.DrawString(strCut, prmFont, Brushes.Black, 0, 0, Temp_Format)
        Dim TextSize As SizeF = Temp_Graphics.MeasureString(strCut, prmFont, 5000, Temp_Format)

        Temp_Bitmap.Dispose()
        Temp_Graphics.Dispose()

        'コンボボックスの高さを取得。
        Dim SizeCheck As New ComboBox
        SizeCheck.Font = prmFont
        SizeCheck.Name = "SizeCheck"    'デバッグ用に名前を設定
        '親フォームがnullの場合フォームに追加する。
        If prmForm Is Nothing Then
            FMMain.Controls.Add(SizeCheck)
            TextSize.Height = SizeCheck.Height
            FMMain.Controls.Remove(SizeCheck)
        Else
            prmForm.Controls.Add(SizeCheck)
            TextSize.Height = SizeCheck.Height
            prmForm.Controls.Remove(SizeCheck)
        End If
        SizeCheck.Dispose()
        ' The Single width is rounded to whole pixels by the implicit conversion to Integer.
        Return New Size(TextSize.Width, TextSize.Height)
    End Function

    ''' <summary>
    ''' Measures an auto-sized Label showing the text and pads its width by bytes. It can then swap
    ''' in a sample control's height: bytType 1 uses a Fixed3D CS_MaxByteTextBox, 2 uses a flat
    ''' drop-down CS_COMBOBOX, and any other value keeps the label height. Every sample control is
    ''' added to FMMain only for the measurement, then removed and disposed.
    ''' </summary>
    Public Function PF_FORMCONTROLTYPESIZE(ByVal prmFont As Font, ByVal strText As String, Optional ByVal intLeng As Integer = 0, Optional ByVal bytType As Byte = 0) As Size
        Dim strCut As String = New String("0", intLeng)

        If intLeng = 0 Then strCut = strText
        Dim lblSamp As New System.Windows.Forms.Label
        lblSamp.AutoSize = True
        lblSamp.Font = prmFont
        lblSamp.Text = strCut
        FMMain.Controls.Add(lblSamp)
        Dim SetSize As Size = lblSamp.Size
        ' Adds one average per-byte width of padding, based on the P_SJis byte count. For example,
        ' a 60-pixel label for "000" (3 bytes) gives 60 + 60/3 = 80. An empty text gives a zero
        ' byte count and gets no padding.
        Dim intBytes As Integer = P_SJis.GetByteCount(strCut)
        If intBytes > 0 Then SetSize.Width = SetSize.Width + CInt(SetSize.Width / intBytes)
        FMMain.Controls.Remove(lblSamp)
        lblSamp.Dispose()
        Select Case bytType
            Case 1
                Dim txSamp As New CS_MaxByteTextBox
                txSamp.Font = prmFont
                txSamp.BorderStyle = BorderStyle.Fixed3D

                FMMain.Controls.Add(txSamp)
                SetSize.Height = txSamp.Height
                FMMain.Controls.Remove(txSamp)
                txSamp.Dispose()
            Case 2
                Dim cbSamp As New CS_COMBOBOX
                With cbSamp
                    .FlatStyle = FlatStyle.Flat
                    .DropDownStyle = ComboBoxStyle.DropDown
                    .Font = prmFont
                End With

                FMMain.Controls.Add(cbSamp)
                SetSize.Height = cbSamp.Height
                FMMain.Controls.Remove(cbSamp)
                cbSamp.Dispose()
        End Select

        Return SetSize
    End Function


    ''' <summary>
    ''' 指定した色の範囲を排出されたビットマップから、文字列の範囲を取得する。
    ''' </summary>
    ''' <param name="bmp">検査対象のビットマップオブジェクト</param>
    ''' <param name="backColor">文字列の範囲を検出対象の色</param>
    ''' <returns>文字列の範囲</returns>
    ''' <remarks></remarks>
    Public Function PF_BITMAPSTRINGAREA(ByVal bmp As Bitmap, backColor As Color) As Rectangle

        ' Pixels are compared as whole ARGB integers, so a pixel that differs from backColor only
        ' in alpha still counts as text.
        Dim backArgb As Integer = backColor.ToArgb()

        Dim width As Integer = bmp.Width
        Dim height As Integer = bmp.Height

        Dim i As Integer, j As Integer

        ''' <summary>
        ''' 左側から開始Ｘ座標位置を算出
        ''' </summary>
        ''' <remarks></remarks>
        Dim sX As Integer = -1
        ' Scans column by column from the left, and the first column with any non-background pixel
        ' becomes sX; if no column has one, Rectangle.Empty is returned.
        For i = 0 To width - 1
            For j = 0 To height - 1
                If bmp.GetPixel(i, j).ToArgb() <> backArgb Then
                    sX = i
                    Exit For
                End If
            Next j
            If sX >= 0 Then Exit For
        Next i
        If sX < 0 Then Return Rectangle.Empty

        ''' <summary>
        ''' 右側から終了Ｘ座標位置を算出
        ''' </summary>
        ''' <remarks></remarks>
        Dim eX As Integer = -1
        ' The right-hand scan stops just before sX, and if no later column holds text, eX stays
        ' equal to sX.
        For i = width - 1 To sX + 1 Step -1
            For j = 0 To height - 1
                If bmp.GetPixel(i, j).ToArgb() <> backArgb Then
                    eX = i
                    Exit For
                End If
            Next j
            If eX >= 0 Then Exit For
        Next i
        If eX < 0 Then eX = sX

        ''' <summary>
        ''' 上側から開始Ｙ座標位置を算出
        ''' </summary>
        ''' <remarks></remarks>
        Dim sY As Integer = -1
        ' The top and bottom scans only look at columns sX to eX, which already contain every text
        ' pixel.
        For j = 0 To height - 1
            For i = sX To eX
                If bmp.GetPixel(i, j).ToArgb() <> backArgb Then
                    sY = j
                    Exit For
                End If
            Next i
            If sY >= 0 Then Exit For
        Next j
        If sY < 0 Then Return Rectangle.Empty

        ''' <summary>
        ''' 下側から終了Ｙ座標位置を算出
        ''' </summary>
        ''' <remarks></remarks>
        Dim eY As Integer = -1
        ' The bottom scan stops just below sY, and if no lower row holds text, eY stays equal to
        ' sY.
        For j = height - 1 To sY + 1 Step -1
            For i = sX To eX
                If bmp.GetPixel(i, j).ToArgb() <> backArgb Then
                    eY = j
                    Exit For
                End If
            Next i
            If eY >= 0 Then Exit For
        Next j
        If eY < 0 Then eY = sY

        ' Width and height are end minus start, so Rectangle.Right equals eX and Bottom equals eY.
        ' Text only in columns 3 to 5 and rows 2 to 8 gives X 3, Y 2, Width 2 and Height 6, and a
        ' single text pixel gives a zero-size rectangle at that point.
        Return New Rectangle(sX, sY, eX - sX, eY - sY)

    End Function

End Module
