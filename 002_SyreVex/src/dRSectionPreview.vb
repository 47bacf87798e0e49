Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml

''' <summary>
''' One instance holds the state of one preview session; the page handlers and the toolbar handlers
''' both change the fields below, so what a render shows depends on the last handler that set them.
''' </summary>
Public Class dRSectionPreview
#Region "構造定義"

#End Region
#Region "プロパティ定義"

    ''' <summary>
    ''' Chooses the report: "radioSingle", "radioA4", "MailSortingList", "MailSortingListSumLine",
    ''' "MailSortingListKeso" or "PostageList". Load compares it with these exact strings; any other
    ''' value gets no PrintPage handler, hides the extra toolbar buttons and goes down the slip data
    ''' path.
    ''' </summary>
    Public Property customFormatName As String = Nothing
    ''' <summary>
    ''' Number of pieces per Warifu bundle. It is the divisor in the Psu query, in the slip split in
    ''' Load and in every Math.Ceiling that prints the Warifu count, so it must not be zero. With
    ''' 200, a Kuwake of 450 pieces needs 3 slips.
    ''' </summary>
    Public Property customNumberOfUnity As Integer = 200
    ''' <summary>
    ''' Appended as it stands after Order By in every MailTotal query, so it has to be valid Access
    ''' SQL for the tables of that query, including the joined YBNO_KESO table in the Keso format.
    ''' </summary>
    Public Property customOrderby As String = "KuwakeNo Asc"
    ''' <summary>
    ''' SQL text for the postage list data; only the PostageList format reads it, over
    ''' PDCONNECTION_POST.
    ''' </summary>
    Public Property customSource As String = Nothing
    ''' <summary>
    ''' Reference unit price for the postage list's discount column, which prints 1 − UnitPrice ÷
    ''' customPrice, so it needs a nonzero value for a meaningful percentage.
    ''' </summary>
    Public Property customPrice As Integer = 0
    ''' <summary>
    ''' When True, each fixed slip layout draws S_BMPMARU and the user layout draws its elements
    ''' whose ImgBmpFile is "MaruBA".
    ''' </summary>
    Public Property csMaruBA As Boolean = False
    ''' <summary>
    ''' Discount mark selector. Load loads Discount2 or Discount3 for the values 2 and 3 and
    ''' Discount1 for anything else; the fixed layouts draw the mark only for 1 to 3, while the user
    ''' layout draws it for any nonzero value.
    ''' </summary>
    Public Property csDiscount As Byte = 0
    ''' <summary>
    ''' Chooses how the Kuwake code is padded and split on slips; the adjustment at the top of each
    ''' layout routine reads it.
    ''' </summary>
    Public Property csXXDsp As Boolean = False
    ''' <summary>
    ''' Adds the sMdbName of PD_SYSTEM_SETTING to each slip, or enables ImgDataNo 7 in the user
    ''' layout.
    ''' </summary>
    Public Property csFileName As Boolean = False
    ''' <summary>
    ''' Adds the current date to each slip, or enables ImgDataNo 8 in the user layout.
    ''' </summary>
    Public Property csDatePrint As Boolean = False
    ''' <summary>
    ''' When True, the subtotal list prints an extra Title label from the message XML just above the
    ''' data name line.
    ''' </summary>
    Public Property csMoveSection As Boolean = False

#End Region
#Region "定数定義"

#End Region
#Region "変数定義"

    ''' <summary>
    ''' Rows of the current report. Load fills or replaces it, then every PrintPage handler and both
    ''' CSV exports read it by index; for the slip formats each row is already one slip after the
    ''' Psu split.
    ''' </summary>
    Private S_DATATABLE_MAILTOTAL As New DataTable '郵便物テーブル
    ''' <summary>
    ''' 1-based page number shown in txtPage. The list and postage handlers derive their first row
    ''' from it, the slip handlers count pages with it against ToPage, and the handlers set it back
    ''' when a job ends.
    ''' </summary>
    Private S_PAGECOUNT As Integer = 1 'ページカウント
    ''' <summary>
    ''' Index of the row the next slip is drawn from. Only the Warifu handlers and the navigation
    ''' code use it; the single and A4 handlers advance it as they draw.
    ''' </summary>
    Private S_DATATABLE_ROWS As Integer = 0 'テーブルロー
    ''' <summary>
    ''' Set to 1 by the navigation handlers and to a remaining slip count in the print dialog's list
    ''' branch.
    ''' </summary>
    Private S_COPIES As Integer = 0
    ''' <summary>
    ''' Layout selector: 0 medium, 1 large, 2 small, any other value the table-driven user layout.
    ''' Nothing assigned to a Byte is 0, so medium applies until Load or a menu item sets it.
    ''' </summary>
    Private S_LAYOUT As Byte = Nothing
    ''' <summary>
    ''' When False, the next PrintPage call ends the document after one page and sets this to True.
    ''' Every preview refresh clears it first, so the preview control shows just the page that the
    ''' navigation state points at.
    ''' </summary>
    Private S_PREVIEWCHECK As Boolean = Nothing
    ''' <summary>
    ''' Rows of WarifuImage, one per element of the user layout. It stays Nothing while that table
    ''' does not exist, which is why Load disables the custom layout item in that case.
    ''' </summary>
    Private S_TBLLAYOUT As DataTable = Nothing
    ''' <summary>
    ''' Row stride for the collated A4 order, the ceiling of the row count ÷ 10: 23 slips give 3, so
    ''' three sheets are printed and sheet n starts at row n − 1.
    ''' </summary>
    Private S_A4STEPUP As Integer = 1
    ''' <summary>
    ''' While the subtotal table is built in Load, the MailNo length of the previous row, so a
    ''' change in length marks where a subtotal belongs.
    ''' </summary>
    Private S_NUMBERDIGIT As Integer = Nothing
    ''' <summary>
    ''' Load can replace this instance through S_DRIVERSET, so PrintPage handlers must be attached
    ''' only after that call.
    ''' </summary>
    Private S_PRINTDOC As New PrintDocument 'プリントドキュメント
    Private S_PAPERNAME As String = ""
    ''' <summary>
    ''' Top and left offsets in millimetres: page margin minus the printer's hard margin, both in
    ''' hundredths of an inch, times 0.254. Load, the page setup and the print dialog recompute them
    ''' whenever margins may change.
    ''' </summary>
    Private S_MARGINTOP As Single = Nothing
    Private S_MARGINLEFT As Single = Nothing
    ''' <summary>
    ''' Start-up bitmaps that Load replaces; the user layout draws clones of them rather than the
    ''' shared instances.
    ''' </summary>
    Private S_BMPMARU As Bitmap = New Bitmap(My.Resources.MaruBA_M)
    Private S_BMPDISC As Bitmap = New Bitmap(My.Resources.Discount1)

#End Region
#Region "外部呼び出し"

    ''' <summary>外部プリンタ ハンドル取得呼び出し</summary>
    <DllImport("winspool.drv", EntryPoint:="OpenPrinterW", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function OpenPrinter(ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    End Function


    ''' <summary>外部プリンタ解放呼び出し</summary>
    <DllImport("winspool.Drv", EntryPoint:="ClosePrinter", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean

    End Function

    ''' <summary>外部プリンタ ドキュメントプロパティ取得呼び出し</summary>
    <DllImport("winspool.Drv", EntryPoint:="DocumentPropertiesW", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function DocumentProperties(ByVal hWnd As IntPtr, ByVal hPrinter As IntPtr, <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String, ByVal pDevModeOutput As IntPtr, ByVal pDevModeInput As IntPtr, ByVal fMode As Integer) As Integer

    End Function

    ''' <summary>外部メモリ ロック呼び出し</summary>
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GlobalLock(hmem As IntPtr) As IntPtr

    End Function

    ''' <summary>外部メモリ 開放呼び出し</summary>
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GlobalFree(hmem As IntPtr) As Integer

    End Function

    ''' <summary>外部メモリ ロック解除呼び出し</summary>
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GlobalUnlock(hMem As IntPtr) As Integer

    End Function

#End Region
#Region "プロシージャ定義(内部処理)"

    ''' <summary>割符プリント 小 > レイアウト設定</summary>
    ''' <param name="E_GRAPHICS">グラフィック</param>
    ''' <param name="strKuwakeKubun">区分</param>
    ''' <param name="intKuwakePage">区分ページ数</param>
    ''' <param name="sngLeft">印刷開始位置 Left</param>
    ''' <param name="sngTop">印刷開始位置 Top</param>
    ''' <remarks></remarks>
    Private Sub S_LAYOUT_WARIFUSMALL(ByVal E_GRAPHICS As S_PAGEGRAPHICS, ByVal strKuwakeKubun As String, ByVal intKuwakePage As Integer, ByVal sngLeft As Single, ByVal sngTop As Single)
        '割符表示調整処理
        If Me.csXXDsp Then

            ' With csXXDsp every code except "雑" is padded with X to at least five characters and
            ' split three plus two: "123" becomes "123XXXXX" and then "123-XX", "12345" becomes
            ' "123-45", and "1" becomes "1XX-XX". The caller has already removed any X from the
            ' stored code.
            If Not strKuwakeKubun = "雑" Then
                strKuwakeKubun += "XXXXX"
                strKuwakeKubun = strKuwakeKubun.Substring(0, 3) + "-" + strKuwakeKubun.PadRight(5).Substring(3, 2)
            End If
        Else
            ' Without csXXDsp only codes longer than three characters are split. PadRight(5) keeps
            ' Substring(3, 2) in range, so "1234" becomes "123-4 " with a trailing space, while
            ' "123" is printed unchanged.
            If strKuwakeKubun.Length > 3 Then
                strKuwakeKubun = strKuwakeKubun.Substring(0, 3) + "-" + strKuwakeKubun.PadRight(5).Substring(3, 2)
            End If
        End If

        ' All coordinates below are millimetres from the slip's top-left corner (sngLeft, sngTop),
        ' because each caller sets PageUnit to Millimeter before calling.
        With E_GRAPHICS
            'オブジェクト定義
            Dim fontKuwakeKubun As Font = New Font("ＭＳ ゴシック", 28)
            Dim StringFormatKuwakeKubun As StringFormat = New StringFormat

            ' The MaruBA mark sits 3 mm in and 35 mm down, drawn 15 mm square, to the left of the
            ' count text.
            If csMaruBA Then
                .DrawImage(S_BMPMARU, sngLeft + 3, sngTop + 35, 15, 15)
            End If

            ' A csDiscount of 0 or above 3 draws no discount mark in this layout.
            Select Case Me.csDiscount
                Case 1 To 3
                    .DrawImage(S_BMPDISC, sngLeft + 1, sngTop + 55, 10, 20)
            End Select

            '区分表示
            StringFormatKuwakeKubun.Alignment = StringAlignment.Far
            ' No StringFormat is passed here, so the Far alignment just set does not move the
            ' large Kuwake code; it applies only to the page-start number further down.
            .DrawString(strKuwakeKubun, fontKuwakeKubun, Brushes.Black, sngLeft + 3, sngTop + 20)

            '件数表示
            fontKuwakeKubun = New Font("ＭＳ ゴシック", 11)
            ' The slip's place within its Kuwake as Cnt/Psu, for example "2/3" for the second of
            ' three slips; Cnt is filled by the slip split in Load.
            .DrawString(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Cnt").ToString & "/" & S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Psu").ToString, fontKuwakeKubun, Brushes.Black, sngLeft + 33, sngTop + 42)

            '区分№表示
            .DrawString("区分№ " & S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("KuwakeNo").ToString, fontKuwakeKubun, Brushes.Black, sngLeft + 13, sngTop + 50)

            '区分範囲印刷
            .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("PageStart").ToString).ToString("#,##0"), fontKuwakeKubun, Brushes.Black, sngLeft + 27, sngTop + 60, StringFormatKuwakeKubun)
            ' The start number is right-aligned ending at 27 mm and the end number starts at 34
            ' mm, so the tilde at 28 mm stays between them whatever their digit counts.
            .DrawString("～", fontKuwakeKubun, Brushes.Black, sngLeft + 28, sngTop + 60)
            StringFormatKuwakeKubun.Alignment = StringAlignment.Near
            .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("PageEnd").ToString).ToString("#,##0"), fontKuwakeKubun, Brushes.Black, sngLeft + 34, sngTop + 60, StringFormatKuwakeKubun)

            '割符最終ページ印刷
            StringFormatKuwakeKubun.Alignment = StringAlignment.Far
            ' Right-aligned ending at 38 mm: the piece count of this slip, which after the split
            ' in Load is at most customNumberOfUnity.
            .DrawString(intKuwakePage.ToString("#,##0") & "通", fontKuwakeKubun, Brushes.Black, sngLeft + 38, sngTop + 70, StringFormatKuwakeKubun)

            '郵便物件数表示
            StringFormatKuwakeKubun.Alignment = StringAlignment.Near
            ' The two footer lines are 4 mm apart, at 80 and 84 mm down, and each appears only
            ' when its cs flag is set.
            fontKuwakeKubun = New Font("ＭＳ ゴシック", 10)
            If Me.csFileName Then
                .DrawString("データ名:" & PD_SYSTEM_SETTING.sMdbName.ToString, fontKuwakeKubun, Brushes.Black, sngLeft + 5, sngTop + 80, StringFormatKuwakeKubun)
            End If
            If Me.csDatePrint Then
                ' The date is the day the page is rendered, not a date taken from the data.
                .DrawString("処理日付:" & Today.ToString("yyyy/MM/dd"), fontKuwakeKubun, Brushes.Black, sngLeft + 5, sngTop + 84, StringFormatKuwakeKubun)
            End If
        End With
    End Sub

    ''' <summary>割符プリント > レイアウト設定</summary>
    ''' <remarks></remarks>
    Private Sub S_LAYOUT_WARIFUEDIT()
        Dim DLG_REF As New SyreVex.dRSectionWarifuFormat

        '割符プリント レイアウト変更 ダイアログ表示
        DLG_REF.StartPosition = FormStartPosition.CenterParent
        DLG_REF.ShowDialog()
    End Sub


    ''' <summary>割符プリント 大 > レイアウト設定</summary>
    ''' <param name="E_GRAPHICS">グラフィック</param>
    ''' <param name="strKuwakeKubun">区分</param>
    ''' <param name="intKuwakePage">区分ページ数</param>
    ''' <param name="sngLeft">印刷開始位置 Left</param>
    ''' <param name="sngTop">印刷開始位置 Top</param>
    ''' <remarks></remarks>
    Private Sub S_LAYOUT_WARIFULARGE(ByVal E_GRAPHICS As S_PAGEGRAPHICS, ByVal strKuwakeKubun As String, ByVal intKuwakePage As Integer, ByVal sngLeft As Single, ByVal sngTop As Single)
        '割符表示調整処理
        If Me.csXXDsp Then

            ' Same code adjustment as the small layout; the three fixed layouts differ only in
            ' font sizes, 28, 48 or 36 points for the code and 11, 20 or 16 points for the piece
            ' count.
            If Not strKuwakeKubun = "雑" Then
                strKuwakeKubun += "XXXXX"
                strKuwakeKubun = strKuwakeKubun.Substring(0, 3) + "-" + strKuwakeKubun.PadRight(5).Substring(3, 2)
            End If
        Else
            If strKuwakeKubun.Length > 3 Then
                strKuwakeKubun = strKuwakeKubun.Substring(0, 3) + "-" + strKuwakeKubun.PadRight(5).Substring(3, 2)
            End If
        End If

        With E_GRAPHICS
            'オブジェクト定義
            Dim fontKuwakeKubun As Font = New Font("ＭＳ ゴシック", 48)
            Dim StringFormatKuwakeKubun As StringFormat = New StringFormat

            If csMaruBA Then
                .DrawImage(S_BMPMARU, sngLeft + 3, sngTop + 35, 15, 15)
            End If

            Select Case Me.csDiscount
                Case 1 To 3
                    .DrawImage(S_BMPDISC, sngLeft + 1, sngTop + 55, 10, 20)
            End Select

            '区分表示
            StringFormatKuwakeKubun.Alignment = StringAlignment.Far
            .DrawString(strKuwakeKubun, fontKuwakeKubun, Brushes.Black, sngLeft + 3, sngTop + 20)

            '件数表示
            fontKuwakeKubun = New Font("ＭＳ ゴシック", 11)
            .DrawString(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Cnt").ToString & "/" & S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Psu").ToString, fontKuwakeKubun, Brushes.Black, sngLeft + 33, sngTop + 42)

            '区分№表示
            .DrawString("区分№ " & S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("KuwakeNo").ToString, fontKuwakeKubun, Brushes.Black, sngLeft + 13, sngTop + 50)

            '区分範囲印刷
            .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("PageStart").ToString).ToString("#,##0"), fontKuwakeKubun, Brushes.Black, sngLeft + 27, sngTop + 60, StringFormatKuwakeKubun)
            ' Near is set before the tilde here, so the tilde, drawn without a format, and the end
            ' number both start at their x positions, which gives the same result as the other
            ' layouts.
            StringFormatKuwakeKubun.Alignment = StringAlignment.Near
            .DrawString("～", fontKuwakeKubun, Brushes.Black, sngLeft + 28, sngTop + 60)
            .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("PageEnd").ToString).ToString("#,##0"), fontKuwakeKubun, Brushes.Black, sngLeft + 34, sngTop + 60, StringFormatKuwakeKubun)

            '割符最終ページ印刷
            fontKuwakeKubun = New Font("ＭＳ ゴシック", 20)
            ' The piece count uses 20 points in this layout; being right-aligned at 38 mm, the
            ' larger text grows leftward rather than past the slip.
            StringFormatKuwakeKubun.Alignment = StringAlignment.Far
            .DrawString(intKuwakePage.ToString("#,##0") & "通", fontKuwakeKubun, Brushes.Black, sngLeft + 38, sngTop + 70, StringFormatKuwakeKubun)

            '郵便物件数表示
            StringFormatKuwakeKubun.Alignment = StringAlignment.Near
            fontKuwakeKubun = New Font("ＭＳ ゴシック", 10)
            If Me.csFileName Then
                .DrawString("データ名:" & PD_SYSTEM_SETTING.sMdbName.ToString, fontKuwakeKubun, Brushes.Black, sngLeft + 5, sngTop + 80, StringFormatKuwakeKubun)
            End If
            If Me.csDatePrint Then
                .DrawString("処理日付:" & Today.ToString("yyyy/MM/dd"), fontKuwakeKubun, Brushes.Black, sngLeft + 5, sngTop + 84, StringFormatKuwakeKubun)
            End If
        End With
    End Sub

    ''' <summary>割符プリント 標準 > レイアウト設定</summary>
    ''' <param name="E_GRAPHICS">グラフィック</param>
    ''' <param name="strKuwakeKubun">区分</param>
    ''' <param name="intKuwakePage">区分ページ数</param>
    ''' <param name="sngLeft">印刷開始位置 Left</param>
    ''' <param name="sngTop">印刷開始位置 Top</param>
    ''' <remarks></remarks>
    Private Sub S_LAYOUT_WARIFUMEDIUM(ByVal E_GRAPHICS As S_PAGEGRAPHICS, ByVal strKuwakeKubun As String, ByVal intKuwakePage As Integer, ByVal sngLeft As Single, ByVal sngTop As Single)
        '割符表示調整処理
        If Me.csXXDsp Then

            If Not strKuwakeKubun = "雑" Then
                strKuwakeKubun += "XXXXX"
                strKuwakeKubun = strKuwakeKubun.Substring(0, 3) + "-" + strKuwakeKubun.PadRight(5).Substring(3, 2)
            End If
        Else
            If strKuwakeKubun.Length > 3 Then
                strKuwakeKubun = strKuwakeKubun.Substring(0, 3) + "-" + strKuwakeKubun.PadRight(5).Substring(3, 2)
            End If
        End If

        With E_GRAPHICS
            'オブジェクト定義
            Dim fontKuwakeKubun As Font = New Font("ＭＳ ゴシック", 36)
            ' The medium layout, selected by S_LAYOUT 0 and the default when no user layout
            ' exists, uses a 36-point code and a 16-point piece count at the same positions.
            Dim StringFormatKuwakeKubun As StringFormat = New StringFormat

            If csMaruBA Then
                .DrawImage(S_BMPMARU, sngLeft + 3, sngTop + 35, 15, 15)
            End If

            Select Case Me.csDiscount
                Case 1 To 3
                    .DrawImage(S_BMPDISC, sngLeft + 1, sngTop + 55, 10, 20)
            End Select

            '区分表示
            StringFormatKuwakeKubun.Alignment = StringAlignment.Far
            .DrawString(strKuwakeKubun, fontKuwakeKubun, Brushes.Black, sngLeft + 3, sngTop + 20)

            '件数表示
            fontKuwakeKubun = New Font("ＭＳ ゴシック", 11)
            .DrawString(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Cnt").ToString & "/" & S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Psu").ToString, fontKuwakeKubun, Brushes.Black, sngLeft + 33, sngTop + 42)

            '区分№表示
            .DrawString("区分№ " & S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("KuwakeNo").ToString, fontKuwakeKubun, Brushes.Black, sngLeft + 13, sngTop + 50)

            '区分範囲印刷
            .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("PageStart").ToString).ToString("#,##0"), fontKuwakeKubun, Brushes.Black, sngLeft + 27, sngTop + 60, StringFormatKuwakeKubun)
            .DrawString("～", fontKuwakeKubun, Brushes.Black, sngLeft + 28, sngTop + 60)
            StringFormatKuwakeKubun.Alignment = StringAlignment.Near
            .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("PageEnd").ToString).ToString("#,##0"), fontKuwakeKubun, Brushes.Black, sngLeft + 34, sngTop + 60, StringFormatKuwakeKubun)

            '割符最終ページ印刷
            StringFormatKuwakeKubun.Alignment = StringAlignment.Far
            fontKuwakeKubun = New Font("ＭＳ ゴシック", 16)
            .DrawString(intKuwakePage.ToString("#,##0") & "通", fontKuwakeKubun, Brushes.Black, sngLeft + 38, sngTop + 70, StringFormatKuwakeKubun)

            '郵便物件数表示
            fontKuwakeKubun = New Font("ＭＳ ゴシック", 10)
            StringFormatKuwakeKubun.Alignment = StringAlignment.Near
            If Me.csFileName Then
                .DrawString("データ名:" & PD_SYSTEM_SETTING.sMdbName.ToString, fontKuwakeKubun, Brushes.Black, sngLeft + 5, sngTop + 80, StringFormatKuwakeKubun)
            End If
            If Me.csDatePrint Then
                .DrawString("処理日付:" & Today.ToString("yyyy/MM/dd"), fontKuwakeKubun, Brushes.Black, sngLeft + 5, sngTop + 84, StringFormatKuwakeKubun)
            End If
        End With
    End Sub

    ''' <summary>割符プリント ユーザー > レイアウト設定</summary>
    ''' <param name="E_GRAPHICS">グラフィック</param>
    ''' <param name="strKuwakeKubun">区分</param>
    ''' <param name="intKuwakePage">区分ページ数</param>
    ''' <param name="sngLeft">印刷開始位置 Left</param>
    ''' <param name="sngTop">印刷開始位置 Top</param>
    ''' <remarks></remarks>
    Private Sub S_LAYOUT_WARIFUUSER(ByVal E_GRAPHICS As S_PAGEGRAPHICS, ByVal strKuwakeKubun As String, ByVal intKuwakePage As Integer, ByVal sngLeft As Single, ByVal sngTop As Single)
        '割符表示調整処理
        If Me.csXXDsp Then

            ' The code is adjusted the same way before any element reads it, so an element with
            ' ImgDataNo 0 prints the adjusted form, such as "123-45".
            If Not strKuwakeKubun = "雑" Then
                strKuwakeKubun += "XXXXX"
                strKuwakeKubun = strKuwakeKubun.Substring(0, 3) + "-" + strKuwakeKubun.PadRight(5).Substring(3, 2)
            End If
        Else
            If strKuwakeKubun.Length > 3 Then
                strKuwakeKubun = strKuwakeKubun.Substring(0, 3) + "-" + strKuwakeKubun.PadRight(5).Substring(3, 2)
            End If
        End If

        ' Bitmap of the current image element; each element gets its own instance, which is
        ' disposed as soon as it is drawn.
        Dim m_BmpImage As Bitmap = Nothing

        With E_GRAPHICS
            'オブジェクト定義
            Dim fontKuwakeKubun As Font = New Font("ＭＳ ゴシック", 36)
            Dim StringFormatKuwakeKubun As StringFormat = New StringFormat
            ' Layout box for text elements; it stays at the origin because each element's position
            ' is applied through TranslateTransform instead.
            Dim rectImageTextPosition As RectangleF = Nothing
            Dim strImageText As String = ""

            ' Each WarifuImage row is one element, drawn in table order, so later rows paint over
            ' earlier ones where they overlap. Numeric columns are read through ToString and then
            ' CSng or Integer.Parse, so an empty cell throws and stops the page.
            For i = 0 To S_TBLLAYOUT.Rows.Count - 1
                '定義したレイアウトでオブジェクトのセッティング
                fontKuwakeKubun = New Font(S_TBLLAYOUT.Rows(i)("ImgFontName").ToString, CSng(S_TBLLAYOUT.Rows(i)("ImgFontSize").ToString))
                ' ImgAlign "1" right-aligns text inside its box and any other value left-aligns
                ' it; for image elements the same column selects the fit mode further down.
                Select Case S_TBLLAYOUT.Rows(i)("ImgAlign").ToString
                    Case "1"
                        StringFormatKuwakeKubun.Alignment = StringAlignment.Far
                    Case Else
                        StringFormatKuwakeKubun.Alignment = StringAlignment.Near
                End Select
                StringFormatKuwakeKubun.Trimming = StringTrimming.None
                ' NoWrap and NoClip let text run past the box rather than wrapping onto a second
                ' line or being cut at its edge.
                StringFormatKuwakeKubun.FormatFlags = StringFormatFlags.FitBlackBox Or StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                rectImageTextPosition = New RectangleF(0, 0, CSng(S_TBLLAYOUT.Rows(i)("ImgWidth").ToString), CSng(S_TBLLAYOUT.Rows(i)("ImgHeight").ToString))

                '印刷処理
                Select Case S_TBLLAYOUT.Rows(i)("ImgType").ToString
                    ' ImgType "11" is an image, "12" draws nothing, "0" is fixed text and any
                    ' other value is a data field chosen by ImgDataNo.
                    Case "11"
                        'image
                        Dim intBmpWidth As Integer
                        Dim intBmpHeight As Integer

                        Select Case S_TBLLAYOUT.Rows(i)("ImgBmpFile").ToString
                            ' Built-in images are clones of the shared bitmaps because m_BmpImage
                            ' is disposed after each element; disposing S_BMPMARU or S_BMPDISC
                            ' themselves would leave later slips with nothing to draw.
                            Case "MaruBA"
                                ' Continue For skips the element when its option is off; no
                                ' transform has been applied at this point, so nothing needs
                                ' resetting before the next element.
                                If Not csMaruBA Then
                                    Continue For
                                End If

                                m_BmpImage = S_BMPMARU.Clone(New Rectangle(0, 0, S_BMPMARU.Width, S_BMPMARU.Height), S_BMPMARU.PixelFormat)

                            Case "Discount"
                                Select Case Me.csDiscount
                                    Case 0
                                        Continue For
                                    Case Else
                                        m_BmpImage = S_BMPDISC.Clone(New Rectangle(0, 0, S_BMPDISC.Width, S_BMPDISC.Height), S_BMPDISC.PixelFormat)
                                End Select
                            ' Any other name is taken as a file path; when the file is absent, the
                            ' ImageFileNothing resource is drawn in its place so the element still
                            ' shows where it sits.
                            Case Else
                                If Not PF_FILEEXISTS(S_TBLLAYOUT.Rows(i)("ImgBmpFile").ToString) Then
                                    m_BmpImage = New Bitmap(My.Resources.ImageFileNothing)
                                Else
                                    m_BmpImage = New Bitmap(S_TBLLAYOUT.Rows(i)("ImgBmpFile").ToString)
                                End If
                        End Select


                        intBmpWidth = m_BmpImage.Width
                        intBmpHeight = m_BmpImage.Height

                        ' ImgAutoSet 1 makes white pixels transparent so the image's background
                        ' does not cover text or images drawn earlier.
                        If Integer.Parse(S_TBLLAYOUT.Rows(i)("ImgAutoSet").ToString) = 1 Then
                            m_BmpImage.MakeTransparent(Color.White)
                        End If

                        ' The origin is moved before rotating so the rotated image is placed
                        ' relative to the element's position: for 90 degrees it shifts ImgWidth to
                        ' the left, for 180 to the opposite corner of the ImgWidth by ImgHeight
                        ' box, for 270 ImgHeight down, and for any other angle to the position
                        ' itself.
                        Select Case Integer.Parse(S_TBLLAYOUT.Rows(i)("ImgKakudo").ToString)
                            Case 90
                                .TranslateTransform(sngLeft + CSng(S_TBLLAYOUT.Rows(i)("ImgLeft")) - CSng(S_TBLLAYOUT.Rows(i)("ImgWidth")), sngTop + CSng(S_TBLLAYOUT.Rows(i)("ImgTop")))
                            Case 180
                                .TranslateTransform(sngLeft + CSng(S_TBLLAYOUT.Rows(i)("ImgLeft")) + CSng(S_TBLLAYOUT.Rows(i)("ImgWidth")), sngTop + CSng(S_TBLLAYOUT.Rows(i)("ImgTop")) + CSng(S_TBLLAYOUT.Rows(i)("ImgHeight")))
                            Case 270
                                .TranslateTransform(sngLeft + CSng(S_TBLLAYOUT.Rows(i)("ImgLeft")), sngTop + CSng(S_TBLLAYOUT.Rows(i)("ImgTop")) + CSng(S_TBLLAYOUT.Rows(i)("ImgHeight")))
                            Case Else
                                .TranslateTransform(sngLeft + CSng(S_TBLLAYOUT.Rows(i)("ImgLeft")), sngTop + CSng(S_TBLLAYOUT.Rows(i)("ImgTop")))
                        End Select

                        ' Rotation is about the shifted origin, in degrees, turning clockwise on
                        ' the page because the y axis points down.
                        .RotateTransform(CSng(S_TBLLAYOUT.Rows(i)("ImgKakudo")))
                        ' ImgAlign 4 and 6 stretch the image to the box, with width and height
                        ' exchanged at 90 and 270 degrees; 5 keeps the aspect ratio; any other
                        ' value draws nothing for the element but still disposes its bitmap.
                        Select Case Integer.Parse(S_TBLLAYOUT.Rows(i)("ImgAlign").ToString)
                            Case 4, 6
                                Select Case Integer.Parse(S_TBLLAYOUT.Rows(i)("ImgKakudo").ToString)
                                    Case 90, 270
                                        .DrawImage(m_BmpImage, 0, 0, CSng(S_TBLLAYOUT.Rows(i)("ImgHeight")), CSng(S_TBLLAYOUT.Rows(i)("ImgWidth")))
                                    Case Else
                                        .DrawImage(m_BmpImage, 0, 0, CSng(S_TBLLAYOUT.Rows(i)("ImgWidth")), CSng(S_TBLLAYOUT.Rows(i)("ImgHeight")))
                                End Select
                            ' sngBmp is the smaller of box height ÷ image height and box width ÷
                            ' image width, each image side being its pixel count times PD_PIXELSMM
                            ' for that axis. For an image measuring 80 by 20 in those units inside
                            ' a 40 by 20 box, 20 ÷ 20 = 1 and 40 ÷ 80 = 0.5, so the scale is 0.5
                            ' and it is drawn 40 by 10.
                            Case 5
                                Dim sngBmp As Single = 0
                                Select Case Integer.Parse(S_TBLLAYOUT.Rows(i)("ImgKakudo").ToString)
                                    ' At 90 and 270 degrees the image's width lies along the box's
                                    ' height, so each image side is compared with the other box
                                    ' side.
                                    Case 90, 270
                                        If CSng(S_TBLLAYOUT.Rows(i)("ImgHeight")) / (intBmpWidth * BasConst.PD_PIXELSMM_X) <= CSng(S_TBLLAYOUT.Rows(i)("ImgWidth")) / (intBmpHeight * BasConst.PD_PIXELSMM_Y) Then
                                            sngBmp = CSng(S_TBLLAYOUT.Rows(i)("ImgHeight")) / (intBmpWidth * BasConst.PD_PIXELSMM_X)
                                        Else
                                            sngBmp = CSng(S_TBLLAYOUT.Rows(i)("ImgWidth")) / (intBmpHeight * BasConst.PD_PIXELSMM_Y)
                                        End If
                                    Case Else
                                        If CSng(S_TBLLAYOUT.Rows(i)("ImgHeight")) / (intBmpHeight * BasConst.PD_PIXELSMM_Y) <= CSng(S_TBLLAYOUT.Rows(i)("ImgWidth")) / (intBmpWidth * BasConst.PD_PIXELSMM_X) Then
                                            sngBmp = CSng(S_TBLLAYOUT.Rows(i)("ImgHeight")) / (intBmpHeight * BasConst.PD_PIXELSMM_Y)
                                        Else
                                            sngBmp = CSng(S_TBLLAYOUT.Rows(i)("ImgWidth")) / (intBmpWidth * BasConst.PD_PIXELSMM_X)
                                        End If
                                End Select

                                .DrawImage(m_BmpImage, 0, 0, intBmpWidth * BasConst.PD_PIXELSMM_X * sngBmp, intBmpHeight * BasConst.PD_PIXELSMM_Y * sngBmp)
                        End Select
                        ' Disposed right away so only one bitmap is held per element; setting
                        ' Nothing keeps the check after the loop from disposing it a second time.
                        m_BmpImage.Dispose()
                        m_BmpImage = Nothing

                    Case "12"
                        'Object Compornent
                    Case Else
                        'Text
                        Select Case S_TBLLAYOUT.Rows(i)("ImgType").ToString
                            Case "0"
                                strImageText = S_TBLLAYOUT.Rows(i)("ImgText").ToString
                            Case Else
                                ' ImgDataNo picks the field: 0 the adjusted code, 1 KuwakeNo, 2
                                ' and 3 PageStart and PageEnd, 4 the pieces on this slip, 5 Cnt, 6
                                ' Psu, 7 sMdbName and 8 the date when their flags are on. Any
                                ' other number leaves strImageText as the previous element set it.
                                Select Case S_TBLLAYOUT.Rows(i)("ImgDataNo").ToString
                                    Case "0"
                                        strImageText = strKuwakeKubun
                                    Case "1"
                                        strImageText = S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("KuwakeNo").ToString
                                    Case "2"
                                        strImageText = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("PageStart").ToString).ToString("#,##0")
                                    Case "3"
                                        strImageText = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("PageEnd").ToString).ToString("#,##0")
                                    Case "4"
                                        strImageText = intKuwakePage.ToString("#,##0")
                                    Case "5"
                                        strImageText = S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Cnt").ToString
                                    Case "6"
                                        strImageText = S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Psu").ToString
                                    Case "7"
                                        If csFileName Then
                                            strImageText = PD_SYSTEM_SETTING.sMdbName
                                        Else
                                            strImageText = ""
                                        End If
                                    Case "8"
                                        If csDatePrint Then
                                            strImageText = Today.ToString("yyyy/MM/dd")
                                        Else
                                            strImageText = ""
                                        End If
                                End Select
                        End Select

                        ' Move to the element's position, then squeeze horizontally: ImgHenpei is
                        ' a percentage, so 80 draws text at 0.8 of its normal width and full
                        ' height. Scaling after translating keeps the element's top-left corner
                        ' fixed.
                        .TranslateTransform(sngLeft + CSng(S_TBLLAYOUT.Rows(i)("ImgLeft").ToString), sngTop + CSng(S_TBLLAYOUT.Rows(i)("ImgTop").ToString))
                        .ScaleTransform(CSng(S_TBLLAYOUT.Rows(i)("ImgHenpei").ToString) * 0.01F, 1)
                        .DrawString(strImageText, fontKuwakeKubun, Brushes.Black, rectImageTextPosition, StringFormatKuwakeKubun)
                End Select
                'オブジェクトを再設定
                .ScaleTransform(1, 1)
                ' ResetTransform clears translation, rotation and scale so the next element starts
                ' from the page origin; without it the transforms of successive elements would add
                ' up. The ScaleTransform(1, 1) just before changes nothing.
                .ResetTransform()
            Next
        End With

        If Not m_BmpImage Is Nothing Then m_BmpImage.Dispose()
    End Sub

    ''' <summary>割符単票プリント設定</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub S_PRINTPAGE_WARIFUSINGLE(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        'グラフィック定義
        Dim E_GRAPHICS As New S_PAGEGRAPHICS(e.Graphics)

        'ペン定義
        E_GRAPHICS.PageUnit = GraphicsUnit.Millimeter
        Dim UserPen As New Pen(Brushes.Black, 0.2)

        '標準部分の定義
        Dim intKuwakePage As Integer = 0
        ' Pages of this row is the piece count of this slip after the split in Load, and the X
        ' characters are removed from the code so the layout routine can pad it again its own way.
        Dim strKuwakeKubun As String = ""
        Dim intProgPage As Integer = 1
        Dim intPageCount As Integer = 0
        Dim intPageEnd As Integer = 0

        '区分内ページ数取得
        intKuwakePage = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Pages").ToString)

        '区分取得
        strKuwakeKubun = S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("KuwakeKubun").ToString.Replace("X", "")

        'レイアウトフォーマット選択
        Select Case Me.S_LAYOUT
            ' S_LAYOUT chooses the routine, and each draws one slip at the page's top-left offset
            ' in millimetres.
            Case 0
                Call S_LAYOUT_WARIFUMEDIUM(E_GRAPHICS, strKuwakeKubun, intKuwakePage, S_MARGINLEFT, S_MARGINTOP)
            Case 1
                Call S_LAYOUT_WARIFULARGE(E_GRAPHICS, strKuwakeKubun, intKuwakePage, S_MARGINLEFT, S_MARGINTOP)
            Case 2
                Call S_LAYOUT_WARIFUSMALL(E_GRAPHICS, strKuwakeKubun, intKuwakePage, S_MARGINLEFT, S_MARGINTOP)
            Case Else
                Call S_LAYOUT_WARIFUUSER(E_GRAPHICS, strKuwakeKubun, intKuwakePage, S_MARGINLEFT, S_MARGINTOP)
        End Select
        ' e.Graphics is the print controller's: Mono's draws every page of a job on one Graphics, so it is not disposed here.

        '印刷設定選択
        If Me.S_PREVIEWCHECK = False Then
            ' A preview refresh shows only the slip at S_DATATABLE_ROWS, the row the triggering
            ' handler chose, and sets the flag so the next render pages normally.
            e.HasMorePages = False
            Me.S_PREVIEWCHECK = True
        Else
            Select Case e.PageSettings.PrinterSettings.PrintRange
                ' AllPages moves to the next row after each slip until the last row; at the end
                ' S_PAGECOUNT goes back to 1 for the next job.
                Case PrintRange.AllPages
                    If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_DATATABLE_ROWS Then
                        S_DATATABLE_ROWS += 1
                        S_PAGECOUNT += 1
                        e.HasMorePages = True
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If

                ' CurrentPage prints only the slip at S_DATATABLE_ROWS.
                Case PrintRange.CurrentPage
                    e.HasMorePages = False

                Case PrintRange.SomePages
                    ' SomePages stops once S_PAGECOUNT reaches ToPage. With FromPage 3 and ToPage
                    ' 5 the print dialog starts at row 2 with S_PAGECOUNT 3, so rows 2, 3 and 4
                    ' print and the test 5 > 5 ends the job.
                    If e.PageSettings.PrinterSettings.ToPage > S_PAGECOUNT Then
                        If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_DATATABLE_ROWS Then
                            S_DATATABLE_ROWS += 1
                            S_PAGECOUNT += 1
                            e.HasMorePages = True
                        Else
                            S_PAGECOUNT = 1
                            e.HasMorePages = False
                        End If
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If

            End Select
        End If
    End Sub


    ''' <summary>割符(Ａ４)プリント設定 標準</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub S_PRINTPAGE_WARIFUA4(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        'グラフィック定義
        Dim E_GRAPHICS As New S_PAGEGRAPHICS(e.Graphics)

        'ペン定義
        E_GRAPHICS.PageUnit = GraphicsUnit.Millimeter
        Dim UserPen As New Pen(Brushes.Black, 0.2)

        'テキストフォーマット定義
        Dim strFormatKuwakeKubun As StringFormat = New StringFormat
        strFormatKuwakeKubun.Alignment = StringAlignment.Far

        '標準部分の定義
        Dim intKuwakePage As Integer = 0
        Dim strKuwakeKubun As String = ""
        Dim intProgPage As Integer = 1
        ' Working offsets for the grid of slips; the sheet's own origin stays in S_MARGINTOP and
        ' S_MARGINLEFT, which the second row starts from again.
        Dim sngMarginTop As Single = S_MARGINTOP
        Dim sngMarginLeft As Single = S_MARGINLEFT
        Dim intPageCount As Integer = 0


        ' Up to ten slips per sheet in two rows of five, starting at S_DATATABLE_ROWS and leaving
        ' it on the first row of the next sheet.
        For K = 1 To 10 'レコード数が配列数より大きい場合の処理

            '区分内ページ数取得
            intKuwakePage = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Pages").ToString)

            '区分取得
            strKuwakeKubun = S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("KuwakeKubun").ToString.Replace("X", "")

            'レイアウトフォーマット選択
            Select Case Me.S_LAYOUT
                Case 0
                    Call S_LAYOUT_WARIFUMEDIUM(E_GRAPHICS, strKuwakeKubun, intKuwakePage, sngMarginLeft, sngMarginTop)
                Case 1
                    Call S_LAYOUT_WARIFULARGE(E_GRAPHICS, strKuwakeKubun, intKuwakePage, sngMarginLeft, sngMarginTop)
                Case 2
                    Call S_LAYOUT_WARIFUSMALL(E_GRAPHICS, strKuwakeKubun, intKuwakePage, sngMarginLeft, sngMarginTop)
                Case Else
                    Call S_LAYOUT_WARIFUUSER(E_GRAPHICS, strKuwakeKubun, intKuwakePage, sngMarginLeft, sngMarginTop)
            End Select

            '改行判定、ミリ数設定
            If K = 5 Then
                ' After the fifth slip the second row starts 105 mm lower at the left edge;
                ' otherwise each slip is placed 59 mm right of the last, so the five columns sit
                ' at 0, 59, 118, 177 and 236 mm.
                sngMarginTop = S_MARGINTOP + 105
                sngMarginLeft = S_MARGINLEFT
            Else
                sngMarginLeft = sngMarginLeft + 59
            End If

            'レコード終端判定
            If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_DATATABLE_ROWS Then
                ' The row advances after every slip, the tenth included, so the next sheet starts
                ' at the next undrawn row; at the last row the loop ends early and the sheet holds
                ' fewer slips.
                S_DATATABLE_ROWS += 1
            Else
                Exit For
            End If
        Next
        ' e.Graphics is the print controller's: Mono's draws every page of a job on one Graphics, so it is not disposed here.

        '印刷設定選択
        If S_PREVIEWCHECK = False Then
            e.HasMorePages = False
            S_PREVIEWCHECK = True
        Else
            ' txtPage gives the page the count returns to when the job ends; an empty box counts
            ' as page 1, and text that is not a number throws.
            If Me.txtPage.Text = Nothing Then
                intPageCount = 1
            Else
                intPageCount = Integer.Parse(Me.txtPage.Text)
            End If

            Select Case e.PageSettings.PrinterSettings.PrintRange
                Case PrintRange.AllPages
                    ' Continues while rows remain past this sheet's ten: with 23 rows, sheet 1
                    ' tests 22 > 9 and sheet 2 tests 22 > 19, both true, while sheet 3 tests 22 >
                    ' 29 and ends the job.
                    If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 10 - 1 Then

                        S_PAGECOUNT += 1
                        e.HasMorePages = True
                    Else
                        S_PAGECOUNT = intPageCount
                        e.HasMorePages = False
                    End If

                Case PrintRange.CurrentPage
                    e.HasMorePages = False

                Case PrintRange.SomePages
                    If e.PageSettings.PrinterSettings.ToPage > S_PAGECOUNT Then
                        If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 10 - 1 Then

                            S_PAGECOUNT += 1
                            e.HasMorePages = True
                        Else
                            S_PAGECOUNT = intPageCount
                            e.HasMorePages = False
                        End If
                    Else
                        S_PAGECOUNT = intPageCount
                        e.HasMorePages = False
                    End If

            End Select
        End If
    End Sub

    ''' <summary>割符(Ａ４)プリント設定 帳合</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub S_PRINTPAGE_WARIFUA4CONFLICT(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        'グラフィック定義
        Dim E_GRAPHICS As New S_PAGEGRAPHICS(e.Graphics)

        'ペン定義
        E_GRAPHICS.PageUnit = GraphicsUnit.Millimeter
        Dim UserPen As New Pen(Brushes.Black, 0.2)

        'テキストフォーマット定義
        Dim strFormatKuwakeKubun As StringFormat = New StringFormat
        strFormatKuwakeKubun.Alignment = StringAlignment.Far

        '標準部分の定義
        Dim intKuwakePage As Integer = 0
        Dim strKuwakeKubun As String = ""
        Dim intProgPage As Integer = 1
        Dim sngMarginTop As Single = S_MARGINTOP
        Dim sngMarginLeft As Single = S_MARGINLEFT
        Dim intPageCount As Integer = 0


        ' Remembers the first row of this sheet; in the collated order sheet n starts at row n −
        ' 1, so the sheet after this one starts one row further on.
        Dim IntCheckRows As Integer = S_DATATABLE_ROWS
        For K = 1 To 10 'レコード数が配列数より大きい場合の処理

            '区分内ページ数取得
            intKuwakePage = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("Pages").ToString)

            '区分取得
            strKuwakeKubun = S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_ROWS)("KuwakeKubun").ToString.Replace("X", "")

            'レイアウトフォーマット選択
            Select Case Me.S_LAYOUT
                Case 0
                    Call S_LAYOUT_WARIFUMEDIUM(E_GRAPHICS, strKuwakeKubun, intKuwakePage, sngMarginLeft, sngMarginTop)
                Case 1
                    Call S_LAYOUT_WARIFULARGE(E_GRAPHICS, strKuwakeKubun, intKuwakePage, sngMarginLeft, sngMarginTop)
                Case 2
                    Call S_LAYOUT_WARIFUSMALL(E_GRAPHICS, strKuwakeKubun, intKuwakePage, sngMarginLeft, sngMarginTop)
                Case Else
                    Call S_LAYOUT_WARIFUUSER(E_GRAPHICS, strKuwakeKubun, intKuwakePage, sngMarginLeft, sngMarginTop)
            End Select

            '改行判定、ミリ数設定
            If K = 5 Then
                sngMarginTop = S_MARGINTOP + 105
                sngMarginLeft = S_MARGINLEFT
            Else
                sngMarginLeft = sngMarginLeft + 59
            End If

            'レコード終端判定
            S_DATATABLE_ROWS += S_A4STEPUP - 1
            ' Together with the step just before, each slip moves S_A4STEPUP rows on. With 23 rows
            ' and a stride of 3, sheet 1 takes rows 0, 3, 6 and so on up to 21, and the loop ends
            ' there because 21 + 2 = 23 is past the last index 22.
            If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_DATATABLE_ROWS Then
                S_DATATABLE_ROWS += 1
            Else
                Exit For
            End If
        Next
        ' e.Graphics is the print controller's: Mono's draws every page of a job on one Graphics, so it is not disposed here.
        ' The next sheet starts one row after this sheet's first row, not after the last slip
        ' drawn.
        S_DATATABLE_ROWS = IntCheckRows + 1

        '印刷設定選択
        If S_PREVIEWCHECK = False Then
            e.HasMorePages = False
            S_PREVIEWCHECK = True
        Else
            If Me.txtPage.Text = Nothing Then
                intPageCount = 1
            Else
                intPageCount = Integer.Parse(Me.txtPage.Text)
            End If

            Select Case e.PageSettings.PrinterSettings.PrintRange
                Case PrintRange.AllPages
                    ' The job continues while the next start row is below the stride: with a
                    ' stride of 3, sheets start at rows 0, 1 and 2, and after the third
                    ' S_DATATABLE_ROWS is 3, so the job ends after exactly S_A4STEPUP sheets, the
                    ' same number MaximumPage gives.
                    If S_A4STEPUP > S_DATATABLE_ROWS Then

                        S_PAGECOUNT += 1
                        e.HasMorePages = True
                    Else
                        S_PAGECOUNT = intPageCount
                        e.HasMorePages = False
                    End If

                Case PrintRange.CurrentPage
                    e.HasMorePages = False

                Case PrintRange.SomePages
                    If e.PageSettings.PrinterSettings.ToPage > S_PAGECOUNT Then
                        If S_A4STEPUP > S_DATATABLE_ROWS Then

                            S_PAGECOUNT += 1
                            e.HasMorePages = True
                        Else
                            S_PAGECOUNT = intPageCount
                            e.HasMorePages = False
                        End If
                    Else
                        S_PAGECOUNT = intPageCount
                        e.HasMorePages = False
                    End If

            End Select
        End If
    End Sub

    ''' <summary>郵便料金比較表プリント設定</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub S_PRINTPAGE_POSTAGELIST(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        'ページ設定からの呼び出し
        '余白分をオフセット(プリント可能領域はマージンタブ以降の値にはならない）
        Dim sngMarginTop As Single = (e.PageSettings.Margins.Top - e.PageSettings.HardMarginY) * 0.254 + 5
        ' Offsets in millimetres from the printable origin, (margin − hard margin) × 0.254, plus 5
        ' mm down and 10 mm right; with Margins.Top 19 and a hard margin of 12 the top becomes 7 ×
        ' 0.254 + 5 ≈ 6.78 mm.
        Dim sngMarginLeft As Single = (e.PageSettings.Margins.Left - e.PageSettings.HardMarginX) * 0.254 + 10

        'プリンターに対応したグラフィックを取得
        Dim E_GRAPHICS As New S_PAGEGRAPHICS(e.Graphics)
        E_GRAPHICS.PageUnit = GraphicsUnit.Millimeter

        '料金表更新日 表示対応
        Dim strToday As String = ""

        ' The update-date note is built only when a POSTAGEDATE table exists and returns a
        ' nonempty value; otherwise strToday stays empty and the note prints as nothing.
        If PF_TABLEEXISTS("POSTAGEDATE", 3, PDCONNECTION_POST, False) Then
            strToday = PF_EXECUTESCALAR("Select UpdateDate From POSTAGEDATE", 3, False)
            If Not strToday = "" Then
                strToday = "(" & CDate(strToday).ToString("yyyy/MM/dd") & " 時点の料金表参照)"
            End If
        End If


        'オブジェクト定義
        Dim fontMainTitle As Font = New Font("ＭＳ ゴシック", 14)
        Dim UserPen As Pen = New Pen(Brushes.Black, 0.25)
        Dim StringFormat As StringFormat = New StringFormat
        Dim rectData As RectangleF = Nothing
        StringFormat.Alignment = StringAlignment.Center
        StringFormat.LineAlignment = StringAlignment.Center

        '行数定義
        Dim intRowCount As Integer = 0      '行カウント
        Dim intMemoCount As Integer = 1     '行メモリ数
        ' An Integer y position, so the value taken from the Single top offset is rounded to a
        ' whole millimetre before rows are stacked on it.
        Dim sngMailMainTitle As Integer = 0  'y座標開始位置
        Dim intKuwakeCount As Integer = 0   '区分数カウント

        '開始位置設定
        Dim sngMailListLeft As Single = sngMarginLeft
        Dim sngMailListTop As Single = sngMarginTop

        ' Rows (S_PAGECOUNT − 1) × 21 to S_PAGECOUNT × 21 − 1 form one page, so page 2 covers rows
        ' 21 to 41. The title and header block is drawn on the first pass only, since intMemoCount
        ' is 1 only then.
        For i = (S_PAGECOUNT - 1) * 21 To (S_PAGECOUNT * 21) - 1
            With E_GRAPHICS
                'タイトル部分印刷
                If intMemoCount = 1 Then
                    'タイトル部分指定
                    sngMailMainTitle = sngMailListTop.ToString
                    fontMainTitle = New Font("ＭＳ ゴシック", 14)
                    .DrawString("料金比較一覧", fontMainTitle, Brushes.Black, sngMailListLeft, sngMailMainTitle)

                    fontMainTitle = New Font("ＭＳ ゴシック", 10)
                    .DrawString(strToday, fontMainTitle, Brushes.Black, sngMailListLeft + 35, sngMailMainTitle + 1)

                    '郵便物件数表示
                    sngMailMainTitle = sngMailMainTitle + 6
                    StringFormat.Alignment = StringAlignment.Near
                    rectData = New RectangleF(sngMailListLeft, sngMailMainTitle, 30, 4)
                    .DrawString("郵便物：" & S_DATATABLE_MAILTOTAL.Rows(i)("MailSize").ToString, fontMainTitle, Brushes.Black, rectData, StringFormat)
                    rectData = New RectangleF(sngMailListLeft + 30, sngMailMainTitle, 30, 4)
                    ' The g suffix follows the weight only when MailWeight is not empty, so a
                    ' blank weight prints just the label.
                    .DrawString("重さ： " & S_DATATABLE_MAILTOTAL.Rows(i)("MailWeight").ToString & IIf(S_DATATABLE_MAILTOTAL.Rows(i)("MailWeight").ToString = "", "", "g").ToString, fontMainTitle, Brushes.Black, rectData, StringFormat)
                    rectData = New RectangleF(sngMailListLeft + 60, sngMailMainTitle, 50, 4)
                    .DrawString("選択通数： " & customNumberOfUnity.ToString("#,##0") & "通", fontMainTitle, Brushes.Black, rectData, StringFormat)

                    '出力日時表示
                    StringFormat.Alignment = StringAlignment.Far
                    rectData = New RectangleF(sngMailListLeft + 214, sngMailMainTitle, 54, 4)
                    E_GRAPHICS.DrawString("出力日時： " & Now.ToString("yyyy/MM/dd HH:mm"), fontMainTitle, Brushes.Black, rectData, StringFormat)
                    sngMailMainTitle = sngMailMainTitle + 4

                    ' Header grid: a 250 mm frame split at 30, 155, 172, 189, 214 and 229 mm, plus
                    ' a separate 15 mm red box at 253 mm for the discount rate, whose label is
                    ' written in white on it.
                    .DrawRectangle(UserPen, sngMailListLeft, sngMailMainTitle, 250, 8)                      'チェック枠
                    .DrawLine(UserPen, sngMailListLeft + 30, sngMailMainTitle, sngMailListLeft + 30, sngMailMainTitle + 8)      '分類名
                    .DrawLine(UserPen, sngMailListLeft + 155, sngMailMainTitle, sngMailListLeft + 155, sngMailMainTitle + 8)    '配達猶予期間
                    .DrawLine(UserPen, sngMailListLeft + 172, sngMailMainTitle, sngMailListLeft + 172, sngMailMainTitle + 8)    'ｶｽﾀﾏﾊﾞｰｺｰﾄﾞ
                    .DrawLine(UserPen, sngMailListLeft + 189, sngMailMainTitle, sngMailListLeft + 189, sngMailMainTitle + 8)    '地域区分
                    .DrawLine(UserPen, sngMailListLeft + 214, sngMailMainTitle, sngMailListLeft + 214, sngMailMainTitle + 8)    '単価
                    .DrawLine(UserPen, sngMailListLeft + 229, sngMailMainTitle, sngMailListLeft + 229, sngMailMainTitle + 8)    '合計金額
                    .FillRectangle(Brushes.Red, sngMailListLeft + 253, sngMailMainTitle, 15, 8)             '割引率
                    .DrawRectangle(UserPen, sngMailListLeft + 253, sngMailMainTitle, 15, 8)                 '割引率

                    fontMainTitle = New Font("ＭＳ ゴシック", 9)

                    StringFormat.Alignment = StringAlignment.Center
                    rectData = New RectangleF(sngMailListLeft, sngMailMainTitle, 30, 8)
                    .DrawString("分類名", fontMainTitle, Brushes.Black, rectData, StringFormat)
                    rectData = New RectangleF(sngMailListLeft + 30, sngMailMainTitle, 125, 8)
                    .DrawString("割引条件", fontMainTitle, Brushes.Black, rectData, StringFormat)
                    rectData = New RectangleF(sngMailListLeft + 155, sngMailMainTitle, 17, 8)
                    .DrawString("配達猶予" & vbCrLf & "期間", fontMainTitle, Brushes.Black, rectData, StringFormat)
                    rectData = New RectangleF(sngMailListLeft + 172, sngMailMainTitle, 17, 8)
                    .DrawString("ｶｽﾀﾏ" & vbCrLf & "ﾊﾞｰｺｰﾄﾞ", fontMainTitle, Brushes.Black, rectData, StringFormat)
                    rectData = New RectangleF(sngMailListLeft + 189, sngMailMainTitle, 25, 8)
                    .DrawString("地域区分局" & vbCrLf & "への差出", fontMainTitle, Brushes.Black, rectData, StringFormat)
                    rectData = New RectangleF(sngMailListLeft + 214, sngMailMainTitle, 15, 8)
                    .DrawString("単価", fontMainTitle, Brushes.Black, rectData, StringFormat)
                    rectData = New RectangleF(sngMailListLeft + 229, sngMailMainTitle, 21, 8)
                    .DrawString("合計金額", fontMainTitle, Brushes.Black, rectData, StringFormat)
                    rectData = New RectangleF(sngMailListLeft + 253, sngMailMainTitle, 15, 8)
                    .DrawString("割引率", fontMainTitle, Brushes.White, rectData, StringFormat)

                    ' Data rows start 9 mm below the header's top: its 8 mm height plus a 1 mm
                    ' gap.
                    sngMailMainTitle = sngMailMainTitle + 9
                End If

                '各行処理
                .DrawRectangle(UserPen, sngMailListLeft, sngMailMainTitle, 250, 8)                      'チェック枠
                .DrawLine(UserPen, sngMailListLeft + 30, sngMailMainTitle, sngMailListLeft + 30, sngMailMainTitle + 8)      '分類名
                .DrawLine(UserPen, sngMailListLeft + 155, sngMailMainTitle, sngMailListLeft + 155, sngMailMainTitle + 8)    '配達猶予期間
                .DrawLine(UserPen, sngMailListLeft + 172, sngMailMainTitle, sngMailListLeft + 172, sngMailMainTitle + 8)    'ｶｽﾀﾏﾊﾞｰｺｰﾄﾞ
                .DrawLine(UserPen, sngMailListLeft + 189, sngMailMainTitle, sngMailListLeft + 189, sngMailMainTitle + 8)    '地域区分
                .DrawLine(UserPen, sngMailListLeft + 214, sngMailMainTitle, sngMailListLeft + 214, sngMailMainTitle + 8)    '単価
                .DrawLine(UserPen, sngMailListLeft + 229, sngMailMainTitle, sngMailListLeft + 229, sngMailMainTitle + 8)    '合計金額
                .DrawRectangle(UserPen, sngMailListLeft + 253, sngMailMainTitle, 15, 8)                 '割引率

                StringFormat.Alignment = StringAlignment.Center
                rectData = New RectangleF(sngMailListLeft, sngMailMainTitle, 30, 8)
                .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("DiscountName").ToString, fontMainTitle, Brushes.Black, rectData, StringFormat)
                StringFormat.Alignment = StringAlignment.Near
                StringFormat.LineAlignment = StringAlignment.Center
                ' The terms text starts 1 mm inside its column and is left-aligned; LineAlignment
                ' stays Center, so it is centred vertically in the 8 mm row.
                rectData = New RectangleF(sngMailListLeft + 31, sngMailMainTitle, 124, 8)
                .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("DiscountTerms1").ToString, fontMainTitle, Brushes.Black, rectData, StringFormat)

                StringFormat.Alignment = StringAlignment.Center
                If S_DATATABLE_MAILTOTAL.Rows(i)("DeliveryTimes").ToString <> "" Then
                    rectData = New RectangleF(sngMailListLeft + 155, sngMailMainTitle, 17, 8)
                    .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("DeliveryTimes").ToString & "日", fontMainTitle, Brushes.Black, rectData, StringFormat)
                End If

                rectData = New RectangleF(sngMailListLeft + 172, sngMailMainTitle, 17, 8)
                .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("BarCode").ToString, fontMainTitle, Brushes.Black, rectData, StringFormat)

                StringFormat.Alignment = StringAlignment.Far
                If S_DATATABLE_MAILTOTAL.Rows(i)("Submissions").ToString <> "" Then
                    rectData = New RectangleF(sngMailListLeft + 189, sngMailMainTitle, 24, 8)
                    .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Submissions").ToString).ToString("#,##0") & "通以上", fontMainTitle, Brushes.Black, rectData, StringFormat)
                End If

                rectData = New RectangleF(sngMailListLeft + 214, sngMailMainTitle, 14, 8)
                .DrawString(CDbl(S_DATATABLE_MAILTOTAL.Rows(i)("UnitPrice").ToString).ToString("#,##0.00"), fontMainTitle, Brushes.Black, rectData, StringFormat)

                rectData = New RectangleF(sngMailListLeft + 229, sngMailMainTitle, 20, 8)
                ' Total is UnitPrice × customNumberOfUnity, rounded for display: 63.00 × 200
                ' prints 12,600.
                .DrawString((CDbl(S_DATATABLE_MAILTOTAL.Rows(i)("UnitPrice").ToString) * Me.customNumberOfUnity).ToString("#,##0"), fontMainTitle, Brushes.Black, rectData, StringFormat)

                rectData = New RectangleF(sngMailListLeft + 253, sngMailMainTitle, 14, 8)
                ' Rate is 1 − UnitPrice ÷ customPrice shown as a percentage with two decimals: 63
                ' against 84 gives 0.25, printed as 25.00 percent.
                .DrawString((1 - (CDbl(S_DATATABLE_MAILTOTAL.Rows(i)("UnitPrice").ToString) / Me.customPrice)).ToString("P2"), fontMainTitle, Brushes.Black, rectData, StringFormat)


                '行カウント
                intMemoCount = intMemoCount + 1
                sngMailMainTitle = sngMailMainTitle + 8
            End With
            ' Stops at the last row so a short final page does not index past the end of the
            ' table.
            If S_DATATABLE_MAILTOTAL.Rows.Count - 1 = i Then Exit For
        Next i

        '印刷設定選択
        If Me.S_PREVIEWCHECK = False Then
            e.HasMorePages = False
            Me.S_PREVIEWCHECK = True
        Else
            Select Case e.PageSettings.PrinterSettings.PrintRange
                ' With 50 rows, page 1 tests 49 > 20 and page 2 tests 49 > 41, so page 3, holding
                ' rows 42 to 49, is the last; S_PAGECOUNT then goes back to 1.
                Case PrintRange.AllPages
                    'ページ単位で(次ページ有りか判定する為のデータテーブル値)
                    If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 21 - 1 Then
                        S_PAGECOUNT += 1
                        e.HasMorePages = True
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If
                Case PrintRange.CurrentPage
                    e.HasMorePages = False
                Case PrintRange.SomePages
                    If e.PageSettings.PrinterSettings.ToPage > S_PAGECOUNT Then
                        If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 21 - 1 Then
                            S_PAGECOUNT += 1
                            e.HasMorePages = True
                        Else
                            S_PAGECOUNT = 1
                            e.HasMorePages = False
                        End If
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If
            End Select
        End If

    End Sub


    ''' <summary>区分一覧表プリント設定</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub S_PRINTPAGE_MAILSORTINGLIST(ByVal sender As Object, ByVal e As PrintPageEventArgs)


        'ページデータ分 処理ループ
        If S_DATATABLE_MAILTOTAL.Rows.Count - 1 < (S_PAGECOUNT - 1) * 35 Then
            ' A page that starts past the data draws nothing and leaves HasMorePages at its
            ' default of False; with 70 rows, page 3 would start at row 70, beyond the last index
            ' 69.
            Exit Sub
        End If

        'ページ設定からの呼び出し
        '余白分をオフセット(プリント可能領域はマージンタブ以降の値にはならない）
        Dim sngMarginTop As Single = (e.PageSettings.Margins.Top - e.PageSettings.HardMarginY) * 0.254 + 10
        ' Same millimetre conversion as the postage list, with 10 mm added on both axes.
        Dim sngMarginLeft As Single = (e.PageSettings.Margins.Left - e.PageSettings.HardMarginX) * 0.254 + 10

        'プリンターに対応したグラフィックを取得
        Dim E_GRAPHICS As New S_PAGEGRAPHICS(e.Graphics)
        E_GRAPHICS.PageUnit = GraphicsUnit.Millimeter

        'オブジェクト定義
        Dim fontListTitle As Font = New Font("ＭＳ ゴシック", 18)
        Dim UserPen As Pen = New Pen(Brushes.Black, 0.2)
        Dim StringFormatKuwakeNo As StringFormat = New StringFormat
        StringFormatKuwakeNo.Alignment = StringAlignment.Far

        '標準部分の定義
        Dim intSize As Integer = 0
        Dim intLineCount As Integer = 1
        ' An Integer, so each row's y is a whole millimetre. The first data row sits 26 mm below
        ' the top offset and rows are 7 mm apart, so the 35th row is 264 mm below it.
        Dim sngDetaMainTitle As Integer = 0

        ' 35 rows per page, so page 2 covers rows 35 to 69; the heading block is drawn only on the
        ' first pass of each page.
        For i = (S_PAGECOUNT - 1) * 35 To (S_PAGECOUNT * 35) - 1
            With E_GRAPHICS
                'タイトル印刷
                If intLineCount = 1 Then
                    'タイトル部分指定
                    fontListTitle = New Font("ＭＳ ゴシック", 18)
                    .DrawString("区分一覧表", fontListTitle, Brushes.Black, sngMarginLeft + 10, sngMarginTop)

                    fontListTitle = New Font("ＭＳ ゴシック", 10)
                    .DrawString("処理データ：" & PD_SYSTEM_SETTING.sMdbName.ToString, fontListTitle, Brushes.Black, sngMarginLeft + 70, sngMarginTop + 2)
                    .DrawString("作成日時：" & Now.ToString("yyyy/MM/dd"), fontListTitle, Brushes.Black, sngMarginLeft + 140, sngMarginTop + 2)

                    fontListTitle = New Font("ＭＳ ゴシック", 12)
                    .DrawString("区分№", fontListTitle, Brushes.Black, sngMarginLeft + 2, sngMarginTop + 20)
                    .DrawString("区分", fontListTitle, Brushes.Black, sngMarginLeft + 30, sngMarginTop + 20)
                    .DrawString("件数", fontListTitle, Brushes.Black, sngMarginLeft + 70, sngMarginTop + 20)
                    .DrawString("印刷No", fontListTitle, Brushes.Black, sngMarginLeft + 100, sngMarginTop + 20)
                    .DrawString("割符数", fontListTitle, Brushes.Black, sngMarginLeft + 170, sngMarginTop + 20)

                    .DrawLine(UserPen, sngMarginLeft, sngMarginTop + 25, sngMarginLeft + 190, sngMarginTop + 25)

                    sngDetaMainTitle = sngMarginTop + 26
                End If

                '区分№件数
                intSize = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Pages").ToString)
                ' KuwakeNo and the numeric columns are right-aligned ending at their x positions;
                ' the code from MailNo loses its X characters and is left-aligned.
                .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("KuwakeNo").ToString, fontListTitle, Brushes.Black, sngMarginLeft + 12, sngDetaMainTitle, StringFormatKuwakeNo)
                .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("MailNo").ToString.Replace("X", ""), fontListTitle, Brushes.Black, sngMarginLeft + 30, sngDetaMainTitle)
                .DrawString(intSize.ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 80, sngDetaMainTitle, StringFormatKuwakeNo)
                .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageStart").ToString).ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 120, sngDetaMainTitle, StringFormatKuwakeNo)
                .DrawString("～", fontListTitle, Brushes.Black, sngMarginLeft + 125, sngDetaMainTitle)
                .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageEnd").ToString).ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 150, sngDetaMainTitle, StringFormatKuwakeNo)
                ' Last column is the Warifu count, the ceiling of Pages ÷ customNumberOfUnity: 450
                ' pieces in bundles of 200 give 3.
                .DrawString(Math.Ceiling(intSize / customNumberOfUnity).ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 185, sngDetaMainTitle, StringFormatKuwakeNo)
                'ライン処理処理
                .DrawLine(UserPen, sngMarginLeft, sngDetaMainTitle + 5, sngMarginLeft + 190, sngDetaMainTitle + 5)

                intLineCount = intLineCount + 1
                sngDetaMainTitle = sngDetaMainTitle + 7
            End With
            If S_DATATABLE_MAILTOTAL.Rows.Count - 1 = i Then Exit For
        Next i

        '印刷設定選択
        If Me.S_PREVIEWCHECK = False Then
            e.HasMorePages = False
            Me.S_PREVIEWCHECK = True
        Else
            Select Case e.PageSettings.PrinterSettings.PrintRange
                ' Continues while rows remain beyond this page: with 40 rows, page 1 tests 39 > 34
                ' and goes on, page 2 tests 39 > 69 and ends the job.
                Case PrintRange.AllPages
                    'ページ単位で(次ページ有りか判定する為のデータテーブル値)
                    If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 35 - 1 Then
                        S_PAGECOUNT += 1
                        e.HasMorePages = True
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If
                Case PrintRange.CurrentPage
                    e.HasMorePages = False
                Case PrintRange.SomePages
                    If e.PageSettings.PrinterSettings.ToPage > S_PAGECOUNT Then
                        If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 35 - 1 Then
                            S_PAGECOUNT += 1
                            e.HasMorePages = True
                        Else
                            S_PAGECOUNT = 1
                            e.HasMorePages = False
                        End If
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If
            End Select
        End If
    End Sub

    ''' <summary>区分一覧表プリント設定 小計処理有り</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub S_PRINTPAGE_MAILSORTINGLISTSUMLINE(ByVal sender As Object, ByVal e As PrintPageEventArgs)


        'ページデータ分 処理ループ
        If S_DATATABLE_MAILTOTAL.Rows.Count - 1 < (S_PAGECOUNT - 1) * 35 Then
            Exit Sub
        End If

        'ページ設定からの呼び出し
        '余白分をオフセット(プリント可能領域はマージンタブ以降の値にはならない）
        Dim sngMarginTop As Single = (e.PageSettings.Margins.Top - e.PageSettings.HardMarginY) * 0.254 + 10
        Dim sngMarginLeft As Single = (e.PageSettings.Margins.Left - e.PageSettings.HardMarginX) * 0.254 + 10

        'プリンターに対応したグラフィックを取得
        Dim E_GRAPHICS As New S_PAGEGRAPHICS(e.Graphics)
        E_GRAPHICS.PageUnit = GraphicsUnit.Millimeter

        'オブジェクト定義
        Dim fontListTitle As Font = New Font("ＭＳ ゴシック", 18)
        Dim UserPen As Pen = New Pen(Brushes.Black, 0.2)
        Dim StringFormatKuwakeNo As StringFormat = New StringFormat
        StringFormatKuwakeNo.Alignment = StringAlignment.Far

        '標準部分の定義
        Dim intSize As Integer = 0
        Dim intLineCount As Integer = 1
        Dim sngDetaMainTitle As Integer = 0
        Dim strMessage As String = ""

        For i = (S_PAGECOUNT - 1) * 35 To (S_PAGECOUNT * 35) - 1
            With E_GRAPHICS
                'タイトル印刷
                If intLineCount = 1 Then
                    'タイトル部分指定
                    fontListTitle = New Font("ＭＳ ゴシック", 18)
                    .DrawString("区分一覧表", fontListTitle, Brushes.Black, sngMarginLeft + 10, sngMarginTop)

                    fontListTitle = New Font("ＭＳ ゴシック", 10)
                    ' The optional label is drawn 2 mm above the top offset, in line with the data
                    ' name that follows 4 mm below it.
                    If Me.csMoveSection Then
                        strMessage = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Label" & PF_XMLSTRING_INDEX("Title"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        .DrawString(strMessage, fontListTitle, Brushes.Black, sngMarginLeft + 70, sngMarginTop - 2)
                    End If
                    .DrawString("処理データ：" & PD_SYSTEM_SETTING.sMdbName.ToString, fontListTitle, Brushes.Black, sngMarginLeft + 70, sngMarginTop + 2)
                    .DrawString("作成日時：" & Now.ToString("yyyy/MM/dd"), fontListTitle, Brushes.Black, sngMarginLeft + 140, sngMarginTop + 2)

                    fontListTitle = New Font("ＭＳ ゴシック", 12)
                    .DrawString("区分№", fontListTitle, Brushes.Black, sngMarginLeft + 2, sngMarginTop + 20)
                    .DrawString("区分", fontListTitle, Brushes.Black, sngMarginLeft + 30, sngMarginTop + 20)
                    .DrawString("件数", fontListTitle, Brushes.Black, sngMarginLeft + 70, sngMarginTop + 20)
                    .DrawString("印刷No", fontListTitle, Brushes.Black, sngMarginLeft + 100, sngMarginTop + 20)
                    .DrawString("割符数", fontListTitle, Brushes.Black, sngMarginLeft + 170, sngMarginTop + 20)

                    .DrawLine(UserPen, sngMarginLeft, sngMarginTop + 25, sngMarginLeft + 190, sngMarginTop + 25)

                    sngDetaMainTitle = sngMarginTop + 26
                End If

                '区分№件数
                Select Case CInt(S_DATATABLE_MAILTOTAL.Rows(i)("KuwakeNo"))
                    ' Negative KuwakeNo values mark rows inserted in Load: −1 a subtotal, −2 a
                    ' blank spacer, −3 a repeated column header and −4 the grand total. Every
                    ' other value is an ordinary row, drawn as in the plain list.
                    Case -1
                        ' The subtotal label is MailNo, which holds the digit count for these
                        ' rows, followed by the SubTotal message; the alignment goes back to Far
                        ' for the count column.
                        StringFormatKuwakeNo.Alignment = StringAlignment.Near
                        strMessage = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Label" & PF_XMLSTRING_INDEX("SubTotal"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("MailNo").ToString & strMessage, fontListTitle, Brushes.Black, sngMarginLeft + 2, sngDetaMainTitle, StringFormatKuwakeNo)
                        StringFormatKuwakeNo.Alignment = StringAlignment.Far
                        intSize = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Pages").ToString)
                        .DrawString(intSize.ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 80, sngDetaMainTitle, StringFormatKuwakeNo)
                    ' The spacer row draws nothing but still takes a 7 mm row slot and counts
                    ' toward the 35 rows of the page.
                    Case -2 'ひとまとめになっちゃう
                    Case -3
                        ' The repeated header is drawn at the current row position in 12 points,
                        ' the same size the data rows already use, so nothing has to be restored
                        ' afterward.
                        fontListTitle = New Font("ＭＳ ゴシック", 12)
                        .DrawString("区分№", fontListTitle, Brushes.Black, sngMarginLeft + 2, sngDetaMainTitle)
                        .DrawString("区分", fontListTitle, Brushes.Black, sngMarginLeft + 30, sngDetaMainTitle)
                        .DrawString("件数", fontListTitle, Brushes.Black, sngMarginLeft + 70, sngDetaMainTitle)
                        .DrawString("印刷No", fontListTitle, Brushes.Black, sngMarginLeft + 100, sngDetaMainTitle)
                        .DrawString("割符数", fontListTitle, Brushes.Black, sngMarginLeft + 170, sngDetaMainTitle)

                        .DrawLine(UserPen, sngMarginLeft, sngDetaMainTitle + 5, sngMarginLeft + 190, sngDetaMainTitle + 5)
                    Case -4
                        StringFormatKuwakeNo.Alignment = StringAlignment.Near
                        strMessage = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Label" & PF_XMLSTRING_INDEX("Total"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                        .DrawString(strMessage, fontListTitle, Brushes.Black, sngMarginLeft + 2, sngDetaMainTitle, StringFormatKuwakeNo)
                        StringFormatKuwakeNo.Alignment = StringAlignment.Far
                        intSize = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Pages").ToString)
                        .DrawString(intSize.ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 80, sngDetaMainTitle, StringFormatKuwakeNo)
                    Case Else
                        intSize = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Pages").ToString)
                        .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("KuwakeNo").ToString, fontListTitle, Brushes.Black, sngMarginLeft + 12, sngDetaMainTitle, StringFormatKuwakeNo)
                        .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("MailNo").ToString.Replace("X", ""), fontListTitle, Brushes.Black, sngMarginLeft + 30, sngDetaMainTitle)
                        .DrawString(intSize.ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 80, sngDetaMainTitle, StringFormatKuwakeNo)
                        .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageStart").ToString).ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 120, sngDetaMainTitle, StringFormatKuwakeNo)
                        .DrawString("～", fontListTitle, Brushes.Black, sngMarginLeft + 125, sngDetaMainTitle)
                        .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageEnd").ToString).ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 150, sngDetaMainTitle, StringFormatKuwakeNo)
                        .DrawString(Math.Ceiling(intSize / customNumberOfUnity).ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 185, sngDetaMainTitle, StringFormatKuwakeNo)
                        'ライン処理処理
                        .DrawLine(UserPen, sngMarginLeft, sngDetaMainTitle + 5, sngMarginLeft + 190, sngDetaMainTitle + 5)
                End Select
                intLineCount = intLineCount + 1
                sngDetaMainTitle = sngDetaMainTitle + 7
            End With
            If S_DATATABLE_MAILTOTAL.Rows.Count - 1 = i Then Exit For
        Next i

        '印刷設定選択
        If Me.S_PREVIEWCHECK = False Then
            e.HasMorePages = False
            Me.S_PREVIEWCHECK = True
        Else
            Select Case e.PageSettings.PrinterSettings.PrintRange
                Case PrintRange.AllPages
                    'ページ単位で(次ページ有りか判定する為のデータテーブル値)
                    If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 35 - 1 Then
                        S_PAGECOUNT += 1
                        e.HasMorePages = True
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If
                Case PrintRange.CurrentPage
                    e.HasMorePages = False
                Case PrintRange.SomePages
                    If e.PageSettings.PrinterSettings.ToPage > S_PAGECOUNT Then
                        If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 35 - 1 Then
                            S_PAGECOUNT += 1
                            e.HasMorePages = True
                        Else
                            S_PAGECOUNT = 1
                            e.HasMorePages = False
                        End If
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If
            End Select
        End If

    End Sub

    ''' <summary>区分一覧表プリント設定　都道府県・統括郵便局付き</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub S_PRINTPAGE_MAILSORTINGLISTKESO(ByVal sender As Object, ByVal e As PrintPageEventArgs)


        'ページデータ分 処理ループ
        If S_DATATABLE_MAILTOTAL.Rows.Count - 1 < (S_PAGECOUNT - 1) * 35 Then
            Exit Sub
        End If

        'ページ設定からの呼び出し
        '余白分をオフセット(プリント可能領域はマージンタブ以降の値にはならない）
        Dim sngMarginTop As Single = (e.PageSettings.Margins.Top - e.PageSettings.HardMarginY) * 0.254 + 10
        Dim sngMarginLeft As Single = (e.PageSettings.Margins.Left - e.PageSettings.HardMarginX) * 0.254 + 10

        'プリンターに対応したグラフィックを取得
        Dim E_GRAPHICS As New S_PAGEGRAPHICS(e.Graphics)
        E_GRAPHICS.PageUnit = GraphicsUnit.Millimeter

        'オブジェクト定義
        Dim fontListTitle As Font = New Font("ＭＳ ゴシック", 18)
        Dim UserPen As Pen = New Pen(Brushes.Black, 0.2)
        Dim StringFormatKuwakeKubun As StringFormat = New StringFormat
        Dim StringFormatKuwakeNo As StringFormat = New StringFormat
        StringFormatKuwakeKubun.Alignment = StringAlignment.Far
        StringFormatKuwakeNo.Alignment = StringAlignment.Center

        '標準部分の定義
        Dim intSize As Integer = 0
        Dim intLineCount As Integer = 1
        Dim sngDetaMainTitle As Integer = 0
        Dim strSubTotalToku As String = ""
        Dim strSubTotalKen As String = ""
        Dim intRowCount As Integer = 0

        For i = (S_PAGECOUNT - 1) * 35 To (S_PAGECOUNT * 35) - 1
            With E_GRAPHICS
                'タイトル印刷
                If intLineCount = 1 Then
                    'タイトル部分指定
                    fontListTitle = New Font("ＭＳ ゴシック", 18)
                    .DrawString("区分一覧表", fontListTitle, Brushes.Black, sngMarginLeft + 75, sngMarginTop)

                    fontListTitle = New Font("ＭＳ ゴシック", 10)
                    .DrawString("処理データ：" & PD_SYSTEM_SETTING.sMdbName.ToString, fontListTitle, Brushes.Black, sngMarginLeft + 70, sngMarginTop + 10)
                    .DrawString("作成日時：" & Now.ToString("yyyy/MM/dd"), fontListTitle, Brushes.Black, sngMarginLeft + 140, sngMarginTop + 10)

                    fontListTitle = New Font("ＭＳ ゴシック", 12)
                    .DrawString("都道府県", fontListTitle, Brushes.Black, sngMarginLeft + 2, sngMarginTop + 20)
                    .DrawString("統括郵便局", fontListTitle, Brushes.Black, sngMarginLeft + 28, sngMarginTop + 20)
                    .DrawString("区分№", fontListTitle, Brushes.Black, sngMarginLeft + 60, sngMarginTop + 20)
                    .DrawString("区分", fontListTitle, Brushes.Black, sngMarginLeft + 78, sngMarginTop + 20)
                    .DrawString("件数", fontListTitle, Brushes.Black, sngMarginLeft + 100, sngMarginTop + 20)
                    .DrawString("印刷No", fontListTitle, Brushes.Black, sngMarginLeft + 130, sngMarginTop + 20)
                    .DrawString("割符数", fontListTitle, Brushes.Black, sngMarginLeft + 170, sngMarginTop + 20)

                    .DrawLine(UserPen, sngMarginLeft, sngMarginTop + 25, sngMarginLeft + 190, sngMarginTop + 25)

                    sngDetaMainTitle = sngMarginTop + 26
                End If

                '区分№件数
                intSize = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Pages").ToString)
                If Not strSubTotalToku = S_DATATABLE_MAILTOTAL.Rows(i)("Todofuken").ToString Then
                    .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("Todofuken").ToString, fontListTitle, Brushes.Black, sngMarginLeft + 12, sngDetaMainTitle, StringFormatKuwakeNo)
                End If
                If Not strSubTotalKen = S_DATATABLE_MAILTOTAL.Rows(i)("PostOffice").ToString Or Not strSubTotalToku = S_DATATABLE_MAILTOTAL.Rows(i)("Todofuken").ToString Then
                    .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("PostOffice").ToString, fontListTitle, Brushes.Black, sngMarginLeft + 40, sngDetaMainTitle, StringFormatKuwakeNo)
                End If
                strSubTotalToku = S_DATATABLE_MAILTOTAL.Rows(i)("Todofuken").ToString
                strSubTotalKen = S_DATATABLE_MAILTOTAL.Rows(i)("PostOffice").ToString
                .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("KuwakeNo").ToString, fontListTitle, Brushes.Black, sngMarginLeft + 70, sngDetaMainTitle, StringFormatKuwakeKubun)
                .DrawString(S_DATATABLE_MAILTOTAL.Rows(i)("MailNo").ToString.Replace("X", ""), fontListTitle, Brushes.Black, sngMarginLeft + 80, sngDetaMainTitle)
                .DrawString(intSize.ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 110, sngDetaMainTitle, StringFormatKuwakeKubun)
                .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageStart").ToString).ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 130, sngDetaMainTitle, StringFormatKuwakeKubun)
                .DrawString("～", fontListTitle, Brushes.Black, sngMarginLeft + 135, sngDetaMainTitle)
                .DrawString(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageEnd").ToString).ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 160, sngDetaMainTitle, StringFormatKuwakeKubun)
                .DrawString(Math.Ceiling(intSize / customNumberOfUnity).ToString("#,##0"), fontListTitle, Brushes.Black, sngMarginLeft + 185, sngDetaMainTitle, StringFormatKuwakeKubun)
                intRowCount = 0
                If i < S_DATATABLE_MAILTOTAL.Rows.Count - 1 Then
                    If strSubTotalToku = S_DATATABLE_MAILTOTAL.Rows(i + 1)("Todofuken").ToString Then
                        intRowCount = 25
                        If strSubTotalKen = S_DATATABLE_MAILTOTAL.Rows(i + 1)("PostOffice").ToString Then
                            intRowCount = 55
                        End If
                    End If
                End If
                'ライン処理処理
                .DrawLine(UserPen, sngMarginLeft + intRowCount, sngDetaMainTitle + 5, sngMarginLeft + 190, sngDetaMainTitle + 5)

                intLineCount = intLineCount + 1
                sngDetaMainTitle = sngDetaMainTitle + 7
            End With
            If S_DATATABLE_MAILTOTAL.Rows.Count - 1 = i Then Exit For
        Next i

        '印刷設定選択
        If Me.S_PREVIEWCHECK = False Then
            e.HasMorePages = False
            Me.S_PREVIEWCHECK = True
        Else
            Select Case e.PageSettings.PrinterSettings.PrintRange
                Case PrintRange.AllPages
                    'ページ単位で(次ページ有りか判定する為のデータテーブル値)
                    If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 35 - 1 Then
                        S_PAGECOUNT += 1
                        e.HasMorePages = True
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If
                Case PrintRange.CurrentPage
                    e.HasMorePages = False
                Case PrintRange.SomePages
                    If e.PageSettings.PrinterSettings.ToPage > S_PAGECOUNT Then
                        If S_DATATABLE_MAILTOTAL.Rows.Count - 1 > S_PAGECOUNT * 35 - 1 Then
                            S_PAGECOUNT += 1
                            e.HasMorePages = True
                        Else
                            S_PAGECOUNT = 1
                            e.HasMorePages = False
                        End If
                    Else
                        S_PAGECOUNT = 1
                        e.HasMorePages = False
                    End If
            End Select
        End If
    End Sub

    Private Sub dRSectionPreview_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Releases the report table along with the form when it closes.
        S_DATATABLE_MAILTOTAL.Dispose()
        MyBase.Dispose()
    End Sub

#End Region
#Region "イベントプロシージャ定義"

    '帳票プレビュー フォームロード
    Private Sub dRSectionPreview_Load(sender As Object, e As EventArgs) Handles Me.Load

        '画面名称 文言設定
        Me.Text = PF_GETXMLSTRING(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "Text", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        Me.Font = PD_FONT_POPUP

        ' For each tool strip item, the Text and ToolTip children of its Item entry in the
        ' DspMessage section replace the designer values; items with no entry keep them.
        With Me.PrintToolStrip
            Dim strName As String = Nothing
            Dim xmlNode As XmlNodeList = Nothing
            For i As Integer = 0 To .Items.Count - 1
                '画面上 表示されるコントロールの設定(Textのみ設定)
                strName = .Items(i).Name
                xmlNode = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX(strName), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                If xmlNode.Count > 0 Then
                    ' Only the first matching node is read; its Text and ToolTip children are
                    ' applied and any other children ignored.
                    For j As Integer = 0 To xmlNode(0).ChildNodes.Count - 1
                        Select Case xmlNode(0).ChildNodes(j).Name
                            Case "Text"
                                .Items(i).Text = xmlNode(0).ChildNodes(j).InnerText
                            Case "ToolTip"
                                .Items(i).ToolTipText = xmlNode(0).ChildNodes(j).InnerText
                        End Select
                    Next
                End If

                ' Drop-down children are looked up under their parent's Item entry with a
                ' DropDownItem key built from the child's own name.
                If TypeOf .Items(i) Is ToolStripDropDownButton Then
                    With DirectCast(.Items(i), ToolStripDropDownButton)
                        For k As Integer = 0 To .DropDownItems.Count - 1
                            '画面上 表示されるコントロールの設定(Textのみ設定)
                            xmlNode = PF_GETXMLSELECTNODELIST(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX(strName), "DropDownItem" & PF_XMLSTRING_INDEX(.DropDownItems(k).Name.ToString), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                            If xmlNode.Count > 0 Then
                                For j As Integer = 0 To xmlNode(0).ChildNodes.Count - 1
                                    Select Case xmlNode(0).ChildNodes(j).Name
                                        Case "Text"
                                            .DropDownItems(k).Text = xmlNode(0).ChildNodes(j).InnerText
                                        Case "ToolTip"
                                            .DropDownItems(k).ToolTipText = xmlNode(0).ChildNodes(j).InnerText
                                    End Select
                                Next
                            End If
                        Next
                    End With
                End If
            Next
        End With

        'プリンター設定ファイルが存在しない場合は作成
        If Not PF_TABLEEXISTS("WarifuPrinter", 2, Nothing, False) Then

            ' WarifuPrinter keeps one row per slip layout number, 1 for single slips and 2 for A4,
            ' with the printer name, paper, margins and raw driver data that S_DRIVERSAVE writes
            ' and S_DRIVERSET reads.
            PD_SQLWORK = "Create Table WarifuPrinter (AutoNo integer identity(1,1) primary key, layout integer default 0, printername nvarchar(250) Null, papername nvarchar(250) Null, sourcename nvarchar(250), margintop integer default 0, marginleft integer default 0, driverdata  LONGBINARY Null)"
            'DBオープン
            If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then PDCONNECTION_HOJYO.Open()
            'テーブル作成（ＳＱＬ：Create Table）
            Dim CMD As OleDb.OleDbCommand = New OleDb.OleDbCommand(PD_SQLWORK, PDCONNECTION_HOJYO)
            Dim int_Result As Integer = CMD.ExecuteNonQuery()
        End If

        'イメージファイル存在チェック 無ければ、プリントスタイル ユーザー をはずす
        If Not PF_TABLEEXISTS("WarifuImage", 2, Nothing, False) Then
            ' Without WarifuImage there is no user layout to draw, so the custom item is disabled
            ' and medium, S_LAYOUT 0, stays in effect.
            Me.itemCustom.Enabled = False
            Me.itemMedium.Checked = True
        Else
            PD_SQLWORK = "Select * From WarifuImage"
            Dim ADAPTER As New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
            S_TBLLAYOUT = New DataTable
            ADAPTER.Fill(S_TBLLAYOUT)
            ADAPTER.Dispose()

            Me.itemCustom.Checked = True
            ' When WarifuImage exists, its rows are loaded and the user layout becomes the
            ' starting choice.
            S_LAYOUT = 3
        End If

        ' Hides the buttons a format does not use: the sort order is shown only for radioA4, the
        ' font size for both slip formats, CSV output only for MailSortingList and
        ' MailSortingListSumLine, and none of them for any other format.
        Select Case customFormatName
            Case "radioSingle"
                Me.btnSortby.Visible = False
                Me.btnOutput.Visible = False
            Case "radioA4"
                Me.btnOutput.Visible = False
            Case "MailSortingListSumLine", "MailSortingList"
                Me.btnFontSize.Visible = False
                Me.btnSortby.Visible = False
            Case Else
                Me.btnFontSize.Visible = False
                Me.btnSortby.Visible = False
                Me.btnOutput.Visible = False
        End Select

        Dim intPaperSizeNo As Integer = 0
        Dim strPaperName As String = "A4"

        '割符印刷用イメージオブジェクト定義(初期設定　中)
        S_BMPMARU = New Bitmap(My.Resources.MaruBA_M)

        '割引マーク設定
        Select Case csDiscount
            ' The discount bitmap follows csDiscount; the fixed layouts still draw it only for
            ' values 1 to 3.
            Case 2
                S_BMPDISC = New Bitmap(My.Resources.Discount2)
            Case 3
                S_BMPDISC = New Bitmap(My.Resources.Discount3)
            Case Else
                S_BMPDISC = New Bitmap(My.Resources.Discount1)
        End Select

        ' Job name, paper name and orientation per format: A4 portrait for the lists, a postcard
        ' for single slips, A4 landscape for slip sheets and the postage list.
        Select Case customFormatName
            Case "MailSortingListSumLine"
                S_PRINTDOC.DocumentName = "楽送　区分表"
                strPaperName = "A4"
                S_PRINTDOC.DefaultPageSettings.Landscape = False
            Case "MailSortingList"
                S_PRINTDOC.DocumentName = "楽送　区分表"
                strPaperName = "A4"
                S_PRINTDOC.DefaultPageSettings.Landscape = False
            Case "MailSortingListKeso"
                S_PRINTDOC.DocumentName = "楽送　ゆうメールパレット作成順位一覧表"
                strPaperName = "A4"
                S_PRINTDOC.DefaultPageSettings.Landscape = False
            Case "radioSingle"
                S_PRINTDOC.DocumentName = "楽送　割符単枚"
                strPaperName = "JapanesePostcard"
                S_PRINTDOC.DefaultPageSettings.Landscape = False
            Case "radioA4"
                S_PRINTDOC.DocumentName = "楽送　割符Ａ４ 標準"
                strPaperName = "A4"
                S_PRINTDOC.DefaultPageSettings.Landscape = True
            Case "PostageList"
                S_PRINTDOC.DocumentName = "楽送　郵便料金比較表"
                strPaperName = "A4"
                S_PRINTDOC.DefaultPageSettings.Landscape = True
        End Select

        ' The first render after loading shows a single page only.
        S_PREVIEWCHECK = False

        '用紙サイズ セット
        With S_PRINTDOC
            ' Paper is matched by the PaperKind name, "A4" or "JapanesePostcard"; when the printer
            ' lists no such size, its own default size stays.
            For Each s As PaperSize In .PrinterSettings.PaperSizes
                If s.Kind.ToString = strPaperName Then
                    .DefaultPageSettings.PaperSize = s
                    Exit For
                End If
            Next
        End With

        '余白を設定
        ' Margins of 19 hundredths of an inch are about 4.8 mm on each side.
        S_PRINTDOC.DefaultPageSettings.Margins = New Margins(19, 19, 19, 19) '左/右/上/下

        If Me.customFormatName = "radioSingle" Then
            ' The single slip starts 79 hundredths of an inch further right, 98 in all, about 24.9
            ' mm from the left edge.
            S_PRINTDOC.DefaultPageSettings.Margins.Left = S_PRINTDOC.DefaultPageSettings.Margins.Left + 79
        End If

        'プレビュー操作ツールに関する補助ツールチップの設定
        '入力テキストボックスの説明
        Me.txtPage.ToolTipText = "入力後、Ｅｎｔｅｒでページ移動します。"

        Select Case Me.customFormatName
            Case "radioSingle"
                ' Has to run before the offsets and the handler below, because it can replace
                ' S_PRINTDOC with a new document built from saved driver data; a handler attached
                ' earlier would stay on the old document.
                Call S_DRIVERSET()
        End Select

        '非表示余白補正(プリンタードライバーの余白設定の補正)
        S_MARGINTOP = (S_PRINTDOC.DefaultPageSettings.Margins.Top - S_PRINTDOC.DefaultPageSettings.HardMarginY) * 0.254
        ' Offsets are taken after S_DRIVERSET, so they reflect the saved margins when a saved row
        ' was applied.
        S_MARGINLEFT = (S_PRINTDOC.DefaultPageSettings.Margins.Left - S_PRINTDOC.DefaultPageSettings.HardMarginX) * 0.254

        'レイアウト セット
        'プリントドキュメント作成
        Select Case Me.customFormatName
            Case "MailSortingListKeso"
                ' Each known format attaches one handler here; itemSort_Click later exchanges the
                ' A4 handler for the collated one.
                AddHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_MAILSORTINGLISTKESO
            Case "MailSortingListSumLine"
                AddHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_MAILSORTINGLISTSUMLINE
            Case "MailSortingList"
                AddHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_MAILSORTINGLIST
            Case "radioSingle"
                AddHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_WARIFUSINGLE
            Case "radioA4"
                AddHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_WARIFUA4
            Case "PostageList"
                AddHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_POSTAGELIST
        End Select

        If Me.customFormatName = "PostageList" Then
            ' Postage data come directly from customSource, with no Psu or Cnt columns added.
            PDADAPTER_POST = New OleDb.OleDbDataAdapter(customSource, PDCONNECTION_POST)
            PDADAPTER_POST.Fill(S_DATATABLE_MAILTOTAL)
        Else
            '元になるデータの設定
            If Me.customFormatName = "MailSortingList" Then
                Dim intUnity As Integer = Me.customNumberOfUnity
                ' Psu is the slip count per row, the ceiling of Pages ÷ unit computed in Access
                ' SQL: with 200, 450 gives Int(2.25) = 2, unequal to 2.25, so 3; 400 gives exactly
                ' 2; a null Pages counts as 1. Cnt is a 0 column that only the slip split fills.
                PD_SQLWORK = "Select *, IIf(IsNull([pages]),1,IIf(Int([Pages]/" & intUnity.ToString & ")=[pages]/" & intUnity.ToString & ",[pages]/" & intUnity.ToString & ",Int([pages]/" & intUnity.ToString & ")+1)) AS Psu, 0 As Cnt From MailTotal Order By " & Me.customOrderby
                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PD_adapter_WORK.Fill(S_DATATABLE_MAILTOTAL)

            ElseIf Me.customFormatName = "MailSortingListSumLine" Then
                '区分一覧表(小計有) データ設定処理
                Dim intUnity As Integer = Me.customNumberOfUnity
                ' Same query as the plain list; the result is then rebuilt with marker rows
                ' wherever the length of MailNo changes.
                PD_SQLWORK = "Select *, IIf(IsNull([pages]),1,IIf(Int([Pages]/" & intUnity.ToString & ")=[pages]/" & intUnity.ToString & ",[pages]/" & intUnity.ToString & ",Int([pages]/" & intUnity.ToString & ")+1)) AS Psu, 0 As Cnt From MailTotal Order By " & Me.customOrderby
                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PD_adapter_WORK.Fill(S_DATATABLE_MAILTOTAL)

                Dim dt As New DataTable
                ' A copy is taken so the table can be cleared and refilled in order with the
                ' marker rows interleaved; Clear keeps its columns.
                dt = S_DATATABLE_MAILTOTAL.Copy
                S_DATATABLE_MAILTOTAL.Clear()
                ' The first row seeds the current length, so MailTotal must return at least one
                ' row for this format.
                S_NUMBERDIGIT = dt.Rows(0)("MailNo").ToString.Length
                Dim dr As DataRow
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' On a length change the subtotal for the finished length is added first, with
                    ' MailNo set to that length and Pages summed in the database, then a blank row
                    ' and a header row. For lengths 3, 3, 5 the table becomes row, row, −1 (3),
                    ' −2, −3, row, −1 (5), −4.
                    If S_NUMBERDIGIT <> dt.Rows(i)("MailNo").ToString.Length Then
                        dr = S_DATATABLE_MAILTOTAL.NewRow
                        dr("kuwakeNo") = -1
                        dr("MailNo") = S_NUMBERDIGIT
                        ' The sum covers every MailTotal row with that MailNo length, not only the
                        ' rows just copied.
                        dr("Pages") = PF_EXECUTESCALAR("Select Sum([Pages]) As Cnt From MailTotal Where Len([MailNo]) = " & S_NUMBERDIGIT.ToString, 1, False)
                        S_DATATABLE_MAILTOTAL.Rows.Add(dr)
                        dr = S_DATATABLE_MAILTOTAL.NewRow
                        dr("kuwakeNo") = -2
                        S_DATATABLE_MAILTOTAL.Rows.Add(dr)
                        dr = S_DATATABLE_MAILTOTAL.NewRow
                        dr("kuwakeNo") = -3
                        S_DATATABLE_MAILTOTAL.Rows.Add(dr)
                    End If

                    dr = S_DATATABLE_MAILTOTAL.NewRow
                    ' Copied column by column, which relies on the cleared table having the same
                    ' columns in the same order as the copy.
                    For j As Integer = 0 To dt.Columns.Count - 1
                        dr(j) = dt.Rows(i)(j)
                    Next
                    S_NUMBERDIGIT = dt.Rows(i)("MailNo").ToString.Length
                    S_DATATABLE_MAILTOTAL.Rows.Add(dr)
                Next
                ' After the loop the last length still needs its subtotal, followed by the
                ' grand-total row −4 carrying the sum of all Pages.
                dr = S_DATATABLE_MAILTOTAL.NewRow
                dr("kuwakeNo") = -1
                dr("MailNo") = S_NUMBERDIGIT
                dr("Pages") = PF_EXECUTESCALAR("Select Sum([Pages]) As Cnt From MailTotal Where Len([MailNo]) = " & S_NUMBERDIGIT.ToString, 1, False)
                S_DATATABLE_MAILTOTAL.Rows.Add(dr)
                dr = S_DATATABLE_MAILTOTAL.NewRow
                dr("kuwakeNo") = -4
                dr("Pages") = PF_EXECUTESCALAR("Select Sum([Pages]) As Cnt From MailTotal", 1, False)
                S_DATATABLE_MAILTOTAL.Rows.Add(dr)

            ElseIf Me.customFormatName = "MailSortingListKeso" Then
                '区分一覧表(考察付) データ設定処理
                Dim intUnity As Integer = Me.customNumberOfUnity
                PD_SQLWORK = "Select *, IIf(IsNull([pages]),1,IIf(Int([Pages]/" & intUnity.ToString & ")=[pages]/" & intUnity.ToString & ",[pages]/" & intUnity.ToString & ",Int([pages]/" & intUnity.ToString & ")+1)) AS Psu, 0 As Cnt From MailTotal LEFT JOIN [" & PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb].YBNO_KESO On Left(MailTotal.KuwakeKubun,2)=YBNO_KESO.PostDigit2 Order By " & Me.customOrderby
                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PD_adapter_WORK.Fill(S_DATATABLE_MAILTOTAL)

            Else

                '区域表 データ設定処理
                Dim DT_WORK As New DataTable
                Dim intUnity As Integer = Me.customNumberOfUnity

                PD_SQLWORK = "Select *, IIf(IsNull([pages]),1,IIf(Int([Pages]/" & intUnity.ToString & ")=[pages]/" & intUnity.ToString & ",[pages]/" & intUnity.ToString & ",Int([pages]/" & intUnity.ToString & ")+1)) AS Psu, 0 As Cnt From MailTotal Order By " & Me.customOrderby
                PD_adapter_WORK = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
                PD_adapter_WORK.Fill(DT_WORK)

                ' Clone takes the columns only; each source row is imported Psu times below, one
                ' copy per slip.
                S_DATATABLE_MAILTOTAL = DT_WORK.Clone

                For i As Integer = 0 To DT_WORK.Rows.Count - 1
                    ' Each MailTotal row becomes Psu slip rows. For PageStart 101, PageEnd 550,
                    ' Pages 450 and unit 200: slip 1 covers 101 to 300 with 200 pieces, slip 2
                    ' covers 301 to 500 with 200, slip 3 covers 501 to 550 with 450 mod 200 = 50.
                    Dim intUnityCount As Integer = Integer.Parse(DT_WORK.Rows(i)("Psu").ToString)
                    For j As Integer = 1 To intUnityCount
                        S_DATATABLE_MAILTOTAL.ImportRow(DT_WORK.Rows(i))
                        With S_DATATABLE_MAILTOTAL.Rows(S_DATATABLE_MAILTOTAL.Rows.Count - 1)
                            .Item("Cnt") = j
                            .Item("PageStart") = Integer.Parse(DT_WORK.Rows(i)("PageStart").ToString) + (intUnity * (j - 1))
                            ' On the last slip the pieces are the remainder, or a full unit when
                            ' Pages divides evenly (400 mod 200 = 0 gives 200), and PageEnd is the
                            ' source row's own end.
                            If j = Integer.Parse(DT_WORK.Rows(i)("Psu").ToString) Then
                                If Integer.Parse(.Item("Pages").ToString) = intUnity Then
                                    .Item("Pages") = intUnity
                                Else
                                    If Integer.Parse(.Item("Pages").ToString) Mod intUnity = 0 Then
                                        .Item("Pages") = intUnity
                                    Else
                                        .Item("Pages") = Integer.Parse(.Item("Pages").ToString) Mod intUnity
                                    End If
                                End If
                                .Item("PageEnd") = Integer.Parse(DT_WORK.Rows(i)("PageEnd").ToString)
                            Else
                                ' Every earlier slip holds a full unit and ends unit × j − 1 after
                                ' PageStart.
                                .Item("Pages") = intUnity
                                .Item("PageEnd") = Integer.Parse(DT_WORK.Rows(i)("PageStart").ToString) + (intUnity * j) - 1
                            End If
                        End With
                    Next
                Next
                DT_WORK.Dispose()

                ' Stride for the collated A4 order; the slip formats then start from the first
                ' row.
                S_A4STEPUP = Integer.Parse(Math.Ceiling(S_DATATABLE_MAILTOTAL.Rows.Count * 0.1).ToString)
                S_DATATABLE_ROWS = 0
                S_COPIES = 1
            End If
        End If

        '印刷可能範囲 ページ数設定
        With S_PRINTDOC
            Select Case Me.customFormatName
                Case "MailSortingList", "MailSortingListSumLine", "MailSortingListKeso"
                    .PrinterSettings.MinimumPage = 1
                    ' Page counts follow each handler's rows per page: 35 per list page, one slip
                    ' per single page, ten per A4 sheet and 21 per postage page, so 36 list rows
                    ' make 2 pages.
                    .PrinterSettings.MaximumPage = Integer.Parse(Math.Ceiling(S_DATATABLE_MAILTOTAL.Rows.Count / 35).ToString)
                Case "radioSingle"
                    .PrinterSettings.MinimumPage = 1
                    .PrinterSettings.MaximumPage = S_DATATABLE_MAILTOTAL.Rows.Count
                Case "radioA4"
                    .PrinterSettings.MinimumPage = 1
                    .PrinterSettings.MaximumPage = Integer.Parse(Math.Ceiling(S_DATATABLE_MAILTOTAL.Rows.Count * 0.1).ToString)

                Case "PostageList"
                    .PrinterSettings.MinimumPage = 1
                    .PrinterSettings.MaximumPage = Integer.Parse(Math.Ceiling(S_DATATABLE_MAILTOTAL.Rows.Count / 21).ToString)
            End Select
        End With

        '次ページテキストボックス表示
        Me.txtPage.Text = S_PAGECOUNT.ToString

        'プリントドキュメント印刷
        Me.prtPreview.Document = S_PRINTDOC

    End Sub

    '次ページボタン クリック処理
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        'ページ設定からの呼び出し
        S_PAGECOUNT = Integer.Parse(Me.txtPage.Text)
        ' Starts from the text box, so a value typed without pressing Enter is used as well; text
        ' that is not a number throws here.
        S_PAGECOUNT += 1

        '印刷可能範囲チェック
        If S_PRINTDOC.PrinterSettings.MaximumPage < S_PAGECOUNT Then
            ' Past the last page the count is clamped and nothing is redrawn; txtPage keeps the
            ' value it had.
            S_PAGECOUNT = S_PRINTDOC.PrinterSettings.MaximumPage
        Else
            '内部処理
            S_PREVIEWCHECK = False

            S_PRINTDOC.DefaultPageSettings.PrinterSettings.FromPage = S_PAGECOUNT - 1
            Me.prtPreview.Document = Me.S_PRINTDOC : Me.prtPreview.InvalidatePreview() ' Mono's preview shows the same document again only when told

            '次ページテキストボックス表示
            Me.txtPage.Text = S_PAGECOUNT.ToString
            Select Case Me.customFormatName
                Case "radioSingle"
                    ' Single slips map page n to row n − 1; standard A4 sheets map it to row (n −
                    ' 1) × 10, so page 3 starts at row 20; the collated order starts sheet n at
                    ' row n − 1. The list formats take their rows from S_PAGECOUNT alone.
                    S_DATATABLE_ROWS = S_PAGECOUNT - 1
                    S_COPIES = 1
                Case "radioA4"
                    If Me.SortStandard.Checked Then
                        S_DATATABLE_ROWS = (S_PAGECOUNT - 1) * 10
                        S_COPIES = 1
                    Else
                        S_DATATABLE_ROWS = S_PAGECOUNT - 1
                        S_COPIES = 1
                    End If
                Case Else

            End Select
        End If
    End Sub

    '前ページボタン クリック処理
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click

        'ページ設定からの呼び出し
        S_PAGECOUNT = Integer.Parse(Me.txtPage.Text)
        S_PAGECOUNT -= 1

        '印刷可能範囲チェック
        If S_PAGECOUNT < 1 Then
            ' Before the first page the count stays at 1 and row 0, and the preview is not
            ' refreshed.
            S_PAGECOUNT = 1
            S_DATATABLE_ROWS = 0

            Select Case customFormatName
                Case "radioSingle", "radioA4"
                    S_COPIES = 1
            End Select
        Else
            Select Case customFormatName
                Case "radioSingle"
                    ' Same page-to-row mapping as the next-page button.
                    S_DATATABLE_ROWS = S_PAGECOUNT - 1
                    S_COPIES = 1
                Case "radioA4"
                    If Me.SortStandard.Checked Then
                        S_DATATABLE_ROWS = (S_PAGECOUNT - 1) * 10
                        S_COPIES = 1
                    Else
                        S_DATATABLE_ROWS = S_PAGECOUNT - 1
                        S_COPIES = 1
                    End If
                Case Else

            End Select

            '内部処理
            S_PREVIEWCHECK = False

            '補正ページ数設定
            S_PRINTDOC.DefaultPageSettings.PrinterSettings.FromPage = S_PAGECOUNT - 1
            Me.prtPreview.Document = Me.S_PRINTDOC : Me.prtPreview.InvalidatePreview()

            '次ページテキストボックス表示
            Me.txtPage.Text = S_PAGECOUNT.ToString
        End If
    End Sub

    ''' <summary>ページ設定 クリック処理</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    Private Sub btnPageSetting_Click(sender As Object, e As EventArgs) Handles btnPageSetting.Click
        Dim DLG_REF As New SyreVex.dRSectionWarifuPageSetting

        '初期設定
        DLG_REF.customPrintDocument.PrinterSettings = S_PRINTDOC.PrinterSettings
        ' The dialog works on the document's current settings, and they are written back to
        ' S_PRINTDOC only when it returns OK.
        DLG_REF.customPrintDocument.DefaultPageSettings = S_PRINTDOC.DefaultPageSettings
        '選択ダイアログ表示
        If DLG_REF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            With DLG_REF
                S_PRINTDOC.PrinterSettings = .customPrintDocument.PrinterSettings
                S_PRINTDOC.DefaultPageSettings = .customPrintDocument.DefaultPageSettings
            End With
            'ユーザー設定用紙の時に用紙サイズを印刷可能領域から再設定
            With S_PRINTDOC.DefaultPageSettings
                Dim intRawKind As Integer = .PaperSize.RawKind
                Select Case intRawKind
                    ' For the custom paper kinds the size becomes the printable area's far edges,
                    ' X + Width by Y + Height, in hundredths of an inch, keeping the same RawKind.
                    Case 256, 257   'ユーザー設定用紙、カスタム郵便はがき
                        Dim custom_width As Single = .PrintableArea.X + .PrintableArea.Width
                        Dim custom_height As Single = .PrintableArea.Y + .PrintableArea.Height
                        .PaperSize = New Printing.PaperSize(.PaperSize.PaperName.ToString, CInt(custom_width), CInt(custom_height))
                        .PaperSize.RawKind = intRawKind
                End Select
            End With


            '非表示余白補正(プリンタードライバーの余白設定の補正)
            S_MARGINTOP = (S_PRINTDOC.DefaultPageSettings.Margins.Top - S_PRINTDOC.DefaultPageSettings.HardMarginY) * 0.254
            ' Offsets are recomputed from the new margins before the preview redraws.
            S_MARGINLEFT = (S_PRINTDOC.DefaultPageSettings.Margins.Left - S_PRINTDOC.DefaultPageSettings.HardMarginX) * 0.254

            Me.prtPreview.Document = Me.S_PRINTDOC : Me.prtPreview.InvalidatePreview()

        End If
    End Sub

    '印刷ボタン クリック処理
    Private Sub btnPrintDialog_Click(sender As Object, e As EventArgs) Handles btnPrintDialog.Click

        Using DLG_REF As New SyreVex.dRPrinter
            '内部処理
            S_NUMBERDIGIT = 0
            DLG_REF.Document = S_PRINTDOC
            DLG_REF.buttonProperty.Visible = False
            DLG_REF.PrinterSettings.MinimumPage = 1
            DLG_REF.PrinterSettings.MaximumPage = S_PRINTDOC.PrinterSettings.MaximumPage
            DLG_REF.PrinterSettings.FromPage = 1
            ' The dialog opens with the whole range, page 1 to MaximumPage, selected.
            DLG_REF.PrinterSettings.ToPage = S_PRINTDOC.PrinterSettings.MaximumPage

            If DLG_REF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                Select Case S_PRINTDOC.PrinterSettings.PrintRange
                    Case PrintRange.CurrentPage
                    Case PrintRange.SomePages
                        ' A job starts at FromPage for a page range and at 1 for all pages; for
                        ' the current page it starts wherever the preview left S_PAGECOUNT.
                        S_PAGECOUNT = S_PRINTDOC.PrinterSettings.FromPage
                    Case PrintRange.AllPages
                        S_PAGECOUNT = 1
                End Select

                '非表示余白補正(プリンタードライバーの余白設定の補正)
                S_MARGINTOP = (S_PRINTDOC.DefaultPageSettings.Margins.Top - S_PRINTDOC.DefaultPageSettings.HardMarginY) * 0.254
                S_MARGINLEFT = (S_PRINTDOC.DefaultPageSettings.Margins.Left - S_PRINTDOC.DefaultPageSettings.HardMarginX) * 0.254

                Dim intConvUnity As Integer = 0

                Select Case customFormatName
                    Case "radioSingle"
                        S_DATATABLE_ROWS = S_PAGECOUNT - 1
                        S_COPIES = 1
                        ' Driver settings for the slip formats are written to WarifuPrinter before
                        ' printing. Where GetHdevmode and kernel32 are missing (Mono) nothing can be
                        ' captured, and the print goes on with the settings shown.
                        Try
                            S_DRIVERSAVE()
                        Catch ex As DllNotFoundException
                        End Try
                    Case "radioA4"
                        If Me.SortStandard.Checked Then
                            S_DATATABLE_ROWS = (S_PAGECOUNT - 1) * 10
                            S_COPIES = 1
                        Else
                            S_DATATABLE_ROWS = S_PAGECOUNT - 1
                            S_COPIES = 1
                        End If
                        Try
                            S_DRIVERSAVE()
                        Catch ex As DllNotFoundException
                        End Try
                    Case "PostageList"

                    Case Else
                        ' For the list formats a row and a remaining count are found by adding
                        ' Warifu counts until the running total reaches the page's block of ten:
                        ' with Pages 450, 300 and 900 and unit 200 the counts are 3, 2 and 5,
                        ' totals 3, 5 and 10, so page 1 stops at row 0 with S_COPIES 3.
                        For j = 0 To S_DATATABLE_MAILTOTAL.Rows.Count - 1
                            intConvUnity = intConvUnity + Integer.Parse(Math.Ceiling(Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(j)("Pages").ToString) / Me.customNumberOfUnity).ToString)
                            If S_PAGECOUNT <= Math.Ceiling(intConvUnity / 10) Then
                                S_DATATABLE_ROWS = j
                                S_COPIES = intConvUnity - ((S_PAGECOUNT - 1) * 10)
                                Exit For
                            End If
                        Next
                End Select
                ' Print() pages through the chosen range only if S_PREVIEWCHECK is already True,
                ' which the first preview render sets. With it False the job ends after one page.
                ' The preview control (Mono's) leaves its preview controller on the document, so the
                ' default controller is set back first.
                S_PRINTDOC.PrintController = New PrintControllerWithStatusDialog(New StandardPrintController)
                S_PRINTDOC.Print()

                ' Writes the page settings used for the job to the console.
                Console.WriteLine("btnPrintDialog_Click:" & S_PRINTDOC.DefaultPageSettings.ToString)
            End If
        End Using
    End Sub

    ''' <summary>ページ遷移テキストボックスキー操作時 実行処理</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    Private Sub txtPage_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPage.KeyDown

        ' Only Enter acts; other keys just edit the text box.
        If e.KeyCode = Keys.Enter Then

            '値チェック処理
            Dim intInputPage As Integer = 0
            ' Empty or non-numeric input is rejected and the box shows the current page again.
            If Not Me.txtPage.Text = "" AndAlso Integer.TryParse(Me.txtPage.Text, intInputPage) Then
            Else
                MsgBox("入力された値が正しくあありません。")
                Me.txtPage.Text = S_PAGECOUNT.ToString
                Exit Sub
            End If

            '入力範囲チェック
            If Integer.Parse(Me.txtPage.Text) < 1 Then
                MsgBox("入力された値が正しくあありません。")
                Me.txtPage.Text = S_PAGECOUNT.ToString
                Exit Sub
            End If

            'プリントドキュメントの最大値チェック
            If Integer.Parse(Me.txtPage.Text) > S_PRINTDOC.PrinterSettings.MaximumPage Then
                MsgBox("最終ページは " & Format(S_PRINTDOC.PrinterSettings.MaximumPage, "#,##0") & "頁です。" & vbCrLf & vbCrLf & "最終ページより大きな値は入力できません。")
                Me.txtPage.Text = S_PAGECOUNT.ToString
                Exit Sub
            End If

            'データ例外(最後のページを越えた場合ケースがある)
            S_PAGECOUNT = Integer.Parse(Me.txtPage.Text)

            Dim intA As Integer = 0

            '内部処理
            Select Case customFormatName

                Case "radioSingle"
                    ' Same page-to-row mapping as the navigation buttons, applied before the
                    ' preview is refreshed.
                    S_DATATABLE_ROWS = S_PAGECOUNT - 1
                    S_COPIES = 1
                Case "radioA4"
                    If Me.SortStandard.Checked Then
                        S_DATATABLE_ROWS = (S_PAGECOUNT - 1) * 10
                        S_COPIES = 1
                    Else
                        S_DATATABLE_ROWS = S_PAGECOUNT - 1
                        S_COPIES = 1
                    End If
                Case Else

            End Select

            S_PREVIEWCHECK = False

            '補正ページ数設定
            S_PRINTDOC.DefaultPageSettings.PrinterSettings.FromPage = S_PAGECOUNT - 1
            '内部印刷処理
            Me.prtPreview.Document = Me.S_PRINTDOC : Me.prtPreview.InvalidatePreview()

        End If
    End Sub

    ''' <summary>ページ遷移テキストボックス フォーカス消失時 実行処理</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub txtPage_LostFocus(sender As Object, e As EventArgs) Handles txtPage.LostFocus
        'テキストボックス空白＝フォーカス外れる＝バックアップ表示
        If Me.txtPage.Text = "" Then Me.txtPage.Text = S_PAGECOUNT.ToString
    End Sub

    '   ****************** プレビュー表示ズーム設定 ****************** 

    ''' <summary>印刷プレビュー ズーム 手動設定時 呼び出しイベント</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itmJust_Click(sender As Object, e As EventArgs) Handles itmJust.Click
        ' AutoZoom fits the page into the control; the other menu items set a fixed factor, where
        ' 1 is 100 percent.
        prtPreview.AutoZoom = True
    End Sub

    ''' <summary>印刷プレビュー ズーム 10%設定時 呼び出しイベント</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itm010_Click(sender As Object, e As EventArgs) Handles itm010.Click
        prtPreview.Zoom = 0.1
    End Sub

    ''' <summary>印刷プレビュー ズーム 25%設定時 呼び出しイベント</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itm025_Click(sender As Object, e As EventArgs) Handles itm025.Click
        prtPreview.Zoom = 0.25
    End Sub

    ''' <summary>印刷プレビュー ズーム 50%設定時 呼び出しイベント</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itm050_Click(sender As Object, e As EventArgs) Handles itm050.Click
        prtPreview.Zoom = 0.5
    End Sub

    ''' <summary>印刷プレビュー ズーム 75%設定時 呼び出しイベント</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itm075_Click(sender As Object, e As EventArgs) Handles itm075.Click
        prtPreview.Zoom = 0.75
    End Sub

    ''' <summary>印刷プレビュー ズーム 100%設定時 呼び出しイベント</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itm100_Click(sender As Object, e As EventArgs) Handles itm100.Click
        prtPreview.Zoom = 1
    End Sub

    ''' <summary>印刷プレビュー ズーム 200%設定時 呼び出しイベント</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itm200_Click(sender As Object, e As EventArgs) Handles itm200.Click
        prtPreview.Zoom = 2
    End Sub

    ''' <summary>印刷プレビュー ズーム 500%設定時 呼び出しイベント</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itm500_Click(sender As Object, e As EventArgs) Handles itm500.Click
        prtPreview.Zoom = 5
    End Sub

    ''' <summary>帳票レイアウト サイズ変更</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itemFontSize_Click(sender As Object, e As EventArgs) Handles itemLarge.Click,
                                                                        itemMedium.Click,
                                                                        itemSmall.Click,
                                                                        itemCustom.Click

        Dim itemList() As ToolStripMenuItem = {itemLarge, itemMedium, itemSmall, itemCustom}

        ' The four items behave as one group: only the clicked item ends up checked.
        For Each item As ToolStripMenuItem In itemList
            If item Is sender Then
                item.CheckState = CheckState.Checked
            Else
                item.CheckState = CheckState.Unchecked
            End If
        Next

        'チェック項目選択
        If Me.itemLarge.Checked Then
            S_LAYOUT = 1
        ElseIf Me.itemSmall.Checked Then
            S_LAYOUT = 2
        ElseIf Me.itemCustom.Checked Then
            S_LAYOUT = 3
        Else
            S_LAYOUT = 0
        End If

        '内部処理
        S_PREVIEWCHECK = False

        ' The page in the box is kept and redrawn in the new layout; here FromPage is set to the
        ' page itself, while the navigation handlers store the page minus one.
        S_PAGECOUNT = Integer.Parse(Me.txtPage.Text)
        Dim intA As Integer = 0

        Select Case Me.customFormatName
            Case "radioSingle"
                S_DATATABLE_ROWS = S_PAGECOUNT - 1
                S_COPIES = 1
            Case "radioA4"
                If Me.SortStandard.Checked Then
                    S_DATATABLE_ROWS = (S_PAGECOUNT - 1) * 10
                    S_COPIES = 1
                Else
                    S_DATATABLE_ROWS = S_PAGECOUNT - 1
                    S_COPIES = 1
                End If
            Case Else

        End Select

        '印刷用データテーブル次レコードポイント設定
        S_PRINTDOC.DefaultPageSettings.PrinterSettings.FromPage = S_PAGECOUNT
        'プレビュー印刷
        prtPreview.Document = S_PRINTDOC : prtPreview.InvalidatePreview()
    End Sub

    ''' <summary>出力順 プロパティ</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    ''' <remarks></remarks>
    Private Sub itemSort_Click(sender As Object, e As EventArgs) Handles SortStandard.Click, SortConflict.Click
        ' The sort order only applies to the A4 slip sheets.
        If Not Me.customFormatName = "radioA4" Then
            Exit Sub
        End If

        Dim itemList() As ToolStripMenuItem = {SortStandard, SortConflict}

        For Each item As ToolStripMenuItem In itemList
            If item Is sender Then
                item.CheckState = CheckState.Checked
            Else
                item.CheckState = CheckState.Unchecked
            End If
        Next

        ' Both handlers are removed first so exactly one is attached afterward, whichever was
        ' active; removing a handler that is not attached does nothing.
        RemoveHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_WARIFUA4
        RemoveHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_WARIFUA4CONFLICT

        If SortConflict.Checked Then
            S_PRINTDOC.DocumentName = "楽送　割符Ａ４ 帳合"
            AddHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_WARIFUA4CONFLICT
        Else
            S_PRINTDOC.DocumentName = "楽送　割符Ａ４ 標準"
            AddHandler S_PRINTDOC.PrintPage, AddressOf S_PRINTPAGE_WARIFUA4
        End If

        '内部処理
        Me.txtPage.Text = "1"
        ' Changing the order starts again at page 1, because the same page number maps to
        ' different rows in the two orders.
        S_PAGECOUNT = Integer.Parse(Me.txtPage.Text)
        Dim intA As Integer = 0

        Select Case customFormatName

            Case "radioSingle"
                S_DATATABLE_ROWS = S_PAGECOUNT - 1
                S_COPIES = 1
                S_DRIVERSAVE()

            Case "radioA4"
                If Me.SortStandard.Checked Then
                    S_DATATABLE_ROWS = (S_PAGECOUNT - 1) * 10
                    S_COPIES = 1
                Else
                    S_DATATABLE_ROWS = S_PAGECOUNT - 1
                    S_COPIES = 1
                End If
                Try : S_DRIVERSAVE() : Catch ex As DllNotFoundException : End Try ' as in btnPrintDialog_Click: no DEVMODE on Mono

            Case Else

        End Select

        S_PREVIEWCHECK = False
        S_PRINTDOC.DefaultPageSettings.PrinterSettings.FromPage = S_PAGECOUNT - 1
        Me.prtPreview.Document = Me.S_PRINTDOC : Me.prtPreview.InvalidatePreview()
    End Sub

    ''' <summary>割符レイアウトサイズ編集 実行処理</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    Private Sub itemEdit_Click(sender As Object, e As EventArgs) Handles itemEdit.Click
        'レイアウト編集
        S_LAYOUT_WARIFUEDIT()

        'イメージファイル存在チェック
        If Not PF_TABLEEXISTS("WarifuImage", 2, Nothing, False) Then Exit Sub

        ' After the editor closes, the layout table is reloaded and the user layout is selected
        ' even if nothing was changed; if the table still does not exist, nothing else happens.
        PD_SQLWORK = "Select * From WarifuImage"
        Dim ADAPTER As New OleDb.OleDbDataAdapter(PD_SQLWORK, PDCONNECTION_HOJYO)
        S_TBLLAYOUT = New DataTable
        ADAPTER.Fill(S_TBLLAYOUT)
        ADAPTER.Dispose()

        '項目選択
        Me.itemLarge.Checked = False
        Me.itemMedium.Checked = False
        Me.itemSmall.Checked = False
        Me.itemCustom.Enabled = True
        Me.itemCustom.Checked = True
        S_LAYOUT = 3

        '内部処理
        S_PREVIEWCHECK = False

        S_PAGECOUNT = Integer.Parse(Me.txtPage.Text)

        '印刷用データテーブル次レコードポイント設定
        S_PRINTDOC.DefaultPageSettings.PrinterSettings.FromPage = S_PAGECOUNT
        'プレビュー印刷
        prtPreview.Document = S_PRINTDOC : prtPreview.InvalidatePreview()
    End Sub

    ''' <summary>割符ドライバー設定 ものっそ特殊</summary>
    ''' <remarks>プリンタードライバーのプロパティ設定を取得情報に次回プレビュー表示時にセットする。</remarks>
    Private Sub S_DRIVERSET()

        '初期設定
        Dim intLayoutNo As Integer = 0
        ' Only layout 1, the single slip, is restored from saved settings.
        Select Case customFormatName
            Case "radioSingle"
                intLayoutNo = 1
            Case Else
                Exit Sub
        End Select

        Dim hPrinter As IntPtr = IntPtr.Zero
        Dim ADAPTER As New OleDb.OleDbDataAdapter("Select * From WarifuPrinter Where layout = " & intLayoutNo.ToString, PDCONNECTION_HOJYO)
        Dim DTABLE_WORK As New DataTable
        ADAPTER.Fill(DTABLE_WORK)
        ' Without a saved row the document prepared in Load is kept unchanged.
        If DTABLE_WORK.Rows.Count > 0 Then

            ' A fresh document replaces S_PRINTDOC, so the paper, orientation and margins set on
            ' the old one in Load are dropped; only the saved values below are applied.
            S_PRINTDOC = New PrintDocument

            If intLayoutNo = 1 Then
                S_PRINTDOC.DocumentName = "楽送　割符単枚"
            Else
                S_PRINTDOC.DocumentName = "楽送　割符Ａ４ 標準"
            End If

            ' Driver data are applied only when PF_PRINTERCHECK accepts the saved printer name.
            If PF_PRINTERCHECK(DTABLE_WORK.Rows(0)("printername").ToString) Then '保存済みプリンターの存在確認
                S_PRINTDOC.PrinterSettings.PrinterName = DTABLE_WORK.Rows(0)("printername").ToString
                ' The saved DEVMODE bytes are copied into unmanaged memory for SetHdevmode, and
                ' that memory is released right after the call.
                Dim binarydata As Byte() = DTABLE_WORK.Rows(0)("DriverData")
                Dim mempt As IntPtr = Marshal.AllocHGlobal(binarydata.Length)
                ' 比較元からコピー先へコピーします。
                Marshal.Copy(binarydata, 0, mempt, binarydata.Length)
                S_PRINTDOC.PrinterSettings.SetHdevmode(mempt)
                Marshal.FreeHGlobal(mempt)

                'ユーザー設定用紙の時に用紙サイズを印刷可能領域から再設定
                With S_PRINTDOC
                    Console.WriteLine(.DefaultPageSettings)
                    With .DefaultPageSettings
                        ' The saved paper name is kept with the driver's width and height; top and
                        ' left margins come from the saved row, while right and bottom stay at the
                        ' new document's defaults.
                        .PaperSize = New Printing.PaperSize(DTABLE_WORK.Rows(0)("papername").ToString, .PaperSize.Width, .PaperSize.Height)
                        .Margins.Top = DirectCast(DTABLE_WORK.Rows(0)("margintop"), Integer)
                        .Margins.Left = DirectCast(DTABLE_WORK.Rows(0)("marginleft"), Integer)
                        '256：ユーザー設定用紙　257：カスタム郵便はがき
                        Dim intRawKind As Integer = .PaperSize.RawKind
                        ' In Visual Basic AndAlso binds tighter than OrElse, so this reads as
                        ' RawKind 256, or RawKind 257 with a Custom kind; then each size becomes
                        ' hard margin plus printable origin plus printable extent.
                        If intRawKind = 256 OrElse intRawKind = 257 AndAlso .PaperSize.Kind = PaperKind.Custom Then
                            Dim custom_width As Single = .HardMarginX + .PrintableArea.X + .PrintableArea.Width
                            Dim custom_height As Single = .HardMarginY + .PrintableArea.Y + .PrintableArea.Height
                            .PaperSize = New Printing.PaperSize(DTABLE_WORK.Rows(0)("papername").ToString, Integer.Parse(custom_width.ToString), Integer.Parse(custom_height.ToString))
                            .PaperSize.RawKind = intRawKind
                        End If
                    End With
                    Console.WriteLine(.DefaultPageSettings)
                End With

            End If
        End If
        'OLEDBリソースを解放する
        ADAPTER.Dispose()
    End Sub

    ''' <summary>割符ドライバー設定 保存</summary>
    Private Sub S_DRIVERSAVE()
        Dim hdmOutput As IntPtr = IntPtr.Zero
        Dim hdmInput As IntPtr = IntPtr.Zero
        Dim hPrinter As IntPtr = IntPtr.Zero
        Dim hDevModeOutput As IntPtr = IntPtr.Zero
        Dim hDevModeInput As IntPtr = IntPtr.Zero

        Try
            Dim sPrinterName As String = S_PRINTDOC.PrinterSettings.PrinterName
            ' GetHdevmode returns a global memory handle holding the driver settings merged with
            ' the page settings; both handles are unlocked and freed in Finally.
            hDevModeInput = S_PRINTDOC.PrinterSettings.GetHdevmode(S_PRINTDOC.DefaultPageSettings)

            'デフォルトDEVMODE
            hDevModeOutput = S_PRINTDOC.PrinterSettings.GetHdevmode(S_PRINTDOC.DefaultPageSettings)

            'DEVMODEをロック
            hdmOutput = GlobalLock(hDevModeInput)
            hdmInput = GlobalLock(hDevModeOutput)

            ' When the printer cannot be opened nothing is saved; Finally still runs and releases
            ' the handles.
            If OpenPrinter(sPrinterName, hPrinter, IntPtr.Zero) = False Then
                Exit Sub
            End If

            ' With null buffers and mode 0, DocumentProperties returns the size in bytes of the
            ' printer's full DEVMODE, and that many bytes are copied from the locked
            ' hDevModeOutput block.
            Dim mySize As Integer = DocumentProperties(Me.Handle, hPrinter, sPrinterName, IntPtr.Zero, IntPtr.Zero, 0)
            Dim DriverData(mySize - 1) As Byte
            Marshal.Copy(hdmInput, DriverData, 0, mySize)

            Dim intLayout As Integer = 0

            ' Layout numbers match the rows S_DRIVERSET reads, 1 for single slips and 2 for A4
            ' sheets; other formats save nothing.
            Select Case customFormatName
                Case "radioSingle"
                    intLayout = 1
                Case "radioA4"
                    intLayout = 2
                Case Else
                    Exit Sub
            End Select

            Dim Adapter As New OleDb.OleDbDataAdapter("Select * From WarifuPrinter Where layout = " & intLayout.ToString, PDCONNECTION_HOJYO)
            ' The command builder derives Insert and Update commands from the Select, so the row
            ' is added when missing and updated otherwise; only the first row for a layout is
            ' written.
            Dim Builder As New OleDb.OleDbCommandBuilder(Adapter)
            Dim Dtable_WORK As New DataTable
            Adapter.Fill(Dtable_WORK)

            If Dtable_WORK.Rows.Count = 0 Then Dtable_WORK.Rows.Add()
            Dtable_WORK.Rows(0)("layout") = intLayout
            Dtable_WORK.Rows(0)("printername") = S_PRINTDOC.PrinterSettings.PrinterName.ToString
            Dtable_WORK.Rows(0)("papername") = S_PRINTDOC.DefaultPageSettings.PaperSize.PaperName
            Dtable_WORK.Rows(0)("sourcename") = S_PRINTDOC.DefaultPageSettings.PaperSource.SourceName
            Dtable_WORK.Rows(0)("margintop") = S_PRINTDOC.DefaultPageSettings.Margins.Top
            Dtable_WORK.Rows(0)("marginleft") = S_PRINTDOC.DefaultPageSettings.Margins.Left
            Dtable_WORK.Rows(0)("driverdata") = DriverData
            Adapter.Update(Dtable_WORK)

            '解放
            Dtable_WORK.Dispose()
            Builder.Dispose()
            Adapter.Dispose()
        Finally
            GlobalUnlock(hDevModeInput)
            GlobalFree(hDevModeInput)
            GlobalUnlock(hDevModeOutput)
            GlobalFree(hDevModeOutput)
            ClosePrinter(hPrinter)
        End Try
    End Sub

    ''' <summary>データ出力 実行処理</summary>
    ''' <param name="sender">ソースオブジェクト</param>
    ''' <param name="e">イベントアーギュメント</param>
    Private Sub btnOutput_Click(sender As Object, e As EventArgs) Handles btnOutput.Click

        '定義
        Dim strFilter As String = ""

        strFilter = "ＣＳＶファイル(*.csv)|*.csv"
        Dim D_FILE As SaveFileDialog = New SaveFileDialog

        'CSVファイル設定
        D_FILE.Filter = strFilter
        ' Without the overwrite prompt an existing file is replaced without asking, since
        ' WriteAllLines rewrites it completely.
        D_FILE.OverwritePrompt = False

        '処理選択
        If D_FILE.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim FileName As String = D_FILE.FileName
        ' Only the two plain list formats export; for any other format the chosen name is dropped
        ' and no completion message appears.
        Select Case Me.customFormatName
            Case "MailSortingList"
                S_OUTPUT_CSV_MAILSORTINGLIST(FileName)
            Case "MailSortingListSumLine"
                S_OUTPUT_CSV_MAILSORTINGLISTSUMLINE(FileName)
            Case Else
                Exit Sub
        End Select

        PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Function", "Item" & PF_XMLSTRING_INDEX(NameOf(btnOutput)), "MsgBox" & PF_XMLSTRING_INDEX("Completed"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Writes the subtotal list in the same row order as the preview, marker rows included.
    ''' </summary>
    Private Sub S_OUTPUT_CSV_MAILSORTINGLISTSUMLINE(ByVal sFile As String)

        Dim strsprit As String = ","
        Dim encode As Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim intLast As Integer = 0
        Dim strMessage As String = ""
        Dim intSize As Integer = 0
        ' Two heading lines plus one line per table row; an upper bound of Rows.Count + 1 gives
        ' exactly Rows.Count + 2 slots.
        Dim strOutput() As String = New String(S_DATATABLE_MAILTOTAL.Rows.Count + 1) {} '配列

        '項目設定処理
        strOutput(intLast) = """区分一覧表"","
        strOutput(intLast) = strOutput(intLast) & """処理データ：" & PD_SYSTEM_SETTING.sMdbName & ""","
        strOutput(intLast) = strOutput(intLast) & """作成日時：" & Now.ToString("yyyy/MM/dd") & """"
        intLast += 1
        strOutput(intLast) = """区分№"","
        strOutput(intLast) = strOutput(intLast) & """区分"","
        strOutput(intLast) = strOutput(intLast) & """件数"","
        strOutput(intLast) = strOutput(intLast) & """印刷№"","
        strOutput(intLast) = strOutput(intLast) & """割符数"""
        intLast += 1

        For i = 0 To S_DATATABLE_MAILTOTAL.Rows.Count - 1
            ' Marker rows follow the printed list: −1 gives a two-cell subtotal, −2 an empty line,
            ' −3 the header repeated, −4 the grand total.
            Select Case CInt(S_DATATABLE_MAILTOTAL.Rows(i)("KuwakeNo"))
                Case -1
                    strMessage = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Label" & PF_XMLSTRING_INDEX("SubTotal"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    strOutput(intLast) = """" & S_DATATABLE_MAILTOTAL.Rows(i)("MailNo").ToString & strMessage & ""","
                    intSize = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Pages").ToString)
                    ' Numbers keep their thousands separators inside the quotes, so 1,234 stays
                    ' one field.
                    strOutput(intLast) = strOutput(intLast) & """" & intSize.ToString("#,##0") & """"
                Case -2 'ひとまとめになっちゃう
                    strOutput(intLast) = ""
                Case -3
                    strOutput(intLast) = """区分№"","
                    strOutput(intLast) = strOutput(intLast) & """区分"","
                    strOutput(intLast) = strOutput(intLast) & """件数"","
                    strOutput(intLast) = strOutput(intLast) & """印刷№"","
                    strOutput(intLast) = strOutput(intLast) & """割符数"""
                Case -4
                    strMessage = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Label" & PF_XMLSTRING_INDEX("Total"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                    strOutput(intLast) = """" & strMessage & ""","
                    intSize = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Pages").ToString)
                    strOutput(intLast) = strOutput(intLast) & """" & intSize.ToString("#,##0") & """"
                Case Else
                    intSize = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Pages").ToString)
                    strOutput(intLast) = """" & S_DATATABLE_MAILTOTAL.Rows(i)("KuwakeNo").ToString & ""","
                    strOutput(intLast) = strOutput(intLast) & """" & S_DATATABLE_MAILTOTAL.Rows(i)("MailNo").ToString.Replace("X", "") & ""","
                    strOutput(intLast) = strOutput(intLast) & """" & intSize.ToString("#,##0") & ""","
                    ' The print range shares one quoted field as start～end, for example 101～300.
                    strOutput(intLast) = strOutput(intLast) & """" & Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageStart").ToString).ToString("#,##0") & "～"
                    strOutput(intLast) = strOutput(intLast) & Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageEnd").ToString).ToString("#,##0") & ""","
                    strOutput(intLast) = strOutput(intLast) & """" & Math.Ceiling(intSize / customNumberOfUnity).ToString("#,##0") & """"
            End Select
            intLast += 1
        Next
        ' Written in Shift_JIS, one array element per line, replacing any existing file.
        File.WriteAllLines(sFile, strOutput, encode)
    End Sub

    ''' <summary>
    ''' Writes the plain list to CSV with the same two heading lines, one line per row and no marker
    ''' rows.
    ''' </summary>
    Private Sub S_OUTPUT_CSV_MAILSORTINGLIST(ByVal sFile As String)

        Dim strsprit As String = ","
        Dim encode As Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim intLast As Integer = 0
        Dim intSize As Integer = 0
        ' Two heading lines plus one line per row, the same sizing as the subtotal export.
        Dim strOutput() As String = New String(S_DATATABLE_MAILTOTAL.Rows.Count + 1) {} '配列

        '項目設定処理
        strOutput(intLast) = """区分一覧表"","
        strOutput(intLast) = strOutput(intLast) & """処理データ：" & PD_SYSTEM_SETTING.sMdbName & ""","
        strOutput(intLast) = strOutput(intLast) & """作成日時：" & Now.ToString("yyyy/MM/dd") & """"
        intLast += 1
        strOutput(intLast) = """区分№"","
        strOutput(intLast) = strOutput(intLast) & """区分"","
        strOutput(intLast) = strOutput(intLast) & """件数"","
        strOutput(intLast) = strOutput(intLast) & """印刷№"","
        strOutput(intLast) = strOutput(intLast) & """割符数"""
        intLast += 1

        For i = 0 To S_DATATABLE_MAILTOTAL.Rows.Count - 1
            intSize = Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("Pages").ToString)
            strOutput(intLast) = """" & S_DATATABLE_MAILTOTAL.Rows(i)("KuwakeNo").ToString & ""","
            strOutput(intLast) = strOutput(intLast) & """" & S_DATATABLE_MAILTOTAL.Rows(i)("MailNo").ToString.Replace("X", "") & ""","
            strOutput(intLast) = strOutput(intLast) & """" & intSize.ToString("#,##0") & ""","
            strOutput(intLast) = strOutput(intLast) & """" & Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageStart").ToString).ToString("#,##0") & "～"
            strOutput(intLast) = strOutput(intLast) & Integer.Parse(S_DATATABLE_MAILTOTAL.Rows(i)("PageEnd").ToString).ToString("#,##0") & ""","
            strOutput(intLast) = strOutput(intLast) & """" & Math.Ceiling(intSize / customNumberOfUnity).ToString("#,##0") & """"
            intLast += 1
        Next i

        File.WriteAllLines(sFile, strOutput, encode)

    End Sub

#End Region

End Class
