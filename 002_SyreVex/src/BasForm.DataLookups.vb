' Builds lookup tables for reference fields, finds DMData records whose key fields duplicate the
' record being edited, and fills one field from a lookup on others. PF_REFERENCE_TABLE chooses its
' query from a coded setting string. PF_OVERLAP_GRID and PF_OVERLAP_CARD collect the current
' record's key values from a grid, a form or the work table and turn them into a WHERE clause.
' Both then run that clause through PF_OVERLAP_ADAPTER. Key definitions come from PD_ROWOVERLAP,
' and the loop bound IEnd_i is module state shared with PF_POSTALBARSET, which brackets each call
' to basKeisan.PF_YBCODERET by opening and closing PDCONNECTION_POST.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

Partial Module BasForm

    ''' <summary>
    ''' StrSet is a coded string: the first two characters pick the source, characters 2-4 hold a
    ''' list or table number, and characters 5-7 hold a column count. For example, "参照012005" reads
    ''' list 12 with columns DSF_001 to DSF_005. Returns Nothing when the count is not numeric, and
    ''' an empty table for "外部" or any unknown prefix.
    ''' </summary>
    Function PF_REFERENCE_TABLE(ByVal StrSet As String) As DataTable
        Dim strField As String = vbNullString
        Dim tDT As New DataTable
        Dim tOC As OleDbConnection
        Dim tDA As OleDbDataAdapter
        Dim iFieldEndNo As Integer
        ' The string is padded to 9 characters so a short setting string gives a non-numeric
        ' slice, and the function returns Nothing instead of reading past the end.
        If Not IsNumeric(StrSet.PadRight(9).Substring(5, 3)) Then
            Return Nothing
        End If
        iFieldEndNo = CInt(StrSet.PadRight(9).Substring(5, 3))
        Select Case StrSet.Substring(0, 2)
            Case "参照" '級数参照
                Try
                    ' Builds a comma-separated column list DSF_001..DSF_n; the comma goes in
                    ' before every column except the first.
                    For I = 1 To iFieldEndNo
                        If Not strField = vbNullString Then
                            strField = strField & ","
                        End If
                        strField &= "DSF_" & I.ToString("000")
                    Next
                    strField = "SELECT " & strField & " FROM SHFDataList WHERE ListNo=" _
                               & CInt(StrSet.Substring(2, 3)) & " ORDER BY DSF_001"
                    tDA = New OleDbDataAdapter(strField, BasConst.PDCONNECTION_HOJYO)
                    tDA.Fill(tDT)
                Catch ex As Exception
                    ' Query errors are only shown in a message box, so the caller receives an
                    ' empty or partly filled table rather than an exception.
                    MsgBox(VB.Err.Description)
                End Try
            Case "外参" '外部参照
                ' The external source takes two lookups on the same OutsideNo: OutsideName gives
                ' the .mdb file name inside the configured data folder, and OutsideSQL gives the
                ' select list run against that file's DMData table.
                strField = "Select OutsideName From SMOutsideData Where OutsideNo=" & _
                            CInt(StrSet.Substring(2, 3))
                strField = basOledb.PF_EXECUTESCALAR(strField, 0, False)
                strField = BasConst.PD_SYSTEM_SETTING.sDataFolder & strField & ".mdb"
                tOC = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & strField)
                strField = "Select OutsideSQL From SMOutsideData Where OutsideNo=" & _
                            CInt(StrSet.Substring(2, 3))
                strField = basOledb.PF_EXECUTESCALAR(strField, 0, False)
                strField = "Select " & strField & " From DMData"
                tDA = New OleDbDataAdapter(strField, tOC)
                tDA.Fill(tDT)
            Case "荷参" '荷重参照
                ' For numbers 0 and 2 the table holds only F001..Fn. For any other number, D_No
                ' takes one of the n slots. For example, "荷参001003" selects D_No,F001,F002.
                Select Case CInt(StrSet.Substring(2, 3))
                    Case 0
                        strField = vbNullString
                    Case 2
                        strField = vbNullString
                    Case Else
                        iFieldEndNo = iFieldEndNo - 1
                        strField = "D_No"
                End Select
                For I = 1 To iFieldEndNo
                    If Not strField = vbNullString Then
                        strField = strField & ","
                    End If
                    strField &= "F" & I.ToString("000")
                Next
                strField = "Select " & strField & " From DMData"
                tDA = New OleDbDataAdapter(strField, BasConst.PD_connection_DATA)
                tDA.Fill(tDT)
            Case "外部" '外部データベース
        End Select

        PF_REFERENCE_TABLE = tDT
    End Function

    ''' <summary>
    ''' Returns the D_No of a DMData record whose key fields all match the grid's current row, or 0
    ''' when none matches or no key fields are defined. getVal stands in for the current cell's
    ''' value when the check runs before that value is committed. With bSave True nothing is queried
    ''' and the result is 0.
    ''' </summary>
    Function PF_OVERLAP_GRID(ByVal bSave As Boolean, ByVal gSet As DataGridView, Optional ByVal getVal As String = vbNullString, Optional ByVal bRow As Boolean = False) As Integer

        Dim sWhere, sField, sValue As String

        Dim iRow As Integer
        Dim iRet As Integer
        Dim pValues As New List(Of Object)
        sWhere = vbNullString

        If PD_ROWOVERLAP.Length = 0 Then
            Return 0
        End If

        iRow = gSet.CurrentRow.Index

        If bSave = False Then
            IEnd_i = PD_ROWOVERLAP.Length - 1
            ' Unless bRow is set, the check runs only when the current column is one of the key
            ' fields; if the loop reaches the last key without a match, the function returns 0.
            If bRow = False Then
                For I = 0 To IEnd_i
                    sField = "F" & CInt(PD_ROWOVERLAP(I)("F_No")).ToString("000")
                    If sField = gSet.Columns(gSet.CurrentCell.ColumnIndex).DataPropertyName Then Exit For
                    If I = IEnd_i Then
                        Return 0
                    End If
                Next
            End If
            ' Joins one condition per key field with And. An empty value becomes Is Null, so a
            ' blank key matches only other blank keys.
            For I = 0 To IEnd_i
                If Not sWhere = vbNullString Then
                    sWhere = sWhere & " And "
                End If
                sField = "F" & CInt(PD_ROWOVERLAP(I)("F_No")).ToString("000")
                If Not getVal = vbNullString Then
                    If sField = gSet.Columns(gSet.CurrentCell.ColumnIndex).DataPropertyName Then
                        sValue = getVal
                    Else
                        sValue = gSet.Rows(iRow).Cells(sField).Value.ToString
                    End If
                Else
                    sValue = gSet.Rows(iRow).Cells(sField).Value.ToString
                End If
                sWhere = sWhere & sField
                If sValue = vbNullString Then
                    sWhere = sWhere & " Is Null"
                Else
                    ' Check and numeric values go in as positional ? parameters, and pValues must
                    ' be filled in the same order as the ? marks are appended, because OleDb binds
                    ' them by position. Dates are written as # literals and text as quoted
                    ' literals with each ' doubled.
                    Select Case PD_ROWOVERLAP(I)("F_Type").ToString
                        Case "チェック"
                            sWhere = sWhere & " = ?"
                            pValues.Add(CBool(sValue))
                        Case "日付"
                            sWhere = sWhere & " = #" & CDate(sValue).ToString("yyyy/MM/dd") & "#"
                        Case "日時"
                            sWhere = sWhere & " = #" & CDate(sValue).ToString("yyyy/MM/dd HH:mm:ss") & "#"
                        Case "メモ", "メモ画像", "文字列"
                            sWhere = sWhere & " = '" & sValue.Replace("'", "''") & "'"
                        Case Else
                            sWhere = sWhere & " = ?"
                            pValues.Add(CDbl(sValue))
                    End Select
                End If
            Next I
            If sWhere = vbNullString Then
                Return 0
            End If
            ' A D_No other than "0" means the row already exists, so the record itself is
            ' excluded; a new row (D_No 0) is compared against every record.
            If gSet.Rows(iRow).Cells("D_No").Value.ToString <> "0" Then
                sWhere = sWhere & " And D_No <> ?"
                pValues.Add(CInt(gSet.Rows(iRow).Cells("D_No").Value))
            End If
            Dim Dt As New DataTable
            Dim Da As OleDbDataAdapter = PF_OVERLAP_ADAPTER(sWhere, pValues)
            Da.Fill(Dt)
            If Dt.Rows.Count = 0 Then
                iRet = 0
            Else
                ' Only the first matching record's D_No is returned, even if several match.
                iRet = CInt(Dt.Rows(0)("D_No"))
            End If
            Dt.Dispose()
            Da.Dispose()
            Return iRet

        Else

        End If


    End Function

    ''' <summary>
    ''' Same duplicate-key check as PF_OVERLAP_GRID, but the values come from the work table when
    ''' saving, or from the form's text boxes before saving. Returns the first matching D_No, or 0.
    ''' </summary>
    Function PF_OVERLAP_CARD(ByVal bSave As Boolean, ByVal fSet As Form, Optional ByVal ctlName As String = vbNullString) As Integer
        Dim sWhere, sField, sValue As String
        Dim iRet As Integer
        Dim pValues As New List(Of Object)
        sWhere = vbNullString

        If PD_ROWOVERLAP.Length = 0 Then
            Return 0
        End If

        IEnd_i = PD_ROWOVERLAP.Length - 1
        If bSave = True Then '保存時
            For I = 0 To IEnd_i
                If Not sWhere = vbNullString Then
                    sWhere = sWhere & " And "
                End If
                sField = "F" & CInt(PD_ROWOVERLAP(I)("F_No")).ToString("000")
                ' When saving, values come from PD_DATATABLE_WORK at row PD_SYORI.sCurrentRow,
                ' using zero-padded column names such as F007.
                sValue = PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)(sField).ToString
                sWhere = sWhere & sField
                If sValue = vbNullString Then
                    sWhere = sWhere & " Is Null"
                Else
                    Select Case PD_ROWOVERLAP(I)("F_Type").ToString
                        Case "チェック"
                            sWhere = sWhere & " = ?"
                            pValues.Add(CBool(sValue))
                        Case "日付"
                            sWhere = sWhere & " = #" & CDate(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)(sField)).ToString("yyyy/MM/dd") & "#"
                        Case "日時"
                            sWhere = sWhere & " = #" & CDate(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)(sField)).ToString("yyyy/MM/dd HH:mm:ss") & "#"
                        Case "メモ", "メモ画像", "文字列"
                            sWhere = sWhere & " = '" & PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)(sField).ToString.Replace("'", "''") & "'"
                        Case Else
                            sWhere = sWhere & " = ?"
                            pValues.Add(CDbl(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)(sField).ToString))
                    End Select
                End If
            Next I
            If sWhere = vbNullString Then
                Return 0
            End If
            If PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)("D_No").ToString <> "0" Then
                sWhere = sWhere & " And D_No <> ?"
                pValues.Add(CInt(PD_DATATABLE_WORK.Rows(PD_SYORI.sCurrentRow)("D_No").ToString))
            End If
            Dim Dt As New DataTable
            Dim Da As OleDbDataAdapter = PF_OVERLAP_ADAPTER(sWhere, pValues)
            Da.Fill(Dt)
            If Dt.Rows.Count = 0 Then
                iRet = 0
            Else
                iRet = CInt(Dt.Rows(0)("D_No").ToString)
            End If
            Dt.Dispose()
            Da.Dispose()
            Return iRet
        Else '保存前
            ' When ctlName is given, the check runs only if that control is one of the key text
            ' boxes; otherwise it returns 0.
            If Not ctlName = vbNullString Then '特定の項目変更時(DSF_RefChange参照)
                For I = 0 To IEnd_i
                    If ctlName = "textField" & PD_ROWOVERLAP(I)("F_No").ToString Then
                        Exit For
                    End If
                    If I = IEnd_i Then
                        Return 0
                    End If
                Next
            End If
            For I = 0 To IEnd_i
                If Not sWhere = vbNullString Then
                    sWhere = sWhere & " And "
                End If
                ' Form controls are named without padding while the column name is padded. For
                ' example, F_No 7 reads control textField7 and compares column F007.
                sValue = CType(fSet.Controls("textField" & PD_ROWOVERLAP(I)("F_No").ToString), CS_MaxByteTextBox).Text
                sWhere = sWhere & "F" & CInt(PD_ROWOVERLAP(I)("F_No")).ToString("000")
                If sValue = vbNullString Then
                    sWhere = sWhere & " Is Null"
                Else
                    Select Case PD_ROWOVERLAP(I)("F_Type").ToString
                        Case "チェック"
                            sWhere = sWhere & " = ?"
                            pValues.Add(CBool(sValue))
                        Case "日付"
                            sWhere = sWhere & " = #" & CDate(sValue).ToString("yyyy/MM/dd") & "#"
                        Case "日時"
                            sWhere = sWhere & " = #" & CDate(sValue).ToString("yyyy/MM/dd HH:mm:ss") & "#"
                        Case "メモ", "メモ画像", "文字列"
                            sWhere = sWhere & " = '" & sValue.Replace("'", "''") & "'"
                        Case Else
                            sWhere = sWhere & " = ?"
                            ' Commas are removed before conversion, so a displayed "1,234" is
                            ' compared as 1234.
                            pValues.Add(CDbl(sValue.Replace(",", vbNullString)))
                    End Select
                End If
            Next I
            If sWhere = vbNullString Then
                Return 0
            End If
            ' textD_No holds the record's own number; "0" marks an unsaved record, so no exclusion
            ' is added.
            If CType(fSet.Controls("textD_No"), CS_MaxByteTextBox).Text <> "0" Then
                sWhere = sWhere & " And D_No <> ?"
                pValues.Add(CInt(CType(fSet.Controls("textD_No"), CS_MaxByteTextBox).Text))
            End If
            Dim Dt As New DataTable
            Dim Da As OleDbDataAdapter = PF_OVERLAP_ADAPTER(sWhere, pValues)
            Da.Fill(Dt)
            If Dt.Rows.Count = 0 Then
                iRet = 0
            Else
                iRet = CInt(Dt.Rows(0)("D_No").ToString)
            End If
            Dt.Dispose()
            Da.Dispose()
            Return iRet
        End If

    End Function

    ''' <summary>
    ''' Puts the WHERE clause under a D_No select on the data connection and adds one parameter per
    ''' value in list order, matching the ? marks left to right.
    ''' </summary>
    Private Function PF_OVERLAP_ADAPTER(ByVal sWhere As String, ByVal pValues As List(Of Object)) As OleDbDataAdapter
        Dim Da As New OleDbDataAdapter("Select D_No From DMData Where " & sWhere, BasConst.PD_connection_DATA)
        For Each pValue As Object In pValues
            Da.SelectCommand.Parameters.AddWithValue("?", pValue)
        Next
        Return Da
    End Function

    ''' <summary>
    ''' getID is a comma-separated list of field numbers: the first value is passed alone as the
    ''' first argument to PF_YBCODERET, and the rest are concatenated in order as the second. For
    ''' example, "3,4,5" passes field 3, then fields 4 and 5 joined. The result goes into field
    ''' SetID. Returns True for the two handled forms and False for any other form name.
    ''' </summary>
    Function PF_POSTALBARSET(ByVal retFrm As Form, ByVal SetID As String, ByVal getID As String) As Boolean
        Dim C() As String = getID.Split(",")
        Dim sC1 As String
        Dim sC2 As String = vbNullString
        Dim sRET As String
        Select Case retFrm.Name
            Case "FRCard"
                Try
                    ' CInt drops leading zeros, so an id of "003" addresses control textField3; a
                    ' missing control or bad id counts as an empty value.
                    sC1 = CType(retFrm.Controls("textField" & CInt(C(0)).ToString), TextBox).Text
                Catch ex As Exception
                    sC1 = vbNullString
                End Try
                ' When the first field is empty the target is cleared and no lookup runs.
                If sC1 = vbNullString Then
                    Try
                        CType(retFrm.Controls("textField" & CInt(SetID).ToString), TextBox).Text = vbNullString
                    Catch ex As Exception

                    End Try
                    Return True
                End If
                IEnd_i = C.Length - 1
                For I = 1 To IEnd_i
                    Try
                        ' A field that cannot be read is skipped, and the remaining values are
                        ' still joined.
                        sC2 = sC2 & CType(retFrm.Controls("textField" & CInt(C(I)).ToString), TextBox).Text
                    Catch ex As Exception

                    End Try
                Next I
                sRET = vbNullString
                If Not sC2 = vbNullString Then

                    Try
                        ' The connection is opened only if closed and is closed again in Finally,
                        ' so it does not stay open after the lookup. A failed lookup is swallowed
                        ' and leaves the result empty.
                        If BasConst.PDCONNECTION_POST.State = ConnectionState.Closed Then BasConst.PDCONNECTION_POST.Open()
                        sRET = basKeisan.PF_YBCODERET(sC1, sC2)
                    Catch ex As Exception
                    Finally
                        If BasConst.PDCONNECTION_POST.State = ConnectionState.Open Then BasConst.PDCONNECTION_POST.Close()
                    End Try
                End If
                Try
                    ' The target is written even when the second value was empty, which clears it.
                    CType(retFrm.Controls("textField" & CInt(SetID).ToString), TextBox).Text = sRET
                Catch ex As Exception

                End Try

                Return True
            Case "FRSelectBox"
                Dim dRW As DataRow = Nothing


                Try
                    ' On the selection form the values come from PD_DATATABLE_DATA at the current
                    ' row, and the ids are used as given in column names, so they must already
                    ' carry the zero padding, such as "003" for F003.
                    dRW = PD_DATATABLE_DATA.Rows(PD_SYORI.sCurrentRow)
                    sC1 = dRW("F" & C(0)).ToString
                Catch ex As Exception
                    MsgBox(VB.Err.Description)
                    sC1 = vbNullString
                End Try
                If sC1 = vbNullString Then
                    Try
                        ' Clearing writes DBNull into the data table. A computed result is written
                        ' instead to the dgvSelect grid cell, whose column name is re-padded to
                        ' three digits.
                        PD_DATATABLE_DATA.Rows(PD_SYORI.sCurrentRow)("F" & SetID) = System.DBNull.Value
                    Catch ex As Exception
                    End Try
                    Return True
                End If

                IEnd_i = C.Length - 1
                For I = 1 To IEnd_i
                    Try
                        sC2 = sC2 & dRW("F" & C(I)).ToString
                    Catch ex As Exception

                    End Try
                Next I

                Dim sYCode As String = vbNullString
                If Not sC2 = vbNullString Then

                    Try
                        If BasConst.PDCONNECTION_POST.State = ConnectionState.Closed Then BasConst.PDCONNECTION_POST.Open()
                        sYCode = basKeisan.PF_YBCODERET(sC1, sC2)
                    Catch ex As Exception
                    Finally
                        If BasConst.PDCONNECTION_POST.State = ConnectionState.Open Then BasConst.PDCONNECTION_POST.Close()
                    End Try
                End If
                Try
                    CType(retFrm.Controls("dgvSelect"), CS_DATAGRIDVIEW).Rows(PD_SYORI.sCurrentRow).Cells("F" & CInt(SetID).ToString("000")).Value = sYCode
                Catch ex As Exception
                    MsgBox(VB.Err.Description)
                End Try

                Return True
            Case Else
        End Select
    End Function
End Module
