' Fills address or postal-code text boxes from the YBNO_ALL table, using the shared OLE DB
' command, adapter and DataTable held in BasConst, and returns a value meant as the Cancel flag of
' a Validating handler. The first character of setSyori picks the direction. "2" reads an address
' and writes a "NNN-NNNN" code; any other value reads a code and writes an address, plus optional
' ADR4 and company-name boxes. A single hit is applied directly, while several hits go to
' dRPostalAddressSelect, whose chosen row index is read back from the original table. Database
' errors show a message from the XML message file and return False.
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Partial Module BasForm

    ''' <summary>
    ''' 郵便番号サポート処理
    ''' </summary>
    ''' <param name="getTextBox">郵便番号（住所）を含むコントロール</param>
    ''' <param name="setTextBox">住所を設定するコントロール</param>
    ''' <param name="setSyori">処理区分（0:完全一致のみ,1:部分一致は設定,2:住所に住所検索）</param>
    ''' <param name="opBox">ADR4・会社名を設定するコントロール（任意）</param>
    ''' <returns>validating用cancel</returns>
    Public Function PF_POSTALSUPPOT(ByVal getTextBox As CS_MaxByteTextBox _
                                  , ByRef setTextBox As CS_MaxByteTextBox, ByVal setSyori As String _
                                  , Optional opBox() As CS_MaxByteTextBox = Nothing) As Boolean

        Dim PL_XML As basXML.PD_XML_MSGBOX_TYPE '20200818_1

        Dim PL_ADR1 As String
        Dim PL_ADR2 As String
        Dim PL_ADR3 As String
        Dim PL_ADR4 As String
        Dim PL_SYANM As String
        Dim PL_POSTAL_TEMP As String

        ' A fresh adapter and table are made on every call around the shared
        ' BasConst.PDCOMMAND_POST, whose CommandText is set just before each Fill; other code
        ' reading BasConst.PD_DATATABLE_POST sees this call's rows.
        BasConst.PDADAPTER_POST = New OleDb.OleDbDataAdapter(BasConst.PDCOMMAND_POST)
        BasConst.PD_DATATABLE_POST = New DataTable

        ' setSyori needs at least one character; an empty string throws here, outside any Try.
        If setSyori.Substring(0, 1) = "2" Then
            Dim PL_NowAdders As String
            Dim PL_SYOZAI As String

            PL_NowAdders = getTextBox.Text
            If PL_NowAdders = "" Then Return False

            ' Left returns the whole string when it is shorter, so short text falls through to the
            ' four-character check and then to Nothing. Three-character prefecture names are tried
            ' first, then the three four-character ones; e.g. "神奈川県横浜市" fails the first list as
            ' "神奈川" and matches "神奈川県" in the second.
            Select Case Left(PL_NowAdders, 3)
                Case "愛知県", "愛媛県", "茨城県", "岡山県", "沖縄県", "岩手県", "岐阜県", "宮崎県", "宮城県", "京都府", "熊本県", "群馬県", "広島県", "香川県", "高知県", "佐賀県", "埼玉県", "三重県", "山形県", "山口県", "山梨県", "滋賀県", "秋田県", "新潟県", "青森県", "静岡県", "石川県", "千葉県", "大阪府", "大分県", "長崎県", "長野県", "鳥取県", "島根県", "東京都", "徳島県", "栃木県", "奈良県", "富山県", "福井県", "福岡県", "福島県", "兵庫県", "北海道"
                    PL_SYOZAI = PL_NowAdders.Substring(0, 3)
                Case Else
                    Select Case Left(PL_NowAdders, 4)
                        Case "和歌山県", "神奈川県", "鹿児島県"
                            PL_SYOZAI = PL_NowAdders.Substring(0, 4)
                        Case Else
                            PL_SYOZAI = Nothing
                    End Select
            End Select

            If PL_SYOZAI <> vbNullString Then
                '都道府県のみスペース１つでもある場合
                If PL_NowAdders.Length > PL_SYOZAI.Length Then
                    ' Strips the prefecture so that only the rest is matched against Fadr; text
                    ' that is exactly a prefecture name is kept whole and matched as it is.
                    PL_NowAdders = PL_NowAdders.Substring(PL_SYOZAI.Length)
                End If

                ' With sYBDICNEW set, only rows whose SYANM is null are searched, so rows carrying
                ' a company name never match.
                If BasConst.PD_SYSTEM_SETTING.sYBDICNEW Then
                    PL_POSTAL_TEMP = "SELECT * FROM YBNO_ALL WHERE SYANM Is Null And " & "ADR1 = '" & PL_SYOZAI.Replace("'", "''") & "' AND " & "Fadr = '"
                Else
                    PL_POSTAL_TEMP = "SELECT * FROM YBNO_ALL WHERE " & "ADR1 = '" & PL_SYOZAI.Replace("'", "''") & "' AND " & "Fadr = '"
                End If
            Else
                ' Without a recognised prefecture the search runs on Fadr alone, across every ADR1
                ' value.
                If BasConst.PD_SYSTEM_SETTING.sYBDICNEW Then
                    PL_POSTAL_TEMP = "SELECT * FROM YBNO_ALL WHERE SYANM Is Null And " & "Fadr = '"
                Else
                    PL_POSTAL_TEMP = "SELECT * FROM YBNO_ALL WHERE " & "Fadr = '"
                End If
            End If

            Try

                ' Shortens the text one character at a time from the end, so the longest leading
                ' part equal to a Fadr value wins; e.g. "千代田区丸の内1" is tried as itself, then
                ' "千代田区丸の内", and so on down to one character. If no length matches, the loop ends
                ' and the function returns its default False, leaving setTextBox unchanged.
                For I = PL_NowAdders.Length To 1 Step -1

                    ' Single quotes are doubled so the address text can sit inside the SQL
                    ' literal.
                    BasConst.PDCOMMAND_POST.CommandText = PL_POSTAL_TEMP + PL_NowAdders.Substring(0, I).Replace("'", "''") + "'"

                    ' Fill adds to the same table on every pass, which works only because the loop
                    ' continues solely while no row has been loaded.
                    BasConst.PDADAPTER_POST.Fill(BasConst.PD_DATATABLE_POST)

                    If BasConst.PD_DATATABLE_POST.Rows.Count = 1 Then
                        ' YBNO is split after its third character, so a stored "1000001" is shown
                        ' as "100-0001".
                        setTextBox.Text = BasConst.PD_DATATABLE_POST.Rows(0).Item("YBNO").ToString.Substring(0, 3) & "-" & BasConst.PD_DATATABLE_POST.Rows(0).Item("YBNO").ToString.Substring(3)
                        PF_POSTALSUPPOT = False
                        Exit Function

                    ElseIf BasConst.PD_DATATABLE_POST.Rows.Count > 1 Then

                        '郵便番号サポートSELECT（ADRPOST（郵便番号のみ表示））（20080686_1）
                        Using PL_DIALOG As New dRPostalAddressSelect() With {.CS_TBL = BasConst.PD_DATATABLE_POST.Copy(), .StartPosition = FormStartPosition.CenterParent, .CS_OPT = "ADRPOST"}

                        ' The dialog gets a copy, so the row index it hands back addresses the
                        ' original table in the same order. Cancelling it returns True, keeping
                        ' the Validating focus on the field.
                        If PL_DIALOG.ShowDialog() = DialogResult.Yes Then
                            Dim PL_ROW As Integer = PL_DIALOG.CS_SELECT_ROWINDEX
                            setTextBox.Text = BasConst.PD_DATATABLE_POST.Rows(PL_ROW).Item("YBNO").ToString.Substring(0, 3) & "-" & BasConst.PD_DATATABLE_POST.Rows(PL_ROW).Item("YBNO").ToString.Substring(3)

                            Return False
                        Else
                            Return True
                        End If
                        End Using
                    End If
                Next

            Catch ex As Exception

                ' メッセージを変更        '20200818_1
                PL_XML = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sErrMessageXML _
                                                                  , "ErrMessage" _
                                                                  , "MsgBox" & basXML.PF_XMLSTRING_INDEX("PostalSupportErrAddress"))
                ' The text from the XML message file is followed by the VB Err description; the
                ' function then returns its default False.
                MsgBox(PL_XML.sMSGTEXT & Err.Description, PL_XML.sMSGSTYLE, PL_XML.sMSGTITLE)

            End Try

        Else

            Dim PL_NowCode As String '郵便番号が入っているTEXT

            ' An empty box (a String equals Nothing when it is "" in VB) or one holding only
            ' hyphens returns False with no lookup.
            PL_NowCode = getTextBox.Text
            If PL_NowCode = Nothing Then
                Return False '郵便番号が空だったら抜ける
            Else
                PL_NowCode = PL_NowCode.Replace("-", "")

                If PL_NowCode = Nothing Then
                    Return False '"-"のみの場合
                Else
                    ' The code is forced to exactly seven characters, space-padded or cut. "12-34"
                    ' becomes "1234   ", the box is rewritten as "123-4   ", and that padded value
                    ' is what the query searches for.
                    PL_NowCode = PL_NowCode.PadRight(7).Substring(0, 7)
                    getTextBox.Text = PL_NowCode.Substring(0, 3) & "-" & PL_NowCode.Substring(3)
                End If
            End If

            Try

                ' The SQL is built in the shared PD_SQLWORK variable before being put on the
                ' command.
                PD_SQLWORK = "SELECT * FROM YBNO_ALL WHERE YBNO='" & PL_NowCode.Replace("'", "''") & "'" ' PD_SQLWORK

                BasConst.PDCOMMAND_POST.CommandText = PD_SQLWORK

                BasConst.PDADAPTER_POST.Fill(BasConst.PD_DATATABLE_POST)

                Select Case BasConst.PD_DATATABLE_POST.Rows.Count
                    Case 0
                        ' No match disposes the table and returns False, leaving setTextBox as it
                        ' was.
                        BasConst.PD_DATATABLE_POST.Dispose()
                        Return False

                    Case 1
                        PL_ADR1 = BasConst.PD_DATATABLE_POST.Rows(0).Item("ADR1").ToString
                        PL_ADR2 = BasConst.PD_DATATABLE_POST.Rows(0).Item("ADR2").ToString
                        PL_ADR3 = BasConst.PD_DATATABLE_POST.Rows(0).Item("ADR3").ToString

                        '会社名は2020/02/14時点だとSYANMで固定
                        If PF_DATATABLE_FIELDCHECK("SYANM", BasConst.PD_DATATABLE_POST) Then
                            ' ADR4 and SYANM are taken only when PF_DATATABLE_FIELDCHECK passes
                            ' for SYANM and the row's SYANM is not empty. Otherwise both stay "",
                            ' which later skips the opBox step.
                            If "" = BasConst.PD_DATATABLE_POST.Rows(0).Item("SYANM").ToString Then
                                PL_ADR4 = ""
                                PL_SYANM = ""
                            Else
                                PL_ADR4 = BasConst.PD_DATATABLE_POST.Rows(0).Item("ADR4").ToString
                                PL_SYANM = BasConst.PD_DATATABLE_POST.Rows(0).Item("SYANM").ToString
                            End If
                        Else
                            PL_ADR4 = ""
                            PL_SYANM = ""
                        End If

                        ' ADR2 & ADR3 is stored in the shared settings as sYbAdCk on every match
                        ' that reaches here, even when the address already present is then kept.
                        BasConst.PD_SYSTEM_SETTING.sYbAdCk = PL_ADR2 & PL_ADR3

                        PL_POSTAL_TEMP = setTextBox.Text

                        ' If setTextBox already contains the looked-up address, the function
                        ' returns False and changes nothing, including the opBox controls. Mode
                        ' "0" looks for ADR1 & ADR2 & ADR3 in the text; other modes look only for
                        ' ADR2 & ADR3.
                        If PL_POSTAL_TEMP <> vbNullString Then

                            Select Case setSyori.Substring(0, 1)
                                Case "0"
                                    If PL_POSTAL_TEMP.IndexOf(PL_ADR1 & PL_ADR2 & PL_ADR3) > -1 Then
                                        Return False
                                    End If
                                Case Else
                                    If PL_POSTAL_TEMP.IndexOf(PL_ADR2 & PL_ADR3) > -1 Then
                                        Return False
                                    End If
                            End Select
                        End If

                        ' Mode "1" writes the address without the prefecture (ADR2 & ADR3); every
                        ' other mode reaching here writes all three parts.
                        Select Case setSyori.Substring(0, 1)
                            Case "1"
                                setTextBox.Text = PL_ADR2 & PL_ADR3
                            Case Else
                                setTextBox.Text = PL_ADR1 & PL_ADR2 & PL_ADR3
                        End Select

                        ' The extra boxes are filled only for rows with a company name. Nothing
                        ' entries in opBox are skipped, and indexes past 2 are ignored.
                        If "" <> PL_SYANM Then
                            If opBox IsNot Nothing Then
                                If opBox.Length > 0 Then

                                    For I = 0 To opBox.Length - 1
                                        If opBox(I) Is Nothing Then Continue For

                                        Select Case I
                                            Case 0
                                                ' Each value is cut to the box's MaxByteLength by
                                                ' PF_STRINGMID, starting at position 1.
                                                opBox(I).Text = PF_STRINGMID(PL_ADR4, 1, opBox(I).MaxByteLength)

                                            Case 1
                                                opBox(I).Text = PF_STRINGMID(PL_SYANM, 1, opBox(I).MaxByteLength)
                                                ' The rest of the company name after box 1's
                                                ' MaxByteLength, up to 255 more, is kept so box 2
                                                ' continues it. With MaxByteLength 20, a 30-unit
                                                ' name (as PF_STRINGMID counts) puts units 1–20 in
                                                ' box 1 and 21–30 in box 2. If box 1 is Nothing, box
                                                ' 2 starts at the beginning of the name.
                                                PL_SYANM = PF_STRINGMID(PL_SYANM, opBox(I).MaxByteLength + 1, 255)

                                            Case 2
                                                opBox(I).Text = PF_STRINGMID(PL_SYANM, 1, opBox(I).MaxByteLength)

                                        End Select
                                    Next
                                End If
                            End If
                        End If

                        ' A single direct match returns True after writing, whereas a row chosen
                        ' in the dialog below returns False.
                        PF_POSTALSUPPOT = True
                        Exit Function

                    Case Else

                        '郵便番号サポートSELECT
                        Using PL_DIALOG As New dRPostalAddressSelect() With {.CS_TBL = BasConst.PD_DATATABLE_POST.Copy(), .StartPosition = FormStartPosition.CenterParent, .CS_OPT = ""}

                        ' Several rows share the code, so the user picks one. Its fields are read
                        ' from the original table and handled exactly as for a single match.
                        If PL_DIALOG.ShowDialog() = DialogResult.Yes Then
                            Dim PL_ROW As Integer = PL_DIALOG.CS_SELECT_ROWINDEX

                            PL_ADR1 = BasConst.PD_DATATABLE_POST.Rows(PL_ROW).Item("ADR1").ToString
                            PL_ADR2 = BasConst.PD_DATATABLE_POST.Rows(PL_ROW).Item("ADR2").ToString
                            PL_ADR3 = BasConst.PD_DATATABLE_POST.Rows(PL_ROW).Item("ADR3").ToString

                            '会社名は2020/02/14時点だとSYANMで固定
                            If PF_DATATABLE_FIELDCHECK("SYANM", BasConst.PD_DATATABLE_POST) Then
                                If "" = BasConst.PD_DATATABLE_POST.Rows(PL_ROW).Item("SYANM").ToString Then
                                    PL_ADR4 = ""
                                    PL_SYANM = ""
                                Else
                                    PL_ADR4 = BasConst.PD_DATATABLE_POST.Rows(PL_ROW).Item("ADR4").ToString
                                    PL_SYANM = BasConst.PD_DATATABLE_POST.Rows(PL_ROW).Item("SYANM").ToString
                                End If
                            Else
                                PL_ADR4 = ""
                                PL_SYANM = ""
                            End If

                            BasConst.PD_SYSTEM_SETTING.sYbAdCk = PL_ADR2 & PL_ADR3

                            PL_POSTAL_TEMP = setTextBox.Text

                            If PL_POSTAL_TEMP <> vbNullString Then

                                Select Case setSyori.Substring(0, 1)
                                    Case "0"
                                        If PL_POSTAL_TEMP.IndexOf(PL_ADR1 & PL_ADR2 & PL_ADR3) > -1 Then
                                            Return False
                                        End If
                                    Case Else
                                        If PL_POSTAL_TEMP.IndexOf(PL_ADR2 & PL_ADR3) > -1 Then
                                            Return False
                                        End If
                                End Select
                            End If

                            Select Case setSyori.Substring(0, 1)
                                Case "1"
                                    setTextBox.Text = PL_ADR2 & PL_ADR3
                                Case Else
                                    setTextBox.Text = PL_ADR1 & PL_ADR2 & PL_ADR3
                            End Select

                            If "" <> PL_SYANM Then
                                If opBox IsNot Nothing Then
                                    If opBox.Length > 0 Then

                                        For I = 0 To opBox.Length - 1
                                            If opBox(I) Is Nothing Then Continue For

                                            Select Case I
                                                Case 0
                                                    opBox(I).Text = PF_STRINGMID(PL_ADR4, 1, opBox(I).MaxByteLength)

                                                Case 1
                                                    opBox(I).Text = PF_STRINGMID(PL_SYANM, 1, opBox(I).MaxByteLength)
                                                    PL_SYANM = PF_STRINGMID(PL_SYANM, opBox(I).MaxByteLength + 1, 255)

                                                Case 2
                                                    opBox(I).Text = PF_STRINGMID(PL_SYANM, 1, opBox(I).MaxByteLength)

                                            End Select
                                        Next
                                    End If
                                End If
                            End If

                            PF_POSTALSUPPOT = False
                            Exit Function
                        Else
                            ' Cancelling the dialog returns True and writes nothing.
                            Return True
                        End If
                        End Using
                End Select

            Catch ex As Exception

                ' メッセージを変更        '20200818_1
                PL_XML = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sErrMessageXML _
                                                                  , "ErrMessage" _
                                                                  , "MsgBox" & basXML.PF_XMLSTRING_INDEX("PostalSupportErrCode"))
                ' Same message handling as the address search, but using the postal-code error
                ' entry.
                MsgBox(PL_XML.sMSGTEXT & Err.Description, PL_XML.sMSGSTYLE, PL_XML.sMSGTITLE)

            End Try

        End If


    End Function

End Module
