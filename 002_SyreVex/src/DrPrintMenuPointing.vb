' Lets the user pick print targets by typing comma-separated numbers and hyphenated ranges, checks
' them against an upper bound, and returns them as a sorted integer array. On load it sets the
' title, labels and hint from the message XML and attaches the text box's key filter and IME
' handler. The caller sets CS_Kushizashi, and in that mode CS_End, before showing the form, then
' reads CS_ArryID after an OK result. With CS_Kushizashi False the bound is the row count of the
' shared print data table and IDs come back zero-based. Otherwise the bound is CS_End and IDs come
' back as typed.
Imports VB = Microsoft.VisualBasic

Public Class DrPrintMenuPointing

    ''' <summary>
    ''' Result array, filled only when OK passes validation. It is sorted ascending and keeps
    ''' duplicates, so "1,1-2" yields two entries for 1.
    ''' </summary>
    Public Property CS_ArryID As Integer()
    ''' <summary>
    ''' Selects the upper bound used by ButtonOK_Click, whether returned IDs are shifted to
    ''' zero-based, and whether the hint label text is replaced on load.
    ''' </summary>
    Public Property CS_Kushizashi As Boolean = False
    Public Property CS_Start As Integer = 0
    ''' <summary>
    ''' Upper bound for accepted numbers when CS_Kushizashi is True. It must be set before OK is
    ''' pressed, since a value of 0 rejects every entry.
    ''' </summary>
    Public Property CS_End As Integer = 0

    ''' <summary>
    ''' Holds the text, style and title of the error box shown when label setup fails during load.
    ''' </summary>
    Private sMsg As basXML.PD_XML_MSGBOX_TYPE


    ''' <summary>
    '''   フォームでダイアログ キーを処理します。
    ''' </summary>
    ''' <param name="keyData">処理対象のキー</param>
    ''' <returns>キーが処理された場合は true。それ以外の場合は false。</returns>
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
        ' Enter on a button keeps its default handling so it still clicks that button.
        If TypeOf Me.ActiveControl Is Button Then
            '"OK"ボタンや"キャンセル"ボタンのときはそのままにする
            Return MyBase.ProcessDialogKey(keyData)
        End If
        ' Enter without Alt or Ctrl acts as Tab, moving focus through the controls.
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso _
                        (keyData And (Keys.Alt Or Keys.Control)) = Keys.None Then

            ' The argument is False when Shift is held, so Shift+Enter moves focus backward.
            ProcessTabKey((keyData And Keys.Shift) <> Keys.Shift)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    ''' <summary>
    '''   各対象テキストボックスのKeyPressイベントを補正
    ''' </summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントのデータ</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub TextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        '0～9,-,,(カンマ),BackSpaceのみ許容
        If Not (("0"c <= e.KeyChar AndAlso e.KeyChar <= "9"c) OrElse e.KeyChar = "-"c _
                OrElse e.KeyChar = ","c OrElse e.KeyChar = ControlChars.Back) Then
            ' Discards every typed character except digits, hyphen, comma and backspace.
            ' ButtonOK_Click still rejects malformed pieces.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    '''   各対象テキストボックスのGotFocusイベントを補正
    ''' </summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントのデータ</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs)
        '入力時は日本語変換はOFFにする
        CType(sender, TextBox).ImeMode = ImeMode.Off
    End Sub

    ''' <summary>
    '''   フォームロード処理
    ''' </summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントのデータ</param>
    ''' <remarks>
    '''   各種初期設定処理
    ''' </remarks>
    Private Sub DrPrintMenuPointing_Load(sender As Object, e As EventArgs) Handles Me.Load
        '-------------------------------------------------------------------------
        'メッセージをタイトルに設定
        Text = basXML.PF_GETXMLSELECTNODES(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                                           , "DspMessage" _
                                           , Me.Name _
                                           , "Form" _
                                           , "Text" _
                                           , Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).InnerText.ToString
        '指定されたフォントを設定
        Font = BasConst.PD_FONT_POPUP
        '指定されたフォームのラベルと前表示を設定
        Dim blnRet As Boolean = BasForm.PF_FORMCONTROLSET(BasConst.PD_SYSTEM_SETTING.sRunMessageXML, _
                                                           Name, _
                                                           Me, _
                                                           ToolTip1, _
                                                           Nothing)
        ' A failed label setup is only reported, and loading continues.
        If blnRet = False Then
            'フォームのラベルと前表示の設定に失敗した場合、エラーメッセージを表示
            sMsg = basXML.PF_GETXMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sErrMessageXML _
                                          , "ErrMessage" _
                                          , "MsgBox" & basXML.PF_XMLSTRING_INDEX("FormControlSetErr") _
                                          , Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            MsgBox(sMsg.sMSGTEXT, sMsg.sMSGSTYLE, sMsg.sMSGTITLE & "(" & Name & ")")
        End If
        ' The hint label is replaced only in Kushizashi mode; otherwise it keeps the text set by
        ' PF_FORMCONTROLSET.
        If CS_Kushizashi = True Then
            LabelHint.Text = basXML.PF_GETXMLNODESTRING(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                                                     , "DspMessage" _
                                                     , Me.Name _
                                                     , "Control" _
                                                     , "Item" & basXML.PF_XMLSTRING_INDEX("Kushizashi") _
                                                     , "Text" _
                                                     , Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End If

        'テキストボックスのイベントをコードで設定
        AddHandler TextPointing.KeyPress, AddressOf TextBox_KeyPress
        ' The handlers are attached here, so they take effect only after Load has run.
        AddHandler TextPointing.GotFocus, AddressOf TextBox_GotFocus

    End Sub

    ''' <summary>
    '''   "OK"ボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントのデータ</param>
    ''' <remarks>
    '''  指定情報チェック後、最後に当画面が呼ばれた時と同じパラメタで呼び出し元に制御を戻す
    ''' </remarks>
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        '空文字チェック
        If vbNullString = TextPointing.Text Then
            'エラーメッセージを表示
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                                           , "DspMessage" _
                                           , Me.Name _
                                           , "Control" _
                                           , "Item" & basXML.PF_XMLSTRING_INDEX("buttonOK") _
                                           , "MsgBox" & basXML.PF_XMLSTRING_INDEX("NullString") _
                                           , Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Empty input shows a message and leaves the dialog open without changing CS_ArryID.
            Exit Sub
        End If
        Dim sAryPointing() As String
        ' Empty pieces from ",," or a trailing comma are skipped by the check inside the loop.
        sAryPointing = TextPointing.Text.Split(CChar(","))
        Dim bRet As Boolean = False
        Dim CS_SelectID As ArrayList
        CS_SelectID = New ArrayList
        Dim sAryBefor As String
        Dim sArryAfter As String
        sAryBefor = vbNullString
        sArryAfter = vbNullString
        Dim kugiri As Integer = 0
        Dim sBefor As Integer = 0
        Dim sAfter As Integer = 0
        Dim sTempID As Integer = 0
        Dim iDTable As Integer = 0
        ' Upper bound for accepted numbers. Valid values run from 1 to this bound inclusive.
        If CS_Kushizashi = False Then
            iDTable = BasConst.PD_DATATABLE_PRINT.Rows.Count
        Else
            iDTable = CS_End
        End If
        For i As Integer = 0 To sAryPointing.Length - 1
            If vbNullString <> sAryPointing(i) Then
                kugiri = sAryPointing(i).IndexOf(CChar("-"))
                ' Only the first hyphen splits a piece. "2-3-4" gives an after part of "3-4",
                ' which is not numeric, so the piece is ignored.
                If -1 <> kugiri Then
                    ' A piece starting with a hyphen, such as "-3", is skipped without setting the
                    ' out-of-range flag.
                    If 0 = kugiri Then
                        '前項が一致しない場合、引数が全面省略となり、不正
                        Continue For
                    Else
                        sAryBefor = sAryPointing(i).Substring(0, kugiri)
                        ' PadRight stops Substring from throwing when the hyphen is last. "3-"
                        ' becomes an empty after part, fails IsNumeric, and is silently ignored.
                        sArryAfter = sAryPointing(i).PadRight(kugiri + 1).Substring(kugiri + 1)
                    End If
                Else
                    ' A single number that is not an integer, below 1, or above the bound sets
                    ' bRet and is dropped. With a bound of 10, "12" is flagged.
                    If Not Integer.TryParse(sAryPointing(i), sBefor) Then
                        bRet = True
                        Continue For
                    End If
                    If sBefor < 1 Then
                        bRet = True
                        Continue For
                    ElseIf sBefor > iDTable Then
                        bRet = True
                        Continue For
                    End If
                    CS_SelectID.Add(sBefor)
                    Continue For
                End If
                ' A range with a non-numeric end is dropped without setting bRet.
                If IsNumeric(sAryBefor) And IsNumeric(sArryAfter) Then
                    ' Both ends are clamped to 0 through bound+1. This keeps the loop short while
                    ' still reaching one value outside the valid range, so the flag is set. With
                    ' bound 10, "8-50" adds 8, 9 and 10, then j=11 sets bRet and exits. "0-3"
                    ' flags 0, then adds 1 to 3.
                    sBefor = CInt(Math.Min(Math.Max(CDbl(sAryBefor), 0), CDbl(iDTable) + 1))
                    sAfter = CInt(Math.Min(Math.Max(CDbl(sArryAfter), 0), CDbl(iDTable) + 1))
                    If sBefor <= sAfter Then
                        For j As Integer = sBefor To sAfter
                            If j < 1 Then
                                bRet = True
                                Continue For
                            ElseIf j > iDTable Then
                                bRet = True
                                Exit For
                            End If
                            CS_SelectID.Add(j)
                        Next
                    Else
                        ' A reversed range such as "5-2" is walked from low to high, so it adds 2
                        ' through 5.
                        For j As Integer = sAfter To sBefor
                            If j < 1 Then
                                bRet = True
                                Continue For
                            ElseIf j > iDTable Then
                                bRet = True
                                Exit For
                            End If
                            CS_SelectID.Add(j)
                        Next
                    End If
                End If
            End If
        Next
        ' If nothing valid was collected, an error is shown and the dialog stays open.
        If CS_SelectID.Count = 0 Then
            '指示管納品書印刷範囲対象データ無しエラーメッセージを表示
            basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                                           , "DspMessage" _
                                           , Me.Name _
                                           , "Control" _
                                           , "Item" & basXML.PF_XMLSTRING_INDEX("ButtonOK") _
                                           , "MsgBox" & basXML.PF_XMLSTRING_INDEX("AllRangeOut") _
                                           , Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Exit Sub
        Else
            ' If some entries were valid and others were out of range, a warning is shown but the
            ' valid ones are still returned.
            If bRet = True Then
                '納品書印刷範囲外のメッセージを表示
                basXML.PF_XMLMSGBOX(BasConst.PD_SYSTEM_SETTING.sRunMessageXML _
                                               , "DspMessage" _
                                               , Me.Name _
                                               , "Control" _
                                               , "Item" & basXML.PF_XMLSTRING_INDEX("ButtonOK") _
                                               , "MsgBox" & basXML.PF_XMLSTRING_INDEX("RangeOut") _
                                               , Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            End If
            ' Sorting ascending is the only ordering the result gets. Duplicates are not removed.
            CS_SelectID.Sort()
            ReDim CS_ArryID(CS_SelectID.Count - 1)
            If CS_Kushizashi = False Then
                For j As Integer = 0 To CS_SelectID.Count - 1
                    ' Subtracts 1 to turn the typed number into a zero-based row index. For
                    ' example, "3" becomes 2.
                    CS_ArryID(j) = CType(CS_SelectID(j).ToString, Integer) - 1
                Next
            Else
                For j As Integer = 0 To CS_SelectID.Count - 1
                    ' In Kushizashi mode numbers are returned as typed, in the range 1 to CS_End.
                    CS_ArryID(j) = CType(CS_SelectID(j).ToString, Integer)
                Next
            End If
            ' DialogResult is set before Close so the caller's ShowDialog returns OK.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            'フォームを閉じる
            Close()
            'フォーム内で使われているリソースを解放する
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    '''   "キャンセル"ボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントのデータ</param>
    ''' <remarks></remarks>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' Cancel leaves CS_ArryID as it was, so the caller should read it only after an OK result.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        'フォームを閉じる
        Close()
        'フォーム内で使われているリソースを解放する
        Me.Dispose()
    End Sub

End Class
