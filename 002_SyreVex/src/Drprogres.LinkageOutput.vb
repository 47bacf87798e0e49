' Writes linkage text files from the print data. Each routine reads one SWDataLinkage settings row
' and its SWDataLinkageField rows. From these it builds a header line of field names and a body
' line of print values, then writes them to the configured path. Slinkageoutsingle handles only
' the row at PD_SYORI.sCurrentRow of PD_DATATABLE_PRINT, while Slinkageoutall walks every row of
' that table and tracks which files it has already written. Both choose a fixed-width or delimited
' layout, Shift_JIS or UTF-16, and an optional timestamp prefix for the file name, then wait out
' the configured alert time before closing the form with DialogResult.OK.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.Encoding

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

#Region "連携出力 追加 ver3.1.0.27"
#Region "連携出力 個別"
    ''' <summary>
    ''' Produces one output line for the print row at PD_SYORI.sCurrentRow using linkage setting
    ''' iIdx, then closes and disposes the form on every path, including a failed settings read. The
    ''' header line is always built, because whether it is written depends on the file state checked
    ''' only at the end.
    ''' </summary>
    Private Sub Slinkageoutsingle(ByVal iIdx As Integer)
        ' Repaints the form before the blocking work, since the whole build, write and wait run on
        ' the UI thread without returning to the message loop.
        Me.Refresh()
        Dim sdaSWDataLinkage As OleDbDataAdapter
        Dim sdtSWDataLinkage As New DataTable
        Dim sSWDataLinkage_No As Integer
        Dim sSWDataLinkage_Delimiter, sSWDataLinkage_Indication, sSWDataLinkage_Path As String
        Dim bSWDataLinkage_Header, bSWDataLinkage_Writing, bSWDataLinkage_Code, bSWDataLinkage_TimeStamp, bSWDataLinkage_Type As Byte
        Dim iSWDataLinkage_TimeStampField As Integer
        ' Nothing sets the Date to Date.MinValue, which the code later treats as "no timestamp
        ' taken from the row".
        Dim sfSWDataLinkage_TimeStamp As Date = Nothing
        Dim fSWDataLinkage_AlertTime As Single
        Dim sdaSWDataLinkageField As OleDbDataAdapter
        Dim sdtSWDataLinkageField As New DataTable
        Dim sw As Stopwatch
        Dim sLine_Header, sLine_Body As String
        Dim iSeq As Integer
        Dim sVal As String
        Dim iRecord As Integer
        Try
            ' Rows(0) below assumes the query found a setting for iIdx. If none exists, the
            ' indexing throws, and the catch shows the settings error and jumps to EndSeq without
            ' writing anything.
            PD_SQLWORK = "Select * From SWDataLinkage Where LinkageNo = " & iIdx.ToString
            sdaSWDataLinkage = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            sdaSWDataLinkage.Fill(sdtSWDataLinkage)
            sSWDataLinkage_No = CInt(sdtSWDataLinkage.Rows(0).Item("LinkageNo"))

            ' The stored code picks the field separator: "2" gives a tab, "1" a semicolon, and
            ' anything else, including an empty or unknown value, a comma.
            Select Case sdtSWDataLinkage.Rows(0).Item("LinkageFieldDelimiter").ToString
                Case "2"
                    sSWDataLinkage_Delimiter = vbTab
                Case "1"
                    sSWDataLinkage_Delimiter = ";"
                Case Else
                    sSWDataLinkage_Delimiter = ","
            End Select
            ' The quote wrapped around each delimited value: "1" gives a single quote, "2" no
            ' quote at all, and anything else a double quote.
            Select Case sdtSWDataLinkage.Rows(0).Item("LinkageTextDelimiter").ToString
                Case "1"
                    sSWDataLinkage_Indication = "'"
                Case "2"
                    sSWDataLinkage_Indication = ""
                Case Else
                    sSWDataLinkage_Indication = Chr(34)
            End Select
            sSWDataLinkage_Path = sdtSWDataLinkage.Rows(0).Item("LinkagePath").ToString
            ' These byte settings are later tested only against exact values. Header 0 means no
            ' header, Writing 0 means append, Code 1 means UTF-16, TimeStamp 1 or 2 adds a prefix,
            ' and Type 0 means fixed width. Any other number takes the other branch of each test.
            bSWDataLinkage_Header = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageHeader"))
            bSWDataLinkage_Writing = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageWriting"))
            bSWDataLinkage_Code = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageCode"))
            bSWDataLinkage_TimeStamp = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageTimeStamp"))
            bSWDataLinkage_Type = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageType"))
            ' A value of -1 means no print column supplies the file-name timestamp. Otherwise it
            ' is the number of an F column, formatted to three digits later, so 7 reads column
            ' F007.
            iSWDataLinkage_TimeStampField = CInt(sdtSWDataLinkage.Rows(0).Item("LinkageTimeStampField"))
            ' LinkageAlertTime is stored in seconds and converted here to milliseconds for the
            ' Stopwatch comparison at the end, so 1.5 becomes 1500.
            fSWDataLinkage_AlertTime = CSng(sdtSWDataLinkage.Rows(0).Item("LinkageAlertTime")) * 1000

            ' Sorting by LinkageOrder fixes the column order of the header and of every body line,
            ' since both loops walk this table by index.
            PD_SQLWORK = "Select * From SWDataLinkageField Where LinkageNo = " & iIdx.ToString & " Order By LinkageOrder"
            sdaSWDataLinkageField = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            sdaSWDataLinkageField.Fill(sdtSWDataLinkageField)
            sdaSWDataLinkageField.Dispose()
        Catch ex As Exception
            ' A failure reading either table shows the raw exception text and then the localized
            ' ErrLinkageSetting message, and skips to EndSeq so no file is touched.
            MsgBox("Slinkageoutsingle/SwDataLinkage取得エラー" & vbCrLf & ex.Message)
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrLinkageSetting"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            GoTo EndSeq
        End Try
        ' The Stopwatch starts after the settings are loaded, so the minimum wait at the end
        ' includes the time spent building and writing the line.
        sw = New Stopwatch
        sw.Start()
        sLine_Header = ""
        iSeq = 0
        iRecord = 0
        ' Type 0 is the fixed-width layout: each field name goes through PF_LINKAGECUT with its
        ' LinkageDigit count, and names are joined with no separator. Any other type builds a
        ' delimited header with separators only between names, so fields A, B and C give
        ' "A","B","C" under the default settings.
        If bSWDataLinkage_Type = 0 Then
            For i As Integer = 0 To sdtSWDataLinkageField.Rows.Count - 1
                sLine_Header = sLine_Header & PF_LINKAGECUT(sdtSWDataLinkageField.Rows(i).Item("LinkageField").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
            Next
        Else
            For i As Integer = 0 To sdtSWDataLinkageField.Rows.Count - 1
                If 0 < i Then
                    sLine_Header = sLine_Header & sSWDataLinkage_Delimiter
                End If
                sLine_Header = sLine_Header & sSWDataLinkage_Indication & sdtSWDataLinkageField.Rows(i).Item("LinkageField").ToString & sSWDataLinkage_Indication
            Next
        End If

        Try
            ' The With block makes the .Item calls below read the single print row at
            ' PD_SYORI.sCurrentRow.
            With PD_DATATABLE_PRINT.Rows(PD_SYORI.sCurrentRow)
                sLine_Body = ""
                ' A configured, non-empty timestamp column becomes the file-name timestamp. An
                ' empty one leaves Date.MinValue, so the current time is used later. A value that
                ' cannot convert to Date throws and is reported as a save error.
                If Not -1 = iSWDataLinkage_TimeStampField Then
                    If Not "" = .Item("F" & iSWDataLinkage_TimeStampField.ToString("000")).ToString Then
                        sfSWDataLinkage_TimeStamp = .Item("F" & iSWDataLinkage_TimeStampField.ToString("000"))
                    End If
                End If
                ' Only KuwakeNo is checked. When it exists, codes 511 to 515 also read PrintNo,
                ' Kugiri, YamatoCode and KuwakeKubun from the same row, so all five columns must
                ' be present together.
                Dim Kuwake As Boolean = .Table.Columns.Contains("KuwakeNo")
                If bSWDataLinkage_Type = 0 Then
                    For i As Integer = 0 To sdtSWDataLinkageField.Rows.Count - 1
                        ' Per-field LinkageType: 0 writes blanks, 1 the literal LinkageValue, 2 a
                        ' print column named by LinkageValue, and 3 a value computed by
                        ' PF_PRINTOPTIONCALCU. Any other type adds nothing to the line.
                        Select Case CByte(sdtSWDataLinkageField.Rows(i).Item("LinkageType"))
                            Case 0
                                ' Blanks of the field's width keep later fields at their
                                ' positions; a LinkageDigit of 4 adds four spaces.
                                sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                            Case 1
                                sLine_Body = sLine_Body & PF_LINKAGECUT(sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                            Case 2
                                ' The length of LinkageValue selects the source. Five characters
                                ' name a column of the current print row, ten characters name a
                                ' column of a numbered PD_DATALINE_PRINT line, and any other
                                ' length yields blanks.
                                Select Case sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Length
                                    Case 5
                                        ' Substring(1, 3) takes the second to fourth characters as
                                        ' the column number. A value such as "x012x" gives iSeq 12
                                        ' and falls to Case Else, reading F012, while "000" and
                                        ' "501" map to D_No and W_No instead.
                                        sVal = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(1, 3)
                                        ' A non-numeric column number fails TryParse and is
                                        ' replaced by LinkageDigit blanks, so the fixed layout
                                        ' keeps its width.
                                        If Integer.TryParse(sVal, iSeq) Then
                                            Select Case iSeq
                                                Case 0
                                                    sLine_Body = sLine_Body & PF_LINKAGECUT(.Item("D_No").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                Case 501
                                                    sLine_Body = sLine_Body & PF_LINKAGECUT(.Item("W_No").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                Case 511
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & PF_LINKAGECUT(.Item("KuwakeNo").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                    Else
                                                        ' Without a KuwakeNo column these codes fill the
                                                        ' field with blanks of its width rather than failing
                                                        ' on a missing column.
                                                        sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                    End If
                                                Case 512
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & PF_LINKAGECUT(.Item("PrintNo").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                    Else
                                                        sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                    End If
                                                Case 513
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & PF_LINKAGECUT(.Item("Kugiri").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                    Else
                                                        sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                    End If
                                                Case 514
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & PF_LINKAGECUT(.Item("YamatoCode").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                    Else
                                                        sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                    End If
                                                Case 515
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & PF_LINKAGECUT(.Item("KuwakeKubun").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                    Else
                                                        sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                    End If
                                                Case Else
                                                    ' The column name is built from sVal, not iSeq, so
                                                    ' leading zeros are kept, giving "F012" rather than
                                                    ' "F12".
                                                    sLine_Body = sLine_Body & PF_LINKAGECUT(.Item("F" & sVal).ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                            End Select
                                        Else
                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                        End If

                                    Case 10
                                        ' A ten-character value holds the column number in
                                        ' characters 1 to 3 and a line number in characters 6 to
                                        ' 8. For example, digits "012" and "003" read column F012
                                        ' of the third PD_DATALINE_PRINT row.
                                        sVal = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(1, 3)
                                        Dim sLine As String = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(6, 3)
                                        If Integer.TryParse(sLine, iRecord) Then
                                            If Integer.TryParse(sVal, iSeq) Then
                                                ' Codes 0, 501 and 511 to 515 name print-row
                                                ' columns, which detail lines do not carry, so in
                                                ' this form they produce blanks instead of a lookup.
                                                Select Case iSeq
                                                    Case 0
                                                        sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                    Case 501
                                                        sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                    Case 511 To 515
                                                        sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                    Case Else
                                                        ' The line number counts from 1, hence iRecord - 1,
                                                        ' so "001" reads Rows(0).
                                                        sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATALINE_PRINT.Rows(iRecord - 1).Item("F" & sVal).ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                End Select
                                            Else
                                                sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                            End If
                                        Else
                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                        End If
                                    Case Else
                                        sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                End Select
                            Case 3
                                sVal = ""
                                ' PF_PRINTOPTIONCALCU starts from an empty string and receives
                                ' LinkageValue; its result is then cut to LinkageDigit like any
                                ' other value.
                                sVal = PF_PRINTOPTIONCALCU(sVal, sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString, 1, 1, 0, 0)
                                sLine_Body = sLine_Body & PF_LINKAGECUT(sVal, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                        End Select
                    Next
                Else
                    ' The separator is added before every field after the first, even when the
                    ' field adds nothing. Every body line therefore has as many separators as the
                    ' header.
                    For i As Integer = 0 To sdtSWDataLinkageField.Rows.Count - 1
                        If 0 < i Then
                            sLine_Body = sLine_Body & sSWDataLinkage_Delimiter
                        End If
                        Select Case CByte(sdtSWDataLinkageField.Rows(i).Item("LinkageType"))
                            ' Type 0 adds nothing here, leaving an empty, unquoted field between
                            ' separators.
                            Case 0
                            Case 1
                                sLine_Body = sLine_Body & sSWDataLinkage_Indication & sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString & sSWDataLinkage_Indication
                            Case 2
                                Select Case sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Length
                                    Case 5
                                        sVal = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(1, 3)
                                        ' Unlike the fixed layout, a non-numeric column number
                                        ' here adds nothing, not even the quote characters.
                                        If Integer.TryParse(sVal, iSeq) Then
                                            Select Case iSeq
                                                Case 0
                                                    sLine_Body = sLine_Body & sSWDataLinkage_Indication & .Item("D_No").ToString & sSWDataLinkage_Indication
                                                Case 501
                                                    sLine_Body = sLine_Body & sSWDataLinkage_Indication & .Item("W_No").ToString & sSWDataLinkage_Indication
                                                Case 511
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & .Item("KuwakeNo").ToString & sSWDataLinkage_Indication
                                                    Else
                                                        ' Without a KuwakeNo column these codes write an
                                                        ' empty quoted value, which is two double quotes
                                                        ' with the default quote setting.
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                    End If
                                                Case 512
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & .Item("PrintNo").ToString & sSWDataLinkage_Indication
                                                    Else
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                    End If
                                                Case 513
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & .Item("Kugiri").ToString & sSWDataLinkage_Indication
                                                    Else
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                    End If
                                                Case 514
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & .Item("YamatoCode").ToString & sSWDataLinkage_Indication
                                                    Else
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                    End If
                                                Case 515
                                                    If Kuwake Then
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & .Item("KuwakeKubun").ToString & sSWDataLinkage_Indication
                                                    Else
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                    End If
                                                Case Else
                                                    sLine_Body = sLine_Body & sSWDataLinkage_Indication & .Item("F" & sVal).ToString & sSWDataLinkage_Indication
                                            End Select
                                        End If
                                    Case 10
                                        sVal = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(1, 3)
                                        Dim sLine As String = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(6, 3)
                                        If Integer.TryParse(sLine, iRecord) Then
                                            If Integer.TryParse(sVal, iSeq) Then
                                                ' In this form the print-row codes add nothing,
                                                ' leaving the field empty between separators.
                                                Select Case iSeq
                                                    Case 0
                                                    Case 501
                                                    Case 511 To 515
                                                    Case Else
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATALINE_PRINT.Rows(iRecord - 1).Item("F" & sVal).ToString & sSWDataLinkage_Indication
                                                End Select
                                            End If
                                        End If
                                End Select
                            Case 3
                                sVal = ""
                                sVal = PF_PRINTOPTIONCALCU(sVal, sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString, 1, 1, 0, 0)
                                ' The computed option value is quoted like a literal value.
                                sLine_Body = sLine_Body & sSWDataLinkage_Indication & sVal & sSWDataLinkage_Indication
                        End Select
                    Next
                End If
                ' Shift_JIS is the default encoding; only LinkageCode 1 switches to UTF-16.
                Dim Sencode As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
                If 1 = bSWDataLinkage_Code Then
                    Sencode = System.Text.Encoding.GetEncoding("utf-16")
                End If
                Dim sFilename As String

                ' Date.MinValue means no timestamp came from the row, so the current time is used
                ' instead.
                If Date.MinValue = sfSWDataLinkage_TimeStamp Then
                    sfSWDataLinkage_TimeStamp = Now
                End If
                ' Timestamp mode 1 puts the date as yyyyMMdd in front of the file name, and mode 2
                ' uses yyyyMMddHHmmss, keeping the directory. So "out\link.csv" under mode 1
                ' becomes "out\" plus eight date digits plus "link.csv". Other modes use
                ' LinkagePath unchanged.
                sFilename = sSWDataLinkage_Path
                Select Case bSWDataLinkage_TimeStamp
                    Case 1
                        sFilename = Path.GetDirectoryName(sFilename) & "\" & sfSWDataLinkage_TimeStamp.ToString("yyyyMMdd") & Path.GetFileName(sFilename)
                    Case 2
                        sFilename = Path.GetDirectoryName(sFilename) & "\" & sfSWDataLinkage_TimeStamp.ToString("yyyyMMddHHmmss") & Path.GetFileName(sFilename)
                End Select

                ' In append mode the header is written only if the file does not exist yet and the
                ' header option is on. Repeated runs therefore add one body line each under a
                ' single header.
                If bSWDataLinkage_Writing = 0 Then
                    If File.Exists(sFilename) Then
                        bSWDataLinkage_Header = 0
                    End If
                    If bSWDataLinkage_Header = 0 Then
                        File.AppendAllText(sFilename, sLine_Body & vbCrLf, Sencode)
                    Else
                        File.AppendAllText(sFilename, sLine_Header & vbCrLf, Sencode)
                        File.AppendAllText(sFilename, sLine_Body & vbCrLf, Sencode)
                    End If
                Else
                    ' Any other writing mode replaces the file's contents, leaving only this run's
                    ' header and line.
                    If bSWDataLinkage_Header = 0 Then
                        File.WriteAllText(sFilename, sLine_Body & vbCrLf, Sencode)
                    Else
                        File.WriteAllText(sFilename, sLine_Header & vbCrLf, Sencode)
                        ' WriteAllText has just replaced the file with the header, so the body
                        ' must be appended after it rather than written again.
                        File.AppendAllText(sFilename, sLine_Body & vbCrLf, Sencode)
                    End If
                End If
            End With
        Catch ex As Exception
            MsgBox("Slinkageoutsingle/LinkageText書き出しエラー" & vbCrLf & ex.Message)
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrLinkageSave"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
        ' Holds the form until the alert time has elapsed since the Stopwatch started. This wait
        ' also runs after a write error, but the settings-error jump to EndSeq skips it.
        While Not sw.ElapsedMilliseconds > fSWDataLinkage_AlertTime
            '空処理
        End While
        sw.Stop()
' Both the normal path and the settings-error jump end here, so the caller always gets
' DialogResult.OK, whether or not a file was written.
EndSeq:
        Me.Cursor = Cursors.Default
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        ' The form disposes itself right after closing, so nothing on it may be used once these
        ' calls return.
        Me.Dispose()
    End Sub
#End Region
#Region "連携出力 Rev"
    ''' <summary>
    ''' Writes one output line per row of PD_DATATABLE_PRINT with linkage setting iIdx, building
    ''' each line exactly as Slinkageoutsingle does. Each row gets its own file name from its
    ''' timestamp, and overwrite mode replaces each file only once per run, so earlier rows are not
    ''' lost.
    ''' </summary>
    Private Sub Slinkageoutall(ByVal iIdx As Integer)
        Me.Refresh()
        Dim sdaSWDataLinkage As OleDbDataAdapter
        Dim sdtSWDataLinkage As New DataTable
        Dim sSWDataLinkage_No As Integer
        Dim sSWDataLinkage_Delimiter, sSWDataLinkage_Indication, sSWDataLinkage_Path As String
        Dim bSWDataLinkage_Header, bSWDataLinkage_Writing, bSWDataLinkage_Code, bSWDataLinkage_TimeStamp, bSWDataLinkage_Type As Byte
        Dim iSWDataLinkage_TimeStampField As Integer
        ' Without an initializer this Date starts at Date.MinValue, the same "no timestamp" marker
        ' the single-row routine sets explicitly.
        Dim sfSWDataLinkage_TimeStamp As Date
        Dim fSWDataLinkage_AlertTime As Single
        Dim sdaSWDataLinkageField As OleDbDataAdapter
        Dim sdtSWDataLinkageField As New DataTable
        Dim sw As Stopwatch
        Dim sLine_Header, sLine_Body As String
        Dim iSeq As Integer
        Dim sVal As String
        Dim iRecord As Integer
        Dim sFilename As String
        Dim iCount As Integer
        Try
            PD_SQLWORK = "Select * From SWDataLinkage Where LinkageNo = " & iIdx.ToString
            sdaSWDataLinkage = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            sdaSWDataLinkage.Fill(sdtSWDataLinkage)
            sSWDataLinkage_No = CInt(sdtSWDataLinkage.Rows(0).Item("LinkageNo"))

            Select Case sdtSWDataLinkage.Rows(0).Item("LinkageFieldDelimiter").ToString
                Case "2"
                    sSWDataLinkage_Delimiter = vbTab
                Case "1"
                    sSWDataLinkage_Delimiter = ";"
                Case Else
                    sSWDataLinkage_Delimiter = ","
            End Select
            Select Case sdtSWDataLinkage.Rows(0).Item("LinkageTextDelimiter").ToString
                Case "1"
                    sSWDataLinkage_Indication = "'"
                Case "2"
                    sSWDataLinkage_Indication = ""
                Case Else
                    sSWDataLinkage_Indication = Chr(34)
            End Select
            sSWDataLinkage_Path = sdtSWDataLinkage.Rows(0).Item("LinkagePath").ToString
            bSWDataLinkage_Header = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageHeader"))
            bSWDataLinkage_Writing = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageWriting"))
            bSWDataLinkage_Code = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageCode"))
            bSWDataLinkage_TimeStamp = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageTimeStamp"))
            bSWDataLinkage_Type = CByte(sdtSWDataLinkage.Rows(0).Item("LinkageType"))
            iSWDataLinkage_TimeStampField = CInt(sdtSWDataLinkage.Rows(0).Item("LinkageTimeStampField"))
            fSWDataLinkage_AlertTime = CSng(sdtSWDataLinkage.Rows(0).Item("LinkageAlertTime")) * 1000

            PD_SQLWORK = "Select * From SWDataLinkageField Where LinkageNo = " & iIdx.ToString & " Order By LinkageOrder"
            sdaSWDataLinkageField = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
            sdaSWDataLinkageField.Fill(sdtSWDataLinkageField)
            sdaSWDataLinkageField.Dispose()
        Catch ex As Exception
            ' Unlike Slinkageoutsingle, only the localized ErrLinkageSetting message is shown; the
            ' raw exception text is not.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrLinkageSetting"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            GoTo EndSeq
        End Try
        ' The Stopwatch starts before the row loop, so the final wait counts the time taken for
        ' all rows together.
        sw = New Stopwatch
        sw.Start()
        sLine_Header = ""
        iSeq = 0
        iRecord = 0
        iCount = 0
        ' The header is built once and reused for every file the loop writes.
        If bSWDataLinkage_Type = 0 Then
            For i As Integer = 0 To sdtSWDataLinkageField.Rows.Count - 1
                sLine_Header = sLine_Header & PF_LINKAGECUT(sdtSWDataLinkageField.Rows(i).Item("LinkageField").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
            Next
        Else
            For i As Integer = 0 To sdtSWDataLinkageField.Rows.Count - 1
                If 0 < i Then
                    sLine_Header = sLine_Header & sSWDataLinkage_Delimiter
                End If
                sLine_Header = sLine_Header & sSWDataLinkage_Indication & sdtSWDataLinkageField.Rows(i).Item("LinkageField").ToString & sSWDataLinkage_Indication
            Next
        End If


        Try
            ' The encoding is chosen once, outside the row loop, so every file in this run uses
            ' the same one.
            Dim Sencode As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
            If 1 = bSWDataLinkage_Code Then
                Sencode = System.Text.Encoding.GetEncoding("utf-16")
            End If
            ' The column check is made once, because every row shares the table's columns.
            Dim Kuwake As Boolean = PD_DATATABLE_PRINT.Columns.Contains("KuwakeNo")
            ' File names already written in this run.
            Dim hWritten As New System.Collections.Generic.HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' Each row builds its own body and file name, so rows can land in different files when
            ' the timestamp mode is on and the timestamp column differs between rows.
            For Each PD_DATAROW_PRINT In PD_DATATABLE_PRINT.Rows
                With PD_DATAROW_PRINT
                    sLine_Body = ""
                    ' The timestamp is refreshed only when this row's column is configured and
                    ' non-empty.
                    If Not -1 = iSWDataLinkage_TimeStampField Then
                        If Not "" = .Item("F" & iSWDataLinkage_TimeStampField.ToString("000")).ToString Then
                            sfSWDataLinkage_TimeStamp = .Item("F" & iSWDataLinkage_TimeStampField.ToString("000"))
                        End If
                    End If
                    If bSWDataLinkage_Type = 0 Then
                        For i As Integer = 0 To sdtSWDataLinkageField.Rows.Count - 1
                            Select Case CByte(sdtSWDataLinkageField.Rows(i).Item("LinkageType"))
                                Case 0
                                    sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                Case 1
                                    sLine_Body = sLine_Body & PF_LINKAGECUT(sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                Case 2
                                    Select Case sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Length
                                        Case 5
                                            sVal = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(1, 3)
                                            If Integer.TryParse(sVal, iSeq) Then
                                                Select Case iSeq
                                                    Case 0
                                                        sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATAROW_PRINT.Item("D_No").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                    Case 501
                                                        sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATAROW_PRINT.Item("W_No").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                    Case 511
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATAROW_PRINT.Item("KuwakeNo").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                        Else
                                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                        End If
                                                    Case 512
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATAROW_PRINT.Item("PrintNo").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                        Else
                                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                        End If
                                                    Case 513
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATAROW_PRINT.Item("Kugiri").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                        Else
                                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                        End If
                                                    Case 514
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATAROW_PRINT.Item("YamatoCode").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                        Else
                                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                        End If
                                                    Case 515
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATAROW_PRINT.Item("KuwakeKubun").ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                        Else
                                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                        End If
                                                    Case Else
                                                        sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATAROW_PRINT.Item("F" & sVal).ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                End Select
                                            Else
                                                sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                            End If
                                        Case 10
                                            sVal = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(1, 3)
                                            Dim sLine As String = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(6, 3)
                                            If Integer.TryParse(sLine, iRecord) Then
                                                If Integer.TryParse(sVal, iSeq) Then
                                                    Select Case iSeq
                                                        Case 0
                                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                        Case 501
                                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                        Case 511 To 515
                                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                        Case Else
                                                            ' The line number comes from the field setting, not
                                                            ' from the print row, so every print row reads the
                                                            ' same PD_DATALINE_PRINT line here.
                                                            sLine_Body = sLine_Body & PF_LINKAGECUT(PD_DATALINE_PRINT.Rows(iRecord - 1).Item("F" & sVal).ToString, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                                                    End Select
                                                Else
                                                    sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                                End If
                                            Else
                                                sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                            End If
                                        Case Else
                                            sLine_Body = sLine_Body & Space(CInt(sdtSWDataLinkageField.Rows(i).Item("LinkageDigit")))
                                    End Select
                                Case 3
                                    sVal = ""
                                    sVal = PF_PRINTOPTIONCALCU(sVal, sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString, 1, 1, 0, 0)
                                    sLine_Body = sLine_Body & PF_LINKAGECUT(sVal, sdtSWDataLinkageField.Rows(i).Item("LinkageDigit"))
                            End Select
                        Next
                    Else
                        For i As Integer = 0 To sdtSWDataLinkageField.Rows.Count - 1
                            If 0 < i Then
                                sLine_Body = sLine_Body & sSWDataLinkage_Delimiter
                            End If
                            Select Case CByte(sdtSWDataLinkageField.Rows(i).Item("LinkageType"))
                                Case 0
                                Case 1
                                    sLine_Body = sLine_Body & sSWDataLinkage_Indication & sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString & sSWDataLinkage_Indication
                                Case 2
                                    Select Case sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Length
                                        Case 5
                                            sVal = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(1, 3)
                                            If Integer.TryParse(sVal, iSeq) Then
                                                Select Case iSeq
                                                    Case 0
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATAROW_PRINT.Item("D_No").ToString & sSWDataLinkage_Indication
                                                    Case 501
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATAROW_PRINT.Item("W_No").ToString & sSWDataLinkage_Indication
                                                    Case 511
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATAROW_PRINT.Item("KuwakeNo").ToString & sSWDataLinkage_Indication
                                                        Else
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                        End If
                                                    Case 512
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATAROW_PRINT.Item("PrintNo").ToString & sSWDataLinkage_Indication
                                                        Else
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                        End If
                                                    Case 513
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATAROW_PRINT.Item("Kugiri").ToString & sSWDataLinkage_Indication
                                                        Else
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                        End If
                                                    Case 514
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATAROW_PRINT.Item("YamatoCode").ToString & sSWDataLinkage_Indication
                                                        Else
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                        End If
                                                    Case 515
                                                        If Kuwake Then
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATAROW_PRINT.Item("KuwakeKubun").ToString & sSWDataLinkage_Indication
                                                        Else
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & sSWDataLinkage_Indication
                                                        End If
                                                    Case Else
                                                        sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATAROW_PRINT.Item("F" & sVal).ToString & sSWDataLinkage_Indication
                                                End Select
                                            End If
                                        Case 10
                                            sVal = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(1, 3)
                                            Dim sLine As String = sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString.Substring(6, 3)
                                            If Integer.TryParse(sLine, iRecord) Then
                                                If Integer.TryParse(sVal, iSeq) Then
                                                    Select Case iSeq
                                                        Case 0
                                                        Case 501
                                                        Case 511 To 515
                                                        Case Else
                                                            sLine_Body = sLine_Body & sSWDataLinkage_Indication & PD_DATALINE_PRINT.Rows(iRecord - 1).Item("F" & sVal).ToString & sSWDataLinkage_Indication
                                                    End Select
                                                End If
                                            End If
                                    End Select
                                Case 3
                                    sVal = ""
                                    sVal = PF_PRINTOPTIONCALCU(sVal, sdtSWDataLinkageField.Rows(i).Item("LinkageValue").ToString, 1, 1, 0, 0)
                                    sLine_Body = sLine_Body & sSWDataLinkage_Indication & sVal & sSWDataLinkage_Indication
                            End Select
                        Next
                        iCount = iCount + 1
                    End If
                    ' The timestamp is not reset per row. A row with an empty timestamp column
                    ' keeps the value of the previous row, or the current time taken for the first
                    ' such row.
                    If Date.MinValue = sfSWDataLinkage_TimeStamp Then
                        sfSWDataLinkage_TimeStamp = Now
                    End If
                    sFilename = sSWDataLinkage_Path
                    Select Case bSWDataLinkage_TimeStamp
                        Case 1
                            sFilename = Path.GetDirectoryName(sFilename) & "\" & sfSWDataLinkage_TimeStamp.ToString("yyyyMMdd") & Path.GetFileName(sFilename)
                        Case 2
                            sFilename = Path.GetDirectoryName(sFilename) & "\" & sfSWDataLinkage_TimeStamp.ToString("yyyyMMddHHmmss") & Path.GetFileName(sFilename)
                    End Select
                    ' The header is skipped only for the row whose file already exists. A row
                    ' whose timestamp gives a new file name writes a header to that file.
                    If bSWDataLinkage_Writing = 0 Then
                        ' The header setting is copied per row. Clearing bSWDataLinkage_Header
                        ' itself, as the single-row routine does, would suppress the header for
                        ' every later file too.
                        Dim bHeader As Byte = bSWDataLinkage_Header
                        If File.Exists(sFilename) Then
                            bHeader = 0
                        End If
                        If bHeader = 0 Then
                            File.AppendAllText(sFilename, sLine_Body & vbCrLf, Sencode)
                        Else
                            File.AppendAllText(sFilename, sLine_Header & vbCrLf, Sencode)
                            File.AppendAllText(sFilename, sLine_Body & vbCrLf, Sencode)
                        End If
                    Else
                        ' In overwrite mode the first row for a file name replaces the file's
                        ' contents, header included. Later rows for the same file name are
                        ' appended after it.
                        If Not hWritten.Add(sFilename) Then
                            File.AppendAllText(sFilename, sLine_Body & vbCrLf, Sencode)
                        ElseIf bSWDataLinkage_Header = 0 Then
                            File.WriteAllText(sFilename, sLine_Body & vbCrLf, Sencode)
                        Else
                            File.WriteAllText(sFilename, sLine_Header & vbCrLf, Sencode)
                            File.AppendAllText(sFilename, sLine_Body & vbCrLf, Sencode)
                        End If
                    End If
                End With
            Next
        Catch ex As Exception
            ' An error on one row stops the remaining rows; lines already written for earlier rows
            ' stay in their files, and only the localized ErrLinkageSave message is shown.
            PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "MsgBox" & PF_XMLSTRING_INDEX("ErrLinkageSave"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
        ' Holds the form until the alert time has passed. When writing all rows already took
        ' longer than that, the loop exits at once.
        While Not sw.ElapsedMilliseconds > fSWDataLinkage_AlertTime
            '空処理
        End While
        sw.Stop()
' Both normal completion and a settings-read failure arrive here, so the caller always gets
' DialogResult.OK, and the form is then closed and disposed.
EndSeq:
        Me.Cursor = Cursors.Default
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub
#End Region
#End Region
End Class
