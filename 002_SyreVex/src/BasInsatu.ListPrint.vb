' Moves a list-style report from one printed section to the next. Each call adds the height of the
' section just printed to the running top position, then writes the next section to print into
' S_SECTION. Section 7 steps through detail records, sections 12 down to 8 advance group levels 0
' to 4, sections 2 to 6 are tied to those same levels, 13 is the page-break section, 1 restores
' work saved before a break, and 14 is tried once nothing else remains. All progress lives in the
' ByRef arguments, so the caller must pass the same variables on every call. When a chosen section
' plus section 13 would not fit, that section goes to S_SECTION_SAVE and section 13 is chosen.
Partial Module BasInsatu

    '=========================================================()
    '　機能：印刷サブ関数(リスト形式)
    '　引数：sngTop　　    戻り値 - 印字開始位置
    '　　　：S_SECTION_HEIGHT セクションの高さイメージ
    '　　　：S_SECTION        セクションの位置
    '　　　：S_ARRYID         明細対象データID配列
    '　　　：S_GROUPLIST      通常リスト:FALSE,GROUPリスト:TRUE
    '　　　：S_IDXEND        明細、グループIDのMAX
    '　　　：S_SETINDEX      明細、グループIDの設定位置
    '　　　：S_SECTION_SAVE   セクション位置の保険
    '　　　：S_ROWGROUP       リスト形式のグループ毎データ行
    '　　　：sngpaperheight       用紙の高さ
    '　　　：sngMgn        　 余白（上）
    '　　　：S_IDXSTART     　明細のスタート位置
    '　　　：S_IROWGROUP    　グループデータ行位置
    '　　　：S_TABLEGROUP    　グループテーブル
    '　　　：S_NEWPAGEGROUP   改ページフラグ
    '　　　：S_COUNTLINES 　 　明細の行数
    '　　：S_LISTEND　   戻り値 - リストの表示終了
    '　戻値：     TURE or FALSE
    '=========================================================()
    Public Function PF_PRINTLISTNEXT(ByRef sngTop As Single, S_SECTION_HEIGHT() As Single, ByRef S_SECTION As Integer, _
                            S_ARRYID() As Integer, S_GROUPLIST As Boolean, S_IDXEND As Integer, ByRef S_SETINDEX As Integer, ByRef S_SECTION_SAVE As Integer, _
                            S_ROWGROUP As DataRow(), sngpaperheight As Single, sngMgn As Single, ByRef S_IDXSTART As Integer, ByRef S_IROWGROUP() As Integer, S_TABLEGROUP() As DataTable, _
                            S_NEWPAGEGROUP() As Boolean, ByRef S_COUNTLINES As Integer, ByRef S_LISTEND As Boolean) As Boolean


        'セクション高さを加算
        sngTop += S_SECTION_HEIGHT(S_SECTION)
        ' Shared loop counter for the blank sub-line scans, the group key comparisons and the
        ' section searches in Case Else; being local, it carries nothing from one call to the
        ' next.
        Dim i As Integer

        ' On entry S_SECTION is the section just printed, and every branch that returns True has
        ' overwritten it with the next section; sngTop already includes the finished section's
        ' height, so every fit test below measures from beneath it.
        Select Case S_SECTION

            '明細データ
            Case 7
                'ヘッダーデータなし
                If S_ARRYID Is Nothing Then

                    '通常リストの場合
                    If S_GROUPLIST = False Then

                        '明細は、１行ずつしか処理しない。
                        If S_COUNTLINES = 0 Then

                            '通常の処理　1行づつ処理
                            S_SETINDEX += 1
                            ' S_IDXEND is an inclusive bound here: with S_IDXEND = 5, index 5
                            ' still prints, and 6 switches to section 8.
                            If S_IDXEND >= S_SETINDEX Then
                                ' Fit test used throughout: the next section plus the break
                                ' section 13 must stay strictly below the paper height. Example:
                                ' paper 297, margin 10, top 250, detail 20 and break 15 sum to
                                ' 295, which fits, so section 7 stays and the next record prints;
                                ' with top 255 the sum is 300, so 7 is saved and section 13 is
                                ' chosen instead.
                                If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                    S_SECTION_SAVE = S_SECTION
                                    S_SECTION = 13
                                End If
                            Else
                                ' All records are consumed, so section 8 is chosen without any fit
                                ' test.
                                S_SECTION = 8
                            End If
                        Else

                            ' S_COUNTLINES is a 1-based sub-line position within the current
                            ' record, out of PD_SYSTEM_SETTING.sLinesCount; this branch runs only
                            ' while at least two positions remain after it, otherwise the record
                            ' is closed in the Else below.
                            If PD_SYSTEM_SETTING.sLinesCount > (S_COUNTLINES + 1) Then


                                ' After the scan, getData0 holds the highest remaining sub-line
                                ' number that has any non-blank value in a non-numbering column; 0
                                ' means all remaining sub-lines are empty.
                                Dim getData0 As Integer = 0
                                For i = (S_COUNTLINES + 1) To PD_SYSTEM_SETTING.sLinesCount
                                    For k As Integer = 0 To PD_DATATABLE_LINES.Columns.Count - 1
                                        Dim colNm As String = PD_DATATABLE_LINES.Columns(k).ColumnName

                                        'カラム名によってはスキップ
                                        If colNm = "AutoNo" OrElse
                                           colNm = "D_No" OrElse
                                           colNm = "L_No" OrElse
                                           colNm = "W_No" Then

                                            'スキップ
                                        Else
                                            'データ判定
                                            If vbNullString <> PD_DATATABLE_LINES.Rows(i - 1).Item(k).ToString Then getData0 = i
                                        End If
                                    Next
                                Next

                                ' No remaining sub-line has content, so the rest of the record is
                                ' skipped and the next record is taken the same way as when
                                ' S_COUNTLINES is 0.
                                If 0 = getData0 Then

                                    S_COUNTLINES = 0
                                    S_SETINDEX += 1
                                    If S_IDXEND >= S_SETINDEX Then
                                        If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                            S_SECTION_SAVE = S_SECTION
                                            S_SECTION = 13
                                        End If
                                    Else
                                        S_SECTION = 8
                                    End If

                                Else

                                    ' The counter jumps to the sub-line found by the scan while
                                    ' section 7 stays chosen, so the next call scans only the
                                    ' sub-lines after it.
                                    S_COUNTLINES = getData0
                                    If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                        S_SECTION_SAVE = S_SECTION
                                        S_SECTION = 13
                                    End If

                                End If

                            Else

                                '通常の処理　1行づつ処理
                                S_COUNTLINES = 0
                                ' Reached when S_COUNTLINES + 1 is at least sLinesCount; with the
                                ' counter reset, the next record follows without a scan.
                                S_SETINDEX += 1
                                If S_IDXEND >= S_SETINDEX Then
                                    If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                        S_SECTION_SAVE = S_SECTION
                                        S_SECTION = 13
                                    End If
                                Else
                                    S_SECTION = 8
                                End If
                            End If

                        End If

                    Else

                        '明細は、１行ずつしか処理しない。
                        If S_COUNTLINES = 0 Then

                            ' In group-list mode S_SETINDEX is checked against S_ROWGROUP.Length,
                            ' so the bound is exclusive: with 4 rows, index 3 still prints and 4
                            ' switches to section 8.
                            S_SETINDEX += 1
                            If S_ROWGROUP.Length > S_SETINDEX Then
                                If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                    S_SECTION_SAVE = S_SECTION
                                    S_SECTION = 13
                                End If
                            Else
                                S_SECTION = 8
                            End If
                        Else

                            ' The same blank sub-line scan as in the plain list, over the same
                            ' PD_DATATABLE_LINES rows.
                            If PD_SYSTEM_SETTING.sLinesCount > (S_COUNTLINES + 1) Then

                                Dim getData0 As Integer = 0
                                For i = (S_COUNTLINES + 1) To PD_SYSTEM_SETTING.sLinesCount
                                    For k As Integer = 0 To PD_DATATABLE_LINES.Columns.Count - 1
                                        Dim colNm As String = PD_DATATABLE_LINES.Columns(k).ColumnName

                                        'カラム名によってはスキップ
                                        If colNm = "AutoNo" OrElse
                                           colNm = "D_No" OrElse
                                           colNm = "L_No" OrElse
                                           colNm = "W_No" Then

                                            'スキップ
                                        Else
                                            'データ判定
                                            If vbNullString <> PD_DATATABLE_LINES.Rows(i - 1).Item(k).ToString Then getData0 = i
                                        End If
                                    Next
                                Next

                                If 0 = getData0 Then

                                    S_COUNTLINES = 0
                                    S_SETINDEX += 1
                                    If S_IDXEND >= S_SETINDEX Then
                                        If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                            S_SECTION_SAVE = S_SECTION
                                            S_SECTION = 13
                                        End If
                                    Else
                                        S_SECTION = 8
                                    End If
                                Else
                                    S_COUNTLINES = getData0
                                    If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                        S_SECTION_SAVE = S_SECTION
                                        S_SECTION = 13
                                    End If
                                End If


                            Else
                                '通常の処理　1行づつ処理
                                S_COUNTLINES = 0
                                S_SETINDEX += 1
                                If S_ROWGROUP.Length > S_SETINDEX Then
                                    If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                        S_SECTION_SAVE = S_SECTION
                                        S_SECTION = 13
                                    End If
                                Else
                                    S_SECTION = 8
                                End If
                            End If
                        End If

                    End If

                Else

                    '明細は、１行ずつしか処理しない。
                    If S_COUNTLINES = 0 Then

                        ' With an ID array, S_IDXSTART walks array positions up to S_IDXEND
                        ' inclusive, and S_SETINDEX receives the record ID stored at that
                        ' position, so records print in array order.
                        S_IDXSTART += 1
                        If S_IDXEND >= S_IDXSTART Then
                            ' Example: S_ARRYID = {0, 7, 3}, S_IDXEND 2 and S_IDXSTART 0 give
                            ' position 1 and S_SETINDEX 7; the next call gives 3; after that,
                            ' position 3 passes the bound and section 8 is chosen.
                            S_SETINDEX = S_ARRYID(S_IDXSTART)
                            If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                S_SECTION_SAVE = S_SECTION
                                S_SECTION = 13
                            End If
                        Else
                            S_SECTION = 8
                        End If


                    Else
                        ' In this mode sub-lines advance one at a time without a blank scan. With
                        ' sLinesCount 3, a counter of 1 becomes 2 and prints, while a counter of 2
                        ' becomes 3 and moves on to the next record.
                        S_COUNTLINES += 1
                        If PD_SYSTEM_SETTING.sLinesCount > S_COUNTLINES Then
                            If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                S_SECTION_SAVE = S_SECTION
                                S_SECTION = 13
                            End If

                        Else
                            S_COUNTLINES = 0
                            S_IDXSTART += 1
                            If S_IDXEND >= S_IDXSTART Then
                                S_SETINDEX = S_ARRYID(S_IDXSTART)
                                If Not (sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13))) Then
                                    S_SECTION_SAVE = S_SECTION
                                    S_SECTION = 13
                                End If
                            Else
                                S_SECTION = 8
                            End If
                        End If
                    End If

                End If

                ' Detail handling returns True even when it has switched to section 8 or 13.
                Return True


            ' Section 12 advances group level 0; the next step depends on whether level-0 rows
            ' remain and on S_NEWPAGEGROUP(0).
            Case 12

                ' S_IROWGROUP(k) is the current row of S_TABLEGROUP(k). Because it is incremented
                ' before the bound test, it equals Rows.Count once that level is exhausted.
                S_IROWGROUP(0) += 1
                'データある場合
                If S_IROWGROUP(0) < S_TABLEGROUP(0).Rows.Count Then
                    ' A forced break for level 0 chooses section 13 with 2 saved, so section 1
                    ' later restores section 2.
                    If S_NEWPAGEGROUP(0) = True Then
                        S_SECTION_SAVE = 2
                        S_SECTION = 13

                    ElseIf sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(2) + S_SECTION_HEIGHT(13)) Then
                        ' Section 2 fits and is chosen next, with 12 left in S_SECTION_SAVE.
                        S_SECTION_SAVE = 12
                        S_SECTION = 2

                    Else
                        S_SECTION_SAVE = 2
                        S_SECTION = 13

                    End If
                Else
                    ' Level 0 is exhausted: section 13 is chosen with -1 saved, so section 1 has
                    ' nothing to restore.
                    S_SECTION_SAVE = -1
                    S_SECTION = 13

                End If

                Return True


            ' Section 11 advances group level 1. After the row pointer moves, tmpCur tells whether
            ' the new level-1 row still matches the current level-0 row on its key columns.
            Case 11
                Dim col As String
                Dim tmpCur As Boolean = True
                S_IROWGROUP(1) += 1
                'データある場合
                If S_IROWGROUP(1) < S_TABLEGROUP(1).Rows.Count Then

                    ' Key columns are group table 0's columns, in column order, up to the first
                    ' name starting with "S". Each is compared as text against the same column in
                    ' the new level-1 row, and the first mismatch sets tmpCur False. Example:
                    ' columns A, B and S1 compare only A and B.
                    For i = 0 To S_TABLEGROUP(0).Columns.Count - 1
                        col = S_TABLEGROUP(0).Columns(i).ColumnName
                        If "S" = col.Substring(0, 1) Then Exit For
                        If S_TABLEGROUP(0).Rows(S_IROWGROUP(0)).Item(col).ToString <> S_TABLEGROUP(1).Rows(S_IROWGROUP(1)).Item(col).ToString Then

                            tmpCur = False
                            Exit For

                        End If
                    Next

                    ' With a forced break, 12 is saved when the parent row changed and 3
                    ' otherwise, and section 13 is printed first.
                    If S_NEWPAGEGROUP(1) = True Then

                        If tmpCur = False Then

                            S_SECTION_SAVE = 12
                        Else
                            S_SECTION_SAVE = 3
                        End If

                        S_SECTION = 13

                    Else

                        ' Without a forced break, a changed parent leads to section 12, whose own
                        ' call then advances level 0; an unchanged parent leads to section 3.
                        ' Either one is saved behind section 13 if it does not fit.
                        If tmpCur = False Then

                            If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(12) + S_SECTION_HEIGHT(13)) Then
                                S_SECTION = 12

                            Else
                                S_SECTION_SAVE = 12
                                S_SECTION = 13

                            End If
                        Else
                            If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(3) + S_SECTION_HEIGHT(13)) Then
                                S_SECTION = 3
                            Else
                                S_SECTION_SAVE = 3
                                S_SECTION = 13

                            End If

                        End If

                    End If

                Else

                    ' Level-1 rows are exhausted, so section 12 follows, with -1 saved when it
                    ' fits directly.
                    If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(12) + S_SECTION_HEIGHT(13)) Then
                        S_SECTION_SAVE = -1
                        S_SECTION = 12

                    Else
                        S_SECTION_SAVE = 12
                        S_SECTION = 13

                    End If

                End If
                Return True


            ' Section 10 follows the section 11 pattern one level deeper: level 2 is checked
            ' against its level-1 row and goes to 11 on a change, or to section 4 otherwise.
            Case 10
                Dim col As String
                Dim tmpCur As Boolean = True
                S_IROWGROUP(2) += 1
                'データある場合
                If S_IROWGROUP(2) < S_TABLEGROUP(2).Rows.Count Then

                    For i = 0 To S_TABLEGROUP(1).Columns.Count - 1
                        col = S_TABLEGROUP(1).Columns(i).ColumnName
                        If "S" = col.Substring(0, 1) Then Exit For
                        If S_TABLEGROUP(1).Rows(S_IROWGROUP(1)).Item(col).ToString <> S_TABLEGROUP(2).Rows(S_IROWGROUP(2)).Item(col).ToString Then

                            tmpCur = False
                            Exit For

                        End If
                    Next
                    If S_NEWPAGEGROUP(2) = True Then

                        If tmpCur = False Then

                            S_SECTION_SAVE = 11
                        Else
                            S_SECTION_SAVE = 4
                        End If

                        S_SECTION = 13

                    Else

                        If tmpCur = False Then

                            If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(11) + S_SECTION_HEIGHT(13)) Then
                                S_SECTION_SAVE = 11
                                S_SECTION = 11
                            Else
                                S_SECTION_SAVE = 11
                                S_SECTION = 13

                            End If
                        Else
                            If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(4) + S_SECTION_HEIGHT(13)) Then
                                S_SECTION = 4
                            Else
                                S_SECTION_SAVE = 4
                                S_SECTION = 13
                            End If

                        End If
                    End If
                Else


                    If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(11) + S_SECTION_HEIGHT(13)) Then
                        S_SECTION_SAVE = -1
                        S_SECTION = 11

                    Else
                        S_SECTION_SAVE = 11
                        S_SECTION = 13

                    End If
                End If
                Return True

            ' Section 9 checks level 3 against its level-2 row and goes to 10 on a change, or to
            ' section 5 otherwise.
            Case 9
                Dim col As String
                Dim tmpCur As Boolean = True
                S_IROWGROUP(3) += 1
                'データある場合
                If S_IROWGROUP(3) < S_TABLEGROUP(3).Rows.Count Then

                    For i = 0 To S_TABLEGROUP(2).Columns.Count - 1
                        col = S_TABLEGROUP(2).Columns(i).ColumnName
                        If "S" = col.Substring(0, 1) Then Exit For
                        If S_TABLEGROUP(2).Rows(S_IROWGROUP(2)).Item(col).ToString <> S_TABLEGROUP(3).Rows(S_IROWGROUP(3)).Item(col).ToString Then

                            tmpCur = False
                            Exit For

                        End If
                    Next

                    If S_NEWPAGEGROUP(3) = True Then

                        If tmpCur = False Then

                            S_SECTION_SAVE = 10
                        Else
                            S_SECTION_SAVE = 5
                        End If

                        S_SECTION = 13

                    Else

                        If tmpCur = False Then

                            If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(10) + S_SECTION_HEIGHT(13)) Then
                                S_SECTION = 10
                            Else
                                S_SECTION_SAVE = 10
                                S_SECTION = 13

                            End If
                        Else
                            If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(5) + S_SECTION_HEIGHT(13)) Then
                                S_SECTION = 5
                            Else
                                S_SECTION_SAVE = 5
                                S_SECTION = 13

                            End If

                        End If
                    End If
                Else


                    If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(10) + S_SECTION_HEIGHT(13)) Then
                        S_SECTION_SAVE = -1
                        S_SECTION = 10

                    Else
                        S_SECTION_SAVE = 10
                        S_SECTION = 13

                    End If
                End If
                Return True

            ' Section 8 is reached after the last detail record. It checks level 4 against its
            ' level-3 row and goes to 9 on a change, or to section 6 otherwise.
            Case 8
                Dim col As String
                Dim tmpCur As Boolean = True
                S_IROWGROUP(4) += 1
                'データある場合
                If S_IROWGROUP(4) < S_TABLEGROUP(4).Rows.Count Then

                    For i = 0 To S_TABLEGROUP(3).Columns.Count - 1
                        col = S_TABLEGROUP(3).Columns(i).ColumnName
                        If "S" = col.Substring(0, 1) Then Exit For
                        If S_TABLEGROUP(3).Rows(S_IROWGROUP(3)).Item(col).ToString <> S_TABLEGROUP(4).Rows(S_IROWGROUP(4)).Item(col).ToString Then

                            tmpCur = False
                            Exit For

                        End If
                    Next

                    ' A forced level-4 break saves 9 on a parent change and 6 otherwise, in the
                    ' same way as the other levels.
                    If S_NEWPAGEGROUP(4) = True Then

                        If tmpCur = False Then

                            S_SECTION_SAVE = 9
                        Else
                            S_SECTION_SAVE = 6
                        End If

                        S_SECTION = 13

                    Else

                        If tmpCur = False Then

                            If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(9) + S_SECTION_HEIGHT(13)) Then
                                S_SECTION = 9
                            Else
                                S_SECTION_SAVE = 9
                                S_SECTION = 13

                            End If
                        Else
                            If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(6) + S_SECTION_HEIGHT(13)) Then
                                S_SECTION = 6
                            Else
                                S_SECTION_SAVE = 6
                                S_SECTION = 13

                            End If

                        End If
                    End If
                Else


                    If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(9) + S_SECTION_HEIGHT(13)) Then
                        S_SECTION_SAVE = -1
                        S_SECTION = 9

                    Else
                        S_SECTION_SAVE = 9
                        S_SECTION = 13

                    End If
                End If
                Return True

            ' Handles sections 1 to 6, 13, 14 and any other value.
            Case Else

                ' At section 14 nothing is changed, and the call falls through to return False.
                If 14 = S_SECTION Then
                    'なにもしない

                Else


                    ' Section 1 restores the section saved before a break and clears the save,
                    ' with no fit test; when nothing is saved, the search below starts from
                    ' section 2.
                    If 1 = S_SECTION Then
                        If -1 <> S_SECTION_SAVE Then
                            S_SECTION = S_SECTION_SAVE
                            S_SECTION_SAVE = -1
                            Return True
                        End If
                    End If


                    ' Sections 2 to 5 hand over to the next section up to 6 whose group table
                    ' exists, with no fit test. Example: from section 3, with S_TABLEGROUP(2)
                    ' Nothing and S_TABLEGROUP(3) set, section 5 is chosen.
                    Select Case S_SECTION
                        Case 2, 3, 4, 5

                            For i = S_SECTION + 1 To 6
                                If Not S_TABLEGROUP(i - 2) Is Nothing Then
                                    S_SECTION = i
                                    Return True
                                End If
                            Next

                    End Select

                    ' Otherwise the first later section up to 12 with a positive height is chosen
                    ' if it fits with the break reserve, and zero-height sections are passed over.
                    ' From section 13 or higher this loop does not run.
                    For i = S_SECTION + 1 To 12

                        If S_SECTION_HEIGHT(i) > 0 Then

                            If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(i) + S_SECTION_HEIGHT(13)) Then
                                S_SECTION = i
                                Return True

                            Else
                                ' The section that does not fit is saved. When section 13 has no
                                ' height, section 1 is chosen instead and False is returned.
                                S_SECTION_SAVE = i
                                '途中で改ページ挿入

                                '改ページ高さが存在する場合
                                If S_SECTION_HEIGHT(13) > 0 Then
                                    S_SECTION = 13
                                    Return True
                                Else
                                    S_SECTION = 1
                                    Return False
                                End If
                            End If

                        End If
                    Next

                    ' Reached only when no later section up to 12 has a positive height. The
                    ' current section's group row is advanced, and the same section is chosen
                    ' again while rows remain and it fits. Sections 2 and 12 share level 0, 3 and
                    ' 11 share level 1, and so on down to 6 and 8 for level 4.
                    Select Case S_SECTION
                        Case 2, 12
                            S_IROWGROUP(0) += 1
                            'データある場合
                            If S_TABLEGROUP(0).Rows.Count > S_IROWGROUP(0) Then

                                If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13)) Then
                                    Return True

                                Else
                                    S_SECTION_SAVE = S_SECTION
                                    '途中で改ページ挿入

                                    '改ページ高さが存在する場合
                                    If S_SECTION_HEIGHT(13) > 0 Then
                                        S_SECTION = 13
                                        Return True
                                    Else
                                        S_SECTION = 1
                                        Return False
                                    End If

                                End If
                            End If
                        Case 3, 11
                            S_IROWGROUP(1) += 1
                            'データある場合
                            If S_TABLEGROUP(1).Rows.Count > S_IROWGROUP(1) Then

                                If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13)) Then
                                    Return True

                                Else
                                    S_SECTION_SAVE = S_SECTION
                                    '途中で改ページ挿入

                                    '改ページ高さが存在する場合
                                    If S_SECTION_HEIGHT(13) > 0 Then
                                        S_SECTION = 13
                                        Return True
                                    Else
                                        S_SECTION = 1
                                        Return False
                                    End If
                                End If

                            End If


                        Case 4, 10
                            S_IROWGROUP(2) += 1
                            'データある場合
                            If S_TABLEGROUP(2).Rows.Count > S_IROWGROUP(2) Then

                                If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13)) Then
                                    Return True

                                Else
                                    S_SECTION_SAVE = S_SECTION
                                    '途中で改ページ挿入

                                    '改ページ高さが存在する場合
                                    If S_SECTION_HEIGHT(13) > 0 Then
                                        S_SECTION = 13
                                        Return True
                                    Else
                                        S_SECTION = 1
                                        Return False
                                    End If
                                End If
                            End If


                        Case 5, 9
                            S_IROWGROUP(3) += 1
                            'データある場合
                            If S_TABLEGROUP(3).Rows.Count > S_IROWGROUP(3) Then

                                If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13)) Then
                                    Return True

                                Else
                                    S_SECTION_SAVE = S_SECTION
                                    '途中で改ページ挿入

                                    '改ページ高さが存在する場合
                                    If S_SECTION_HEIGHT(13) > 0 Then
                                        S_SECTION = 13
                                        Return True
                                    Else
                                        S_SECTION = 1
                                        Return False
                                    End If
                                End If
                            End If


                        Case 6, 8
                            S_IROWGROUP(4) += 1
                            'データある場合
                            If S_TABLEGROUP(4).Rows.Count > S_IROWGROUP(4) Then

                                If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(S_SECTION) + S_SECTION_HEIGHT(13)) Then
                                    Return True

                                Else
                                    S_SECTION_SAVE = S_SECTION
                                    '途中で改ページ挿入

                                    '改ページ高さが存在する場合
                                    If S_SECTION_HEIGHT(13) > 0 Then
                                        S_SECTION = 13
                                        Return True
                                    Else
                                        S_SECTION = 1
                                        Return False
                                    End If
                                End If
                            End If
                    End Select

                    ' A section 14 with height is checked without the page-break reserve. When it
                    ' fits, this returns True at section 14; otherwise it returns False at section
                    ' 1.
                    If S_SECTION_HEIGHT(14) > 0 Then

                        If sngpaperheight > (sngMgn + sngTop + S_SECTION_HEIGHT(14)) Then
                            S_SECTION = 14
                            Return True

                        Else
                            S_SECTION = 1
                            Return False
                        End If

                    Else
                        ' Nothing remains to print: S_LISTEND is set for the caller, and the call
                        ' falls through to return False.
                        S_LISTEND = True
                    End If


                End If

        End Select
        ' False here also covers section 14, which reaches this point without choosing another
        ' section.
        Return False
    End Function

End Module
