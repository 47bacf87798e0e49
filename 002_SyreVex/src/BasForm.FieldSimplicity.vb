' Looks up a data item's row in PD_DATATABLE_MASKALL by its F_No and turns that row's F_Simplicity
' text into a display level byte.
Imports System.Drawing.Printing

Partial Module BasForm
    ''' <summary>データの簡略化区分を変換する：DMK_SIMPLE_KBN</summary>
    ''' <param name="piDataID"></param>
    ''' <returns>0:非表示 1:表示 2:編集</returns>
    Public Function PF_SIMPLEFIELD(ByVal piDataID As Integer) As Byte
        ' Stays 0 (hidden) when no row matches piDataID.
        Dim llRet As Byte = 0
        '-----------------------------------------------------
        With PD_DATATABLE_MASKALL
            IEnd_i = .Rows.Count - 1
            For I = 0 To IEnd_i
                ' F_No must hold a boxed Integer, because DirectCast does no conversion.
                If DirectCast(.Rows(I).Item("F_No"), Integer) = piDataID Then
                    Select Case .Rows(I).Item("F_Simplicity").ToString
                        Case "表示"
                            llRet = 1
                        Case "編集"
                            llRet = 2
                        Case Else
                            llRet = 0
                    End Select
                    ' Only the first matching row counts, so a row reading "編集" gives 2 even if a
                    ' later row has the same number.
                    Exit For
                End If
            Next
        End With
        '-----------------------------------------------------
        Return (llRet)
        '-----------------------------------------------------
    End Function '</PF_SIMPLEFIELD>
End Module
