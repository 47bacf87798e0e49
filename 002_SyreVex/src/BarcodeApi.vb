' Turns one barcode item of a layout, held as a DataRow, into a BarCodeControl set up from the
' row's columns, and draws the generated image onto a Graphics supplied by the caller. The byte
' constants are the codes stored in those columns, and each routine maps them case by case onto
' the control's enumerations. PS_PRINTBARCODE sizes the bars by dividing the row's height and
' width by millimetres per dot, and reports drawing failures in a message box. PS_DOTCKBARCODE
' uses the inverse factor, also copies a bitmap of the barcode to the clipboard, can draw a second
' copy onto an overlap-check surface, and ignores drawing failures. Each call creates its own
' control and disposes it before returning, so calls share no state.
Imports AdvanceSoftware.VBBarCode4

Module BarcodeApi
#Region "DLL定数定義"
    ' バーコードタイプ 
    Public Const CNBAR_TYPEJAN8 As Byte = 1                  'JAN-8(短縮)
    ''' <summary>
    ''' Codes 1 to 16 are the values read from the row's bar type column, and both routines map each
    ''' one to exactly one BarCodeType member.
    ''' </summary>
    Public Const CNBAR_TYPEJAN13 As Byte = 2                 'JAN-13
    Public Const CNBAR_TYPEUPCA As Byte = 3                  'UPC-A
    Public Const CNBAR_TYPEUPCE As Byte = 4                  'UPC-E
    Public Const CNBAR_TYPEITF6 As Byte = 5                  'ITF-6
    Public Const CNBAR_TYPEITF14 As Byte = 6                 'ITF-14
    Public Const CNBAR_TYPEITF16 As Byte = 7                 'ITF-16
    Public Const CNBAR_TYPEITF As Byte = 8                   'ITF-上記以外
    Public Const CNBAR_TYPECODABAR As Byte = 9               'CODABAR
    Public Const CNBAR_TYPECODE39 As Byte = 10               'CODE-39
    Public Const CNBAR_TYPECODE128 As Byte = 11              'CODE-128
    Public Const CNBAR_TYPEYBCODE As Byte = 12               '郵便番号
    Public Const CNBAR_TYPEQRCODE As Byte = 13               'QRコード
    Public Const CNBAR_TYPEPDF417 As Byte = 14               'PDF417
    Public Const CNBAR_TYPEGS1 As Byte = 15                  ' GS1-128
    Public Const CNBAR_TYPEGS1FIXED As Byte = 16             ' GS1 FIXED LENGTH

    ' バーコード回転角度
    Public Const CNBAR_ROTATE0 As Byte = 0                   '  0度回転
    ''' <summary>
    ''' Rotation codes run from 0 to 3 in quarter turns, and both routines map each code to the
    ''' matching Rotate member.
    ''' </summary>
    Public Const CNBAR_ROTATE90 As Byte = 1                  ' 90度回転
    Public Const CNBAR_ROTATE180 As Byte = 2                 '180度回転
    Public Const CNBAR_ROTATE270 As Byte = 3                 '270度回転

    ' 座標ユニット
    Public Const CNBAR_UNITMM As Byte = 0                    'mm単位
    Public Const CNBAR_UNITINCH As Byte = 1                  'インチ単位
    Public Const CNBAR_UNITPOINT As Byte = 2                 '1pt 72分の1インチ単位
    Public Const CNBAR_UNITDOT As Byte = 3                   'ドット数指定

    ' チェックデジットパラメータ
    Public Const CNBAR_CHECKON As Byte = 1                   'あり
    ''' <summary>
    ''' Check digit on is 1 and off is 2, not 1 and 0, so a 0 in the row matches neither case and
    ''' leaves CheckCharMode at the control's default.
    ''' </summary>
    Public Const CNBAR_CHECKOFF As Byte = 2                  'なし

    ' コメント表示パラメータ
    Public Const CNBAR_MESSAGEON As Byte = 1                 'あり(バーコードタイプに依存します)
    ''' <summary>
    ''' Defined as CNBAR_CHECKOFF, so its value is 2, and any change to CNBAR_CHECKOFF also changes
    ''' the code that turns the human-readable text off.
    ''' </summary>
    Public Const CNBAR_MESSAGEOFF As Byte = CNBAR_CHECKOFF   'なし

    ' フラットヘッド表示パラメータ
    Public Const CNBAR_JANFLATOFF As Byte = 1                '標準
    ''' <summary>
    ''' Flat head uses the same 1 and 2 scheme, with 1 meaning the standard bar shape.
    ''' </summary>
    Public Const CNBAR_JANFLATON As Byte = 2                 'フラットヘッド

    ' コードセット指定パラメータ 
    Public Const CNBAR_CODESETNON As Byte = 9                'コードセットなし
    ''' <summary>
    ''' The "no code set" value is 9 and sits apart from the 1 to 3 range used for the actual code
    ''' sets.
    ''' </summary>
    Public Const CNBAR_CODESETA As Byte = 1                  'B→A
    Public Const CNBAR_CODESETB As Byte = 2                  'C→B
    Public Const CNBAR_CODESETC As Byte = 3                  'C

    ' ITFのベアラ(出力枠)指定パラメータ 
    Public Const CNBAR_ITFSHOWBEARERON As Byte = 1           '出力する
    Public Const CNBAR_ITFSHOWBEAREROFF As Byte = 2          '出力しない

    ' CODABAR チェックパターン指定パラメータ 
    Public Const CNBAR_CODABARCHECKPATTERNAUTO As Byte = 9   '自動 
    ''' <summary>
    ''' Auto is 9, but neither routine has a Case for it, so a row holding 9 leaves CheckPattern at
    ''' whatever the control already uses.
    ''' </summary>
    Public Const CNBAR_CODABARCHECKPATTERNM10W2 As Byte = 1  'Mod10 Wait2 
    Public Const CNBAR_CODABARCHECKPATTERNM10W3 As Byte = 2  'Mod10 Wait3 
    Public Const CNBAR_CODABARCHECKPATTERNM11 As Byte = 3    'Mod11 
    Public Const CNBAR_CODABARCHECKPATTERNM11W As Byte = 4   'Mod11w 
    Public Const CNBAR_CODABARCHECKPATTERNM16 As Byte = 5    'Mod16 
    Public Const CNBAR_CODABARCHECKPATTERN7 As Byte = 6      'JanCode 
    Public Const CNBAR_CODABARCHECKPATTERNR As Byte = 7      'Reserve 

    ' QRCode モデル指定パラメータ
    Public Const CNBAR_QRMODEL1 As Byte = 1                  '拡張モデル1
    Public Const CNBAR_QRMODEL2 As Byte = 2                  '拡張モデル2

    ' QRCode バージョン番号パラメータ　※R4 拡張
    Public Const CNBAR_QRVERSIONAUTO As Byte = 99            '自動設定
    ''' <summary>
    ''' Version codes equal the QR version number itself, from 1 to 40, and automatic selection is
    ''' the separate value 99.
    ''' </summary>
    Public Const CNBAR_QRVERSION1 As Byte = 1                'Version1
    Public Const CNBAR_QRVERSION2 As Byte = 2                'Version2
    Public Const CNBAR_QRVERSION3 As Byte = 3                'Version3
    Public Const CNBAR_QRVERSION4 As Byte = 4                'Version4
    Public Const CNBAR_QRVERSION5 As Byte = 5                'Version5
    Public Const CNBAR_QRVERSION6 As Byte = 6                'Version6
    Public Const CNBAR_QRVERSION7 As Byte = 7                'Version7
    Public Const CNBAR_QRVERSION8 As Byte = 8                'Version8
    Public Const CNBAR_QRVERSION9 As Byte = 9                'Version9
    Public Const CNBAR_QRVERSION10 As Byte = 10              'Version10
    Public Const CNBAR_QRVERSION11 As Byte = 11              'Version11
    Public Const CNBAR_QRVERSION12 As Byte = 12              'Version12
    Public Const CNBAR_QRVERSION13 As Byte = 13              'Version13
    Public Const CNBAR_QRVERSION14 As Byte = 14              'Version14
    Public Const CNBAR_QRVERSION15 As Byte = 15              'Version15
    Public Const CNBAR_QRVERSION16 As Byte = 16              'Version16
    Public Const CNBAR_QRVERSION17 As Byte = 17              'Version17
    Public Const CNBAR_QRVERSION18 As Byte = 18              'Version18
    Public Const CNBAR_QRVERSION19 As Byte = 19              'Version19
    Public Const CNBAR_QRVERSION20 As Byte = 20              'Version20
    Public Const CNBAR_QRVERSION21 As Byte = 21              'Version21　※R10 拡張
    Public Const CNBAR_QRVERSION22 As Byte = 22              'Version22
    Public Const CNBAR_QRVERSION23 As Byte = 23              'Version23
    Public Const CNBAR_QRVERSION24 As Byte = 24              'Version24
    Public Const CNBAR_QRVERSION25 As Byte = 25              'Version25
    Public Const CNBAR_QRVERSION26 As Byte = 26              'Version26
    Public Const CNBAR_QRVERSION27 As Byte = 27              'Version27
    Public Const CNBAR_QRVERSION28 As Byte = 28              'Version28
    Public Const CNBAR_QRVERSION29 As Byte = 29              'Version29
    Public Const CNBAR_QRVERSION30 As Byte = 30              'Version30
    Public Const CNBAR_QRVERSION31 As Byte = 31              'Version31
    Public Const CNBAR_QRVERSION32 As Byte = 32              'Version32
    Public Const CNBAR_QRVERSION33 As Byte = 33              'Version33
    Public Const CNBAR_QRVERSION34 As Byte = 34              'Version34
    Public Const CNBAR_QRVERSION35 As Byte = 35              'Version35
    Public Const CNBAR_QRVERSION36 As Byte = 36              'Version36
    Public Const CNBAR_QRVERSION37 As Byte = 37              'Version37
    Public Const CNBAR_QRVERSION38 As Byte = 38              'Version38
    Public Const CNBAR_QRVERSION39 As Byte = 39              'Version39
    Public Const CNBAR_QRVERSION40 As Byte = 40              'Version40　※R10 拡張

    ' QRCode 誤り訂正パラメータ
    Public Const CNBAR_QRLEVELL As Byte = 1                  '７％復元可能
    Public Const CNBAR_QRLEVELM As Byte = 2                  '15％復元可能
    Public Const CNBAR_QRLEVELQ As Byte = 3                  '25％復元可能
    Public Const CNBAR_QRLEVELH As Byte = 4                  '30％復元可能

    ' QRCode マスク値パラメータ
    Public Const CNBAR_QRMASKAUTO As Byte = 9                '自動
    ''' <summary>
    ''' Each mask code is its three-bit pattern plus one, for example pattern 101 (5) is stored as
    ''' 6. Auto is 9.
    ''' </summary>
    Public Const CNBAR_QRMASK000 As Byte = 1                 '000
    Public Const CNBAR_QRMASK001 As Byte = 2                 '001
    Public Const CNBAR_QRMASK010 As Byte = 3                 '010
    Public Const CNBAR_QRMASK011 As Byte = 4                 '011
    Public Const CNBAR_QRMASK100 As Byte = 5                 '100
    Public Const CNBAR_QRMASK101 As Byte = 6                 '101
    Public Const CNBAR_QRMASK110 As Byte = 7                 '110
    Public Const CNBAR_QRMASK111 As Byte = 8                 '111

    ' QRCode 構造的連接
    Public Const CNBAR_QRCONNECTNON As Byte = 0              '構造的連結なし
    Public Const CNBAR_QRCONNECTAUTO As Byte = 1             '自動
    Public Const CNBAR_QRCONNECTMANUAL As Byte = 2           '手動　　　　　　※R10 拡張

    ' PDF417 モジュール幅倍率パラメータ
    Public Const CNBAR_PDFDEFAULT As Byte = 0                'PDF417本来の大きさ
    Public Const CNBAR_PDFEASY As Byte = 1                   'モジュール幅比率を2/3倍→1/2倍に縮小
#End Region

#Region "変数定義"
#End Region

#Region "宣言"

    ''' <summary>
    ''' バーコードレイアウト印刷
    ''' </summary>
    Public Sub PS_PRINTBARCODE(ByRef Grpwrk As Graphics, _
                               ByVal LayoutRow As DataRow, _
                               ByVal SText As String, _
                               ByVal SngLEFT As Single, ByVal SngTOP As Single, _
                               ByVal SngWIDTH As Single, ByVal SngHEIGHT As Single, _
                               ByVal DDpix As Double, ByVal DDpiy As Double, _
                               Optional ByVal GrpDot As Graphics = Nothing, _
                               Optional ByVal BolDotChk As Boolean = False, _
                               Optional ByVal SHARDLEFT As Single = 0, _
                               Optional ByVal SHARDTOP As Single = 0, _
                               Optional ByVal BLIST As Boolean = True, _
                               Optional ByVal BPRINT As Boolean = True)

        ' Holds millimetres per device dot, not the 72 dpi ratio the trailing text mentions. Bar
        ' height and width from the row are divided by these to get dots.
        Dim DContH As Double = 0                ' 実機のDPIとPDFのDPI(72dpi)の比率：横
        Dim DContT As Double = 0                ' 実機のDPIとPDFのDPI(72dpi)の比率：縦
        ' A new control is built on every call and disposed both on the postal-check early exit
        ' and at the end, so settings never carry over from one item to the next.
        Dim barit As New BarCodeControl
        Dim EbarType As Byte = 0                ' ｲﾒｰｼﾞ ﾊﾞｰｺｰﾄﾞ タイプ
        Dim iWork As Integer = 0
        Dim sngPutLeft As Single
        Dim sngPutTop As Single

        With barit
            ' The unit is fixed to inches, whatever the layout row holds. The DPI values below tie
            ' that unit to the output device.
            ._Unit = Unit.Inch
            .DpiX = DDpix
            ' A zero vertical DPI means the caller has only one resolution, so the horizontal
            ' value is used for both axes.
            If DDpiy = 0 Then
                .DpiY = DDpix
            Else
                .DpiY = DDpiy
            End If

            ' Example: at 300 dpi, (1 / 300) * 25.4 = 0.08467 mm per dot. The F suffix makes 25.4
            ' a Single before it is multiplied with the Double.
            DContH = ((1 / barit.DpiX) * 25.4F)
            DContT = ((1 / barit.DpiY) * 25.4F)
            ' Sets the control's Quiet property to 1 for every barcode type.
            .Quiet = 1

            ' ﾊﾞｰｺｰﾄﾞｻｲｽﾞ
            EbarType = CByte(LayoutRow(PD_IMAGEDATA_BARTYPE))

            ' Codes other than the CNBAR_TYPE constants (1–16) leave _Type unchanged.
            Select Case EbarType
                Case CNBAR_TYPEJAN8
                    ._Type = BarCodeType.JAN8
                Case CNBAR_TYPEJAN13
                    ._Type = BarCodeType.JAN13
                Case CNBAR_TYPEUPCA
                    ._Type = BarCodeType.UPCA
                Case CNBAR_TYPEUPCE
                    ._Type = BarCodeType.UPCE
                Case CNBAR_TYPEITF6
                    ._Type = BarCodeType.ITF6
                Case CNBAR_TYPEITF14
                    ._Type = BarCodeType.ITF14
                Case CNBAR_TYPEITF16
                    ._Type = BarCodeType.ITF16
                Case CNBAR_TYPEITF
                    ._Type = BarCodeType.ITF
                Case CNBAR_TYPECODABAR
                    ._Type = BarCodeType.CODABAR
                Case CNBAR_TYPECODE39
                    ._Type = BarCodeType.CODE39
                Case CNBAR_TYPECODE128
                    ._Type = BarCodeType.CODE128
                Case CNBAR_TYPEYBCODE
                    ._Type = BarCodeType.YUBIN
                Case CNBAR_TYPEQRCODE
                    ._Type = BarCodeType.QRCODE
                Case CNBAR_TYPEPDF417
                    ._Type = BarCodeType.PDF417
                Case CNBAR_TYPEGS1
                    ._Type = BarCodeType.GS1_128
                Case CNBAR_TYPEGS1FIXED
                    ._Type = BarCodeType.GS1_128FIXED
            End Select

            ' For the VolPict type the encoded value comes from the row's own text column, and the
            ' SText argument is not used.
            If EbarType = VP.BARTYPE.VolPict Then
                .Value = LayoutRow(PD_IMAGEDATA_TEXT).ToString
            Else
                Select Case EbarType
                    Case CNBAR_TYPEJAN8
                        ' JAN-8 text is padded or cut to exactly 8 characters and then trimmed.
                        ' "4901234" stays "4901234", while "490123456789" becomes "49012345".
                        .Value = SText.PadRight(8).Substring(0, 8).Trim
                    Case CNBAR_TYPEJAN13
                        ' JAN-13 follows the same rule with 13 characters, so any text beyond the
                        ' 13th character is dropped silently.
                        .Value = SText.PadRight(13).Substring(0, 13).Trim
                    Case CNBAR_TYPEYBCODE
                        ' Postal text is limited to 20 characters before PF_POSTALBARCHECK
                        ' validates it.
                        .Value = SText.PadRight(20).Substring(0, 20).Trim
                        ' If the postal value fails the check, nothing is drawn and no message is
                        ' shown. The control is disposed here because the normal dispose at the
                        ' end is skipped by the exit.
                        If Not PF_POSTALBARCHECK(.Value.ToString) Then
                            barit.Dispose()
                            Exit Sub
                        End If
                    Case Else
                        .Value = SText
                End Select
            End If

            ' ﾊﾞｰｺｰﾄﾞ 回転角度
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARROTATET))
                ' Every setting below reads its column through CByte, so a null or non-numeric
                ' cell raises an exception that nothing in this routine catches. A number with no
                ' matching Case leaves the control's current value. Code 0 maps to Rotate0, no
                ' rotation.
                Case CNBAR_ROTATE0                  '0：自動回転
                    .Rotate = Rotate.Rotate0
                Case CNBAR_ROTATE90                 '1：90°回転
                    .Rotate = Rotate.Rotate90
                Case CNBAR_ROTATE180                '2：180°回転
                    .Rotate = Rotate.Rotate180
                Case CNBAR_ROTATE270                '3：270°回転
                    .Rotate = Rotate.Rotate270
            End Select

            ' ﾊﾞｰｺｰﾄﾞ チェックデジットパラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARCHECKSET))
                ' Only 1 and 2 are recognised here, so any other stored number leaves the check
                ' digit mode unchanged.
                Case CNBAR_CHECKON                  '1：あり
                    .CheckCharMode = True
                Case CNBAR_CHECKOFF                 '２：なし
                    .CheckCharMode = False
            End Select

            ' ﾊﾞｰｺｰﾄﾞ コメント表示パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARMESSAGESET))
                Case CNBAR_MESSAGEON                '1：あり
                    .ShowMessage = True
                Case CNBAR_MESSAGEOFF               '2：なし
                    .ShowMessage = False
            End Select

            ' ﾊﾞｰｺｰﾄﾞ フラットヘッド表示パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARFLATHEIGHT))
                Case CNBAR_JANFLATOFF               '1：標準
                    .FlatHeight = False
                Case CNBAR_JANFLATON                '2：フラットヘッド
                    .FlatHeight = True
            End Select

            ' ﾊﾞｰｺｰﾄﾞ コードセット指定パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARCODE128START))
                ' Code 9 maps to Codeset.NON, and 1 to 3 select A, B and C.
                Case CNBAR_CODESETNON               '9：コードセットなし
                    .Codeset = Codeset.NON
                Case CNBAR_CODESETA                 '1：B→A
                    .Codeset = Codeset.A
                Case CNBAR_CODESETB                 '2：C→B
                    .Codeset = Codeset.B
                Case CNBAR_CODESETC                 '3：C
                    .Codeset = Codeset.C
            End Select

            ' ﾊﾞｰｺｰﾄﾞ ITFのベアラ(出力枠)指定パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARITFSHOWBEARER))
                Case CNBAR_ITFSHOWBEARERON          '1：出力する
                    .ShowBearer = True
                Case CNBAR_ITFSHOWBEAREROFF         '2：出力しない
                    .ShowBearer = False
            End Select

            ' ﾊﾞｰｺｰﾄﾞ CODABAR コードセット指定パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARNW7CHECKSUM))
                ' Case order does not matter because each code appears once. Code 9 (auto) has no
                ' case here.
                Case CNBAR_CODABARCHECKPATTERNM16   '5：Mod16
                    .CheckPattern = CheckPattern.M16
                Case CNBAR_CODABARCHECKPATTERNM10W2 '1：Mod10 Wait2
                    .CheckPattern = CheckPattern.M10W2
                Case CNBAR_CODABARCHECKPATTERNM10W3 '2：Mod10 Wait3
                    .CheckPattern = CheckPattern.M10W3
                Case CNBAR_CODABARCHECKPATTERNM11   '3：Mod11
                    .CheckPattern = CheckPattern.M11
                Case CNBAR_CODABARCHECKPATTERNM11W  '4：Mod11w
                    .CheckPattern = CheckPattern.M11W
                Case CNBAR_CODABARCHECKPATTERN7     '6：JanCode
                    .CheckPattern = CheckPattern.AMZ7
                Case CNBAR_CODABARCHECKPATTERNR     '7：Reserve
                    .CheckPattern = CheckPattern.AMZA
            End Select

            ' ﾊﾞｰｺｰﾄﾞ QRCode モデル指定パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARQRMODEL))
                Case CNBAR_QRMODEL1      ' 1：拡張モデル1
                    .QRModel = QRModel.Model1
                Case CNBAR_QRMODEL2      ' 2：拡張モデル2 
                    .QRModel = QRModel.Model2
            End Select

            ' ﾊﾞｰｺｰﾄﾞ QRCode 誤り訂正パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARQRLEVEL))
                Case CNBAR_QRLEVELL       ' 1:７％復元可能
                    .QRLevel = QRLevel.L
                Case CNBAR_QRLEVELM       ' 2：15％復元可能
                    .QRLevel = QRLevel.M
                Case CNBAR_QRLEVELQ       ' 3：25％復元可能
                    .QRLevel = QRLevel.Q
                Case CNBAR_QRLEVELH       ' 4：30％復元可能
                    .QRLevel = QRLevel.H
            End Select

            ' ﾊﾞｰｺｰﾄﾞ QRCode ﾊﾞｰｺｰﾄﾞ バージョン番号パラメータ　※R4 拡張
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARQRVERSION))
                ' 99 selects automatic version sizing, and 1 to 40 select a fixed version. Any
                ' other number leaves the version unchanged.
                Case CNBAR_QRVERSIONAUTO   ' 99：自動設定
                    .QRVersion = QRVersion.Auto
                Case CNBAR_QRVERSION1      ' 1：Version1 
                    .QRVersion = QRVersion.Ver1
                Case CNBAR_QRVERSION2      ' 2：Version2  
                    .QRVersion = QRVersion.Ver2
                Case CNBAR_QRVERSION3      ' 3：Version3  
                    .QRVersion = QRVersion.Ver3
                Case CNBAR_QRVERSION4      ' 4：Version4  
                    .QRVersion = QRVersion.Ver4
                Case CNBAR_QRVERSION5      ' 5：Version5  
                    .QRVersion = QRVersion.Ver5
                Case CNBAR_QRVERSION6      ' 6：Version6  
                    .QRVersion = QRVersion.Ver6
                Case CNBAR_QRVERSION7      ' 7：Version7  
                    .QRVersion = QRVersion.Ver7
                Case CNBAR_QRVERSION8      ' 8：Version8  
                    .QRVersion = QRVersion.Ver8
                Case CNBAR_QRVERSION9      ' 9：Version9  
                    .QRVersion = QRVersion.Ver9
                Case CNBAR_QRVERSION10   ' 10：Version10  
                    .QRVersion = QRVersion.Ver10
                Case CNBAR_QRVERSION11   ' 11：Version11  
                    .QRVersion = QRVersion.Ver11
                Case CNBAR_QRVERSION12   ' 12：Version12  
                    .QRVersion = QRVersion.Ver12
                Case CNBAR_QRVERSION13   ' 13：Version13  
                    .QRVersion = QRVersion.Ver13
                Case CNBAR_QRVERSION14   ' 14：Version14  
                    .QRVersion = QRVersion.Ver14
                Case CNBAR_QRVERSION15   ' 15：Version15  
                    .QRVersion = QRVersion.Ver15
                Case CNBAR_QRVERSION16   ' 16：Version16  
                    .QRVersion = QRVersion.Ver16
                Case CNBAR_QRVERSION17   ' 17：Version17  
                    .QRVersion = QRVersion.Ver17
                Case CNBAR_QRVERSION18   ' 18：Version18  
                    .QRVersion = QRVersion.Ver18
                Case CNBAR_QRVERSION19   ' 19：Version19  
                    .QRVersion = QRVersion.Ver19
                Case CNBAR_QRVERSION20   ' 20：Version20  
                    .QRVersion = QRVersion.Ver20
                Case CNBAR_QRVERSION21   ' 21：Version21  
                    .QRVersion = QRVersion.Ver21
                Case CNBAR_QRVERSION22   ' 22：Version22  
                    .QRVersion = QRVersion.Ver22
                Case CNBAR_QRVERSION23   ' 23：Version23  
                    .QRVersion = QRVersion.Ver23
                Case CNBAR_QRVERSION24   ' 24：Version24  
                    .QRVersion = QRVersion.Ver24
                Case CNBAR_QRVERSION25   ' 25：Version25  
                    .QRVersion = QRVersion.Ver25
                Case CNBAR_QRVERSION26   ' 26：Version26  
                    .QRVersion = QRVersion.Ver26
                Case CNBAR_QRVERSION27   ' 27：Version27  
                    .QRVersion = QRVersion.Ver27
                Case CNBAR_QRVERSION28   ' 28：Version28  
                    .QRVersion = QRVersion.Ver28
                Case CNBAR_QRVERSION29   ' 29：Version29  
                    .QRVersion = QRVersion.Ver29
                Case CNBAR_QRVERSION30   ' 30：Version30  
                    .QRVersion = QRVersion.Ver30
                Case CNBAR_QRVERSION31   ' 31：Version31
                    .QRVersion = QRVersion.Ver31
                Case CNBAR_QRVERSION32   ' 32：Version32
                    .QRVersion = QRVersion.Ver32
                Case CNBAR_QRVERSION33   ' 33：Version33
                    .QRVersion = QRVersion.Ver33
                Case CNBAR_QRVERSION34   ' 34：Version34
                    .QRVersion = QRVersion.Ver34
                Case CNBAR_QRVERSION35   ' 35：Version35
                    .QRVersion = QRVersion.Ver35
                Case CNBAR_QRVERSION36   ' 36：Version36
                    .QRVersion = QRVersion.Ver36
                Case CNBAR_QRVERSION37   ' 37：Version37
                    .QRVersion = QRVersion.Ver37
                Case CNBAR_QRVERSION38   ' 38：Version38
                    .QRVersion = QRVersion.Ver38
                Case CNBAR_QRVERSION39   ' 39：Version39
                    .QRVersion = QRVersion.Ver39
                Case CNBAR_QRVERSION40   ' 40：Version40
                    .QRVersion = QRVersion.Ver40
            End Select

            ' ﾊﾞｰｺｰﾄﾞ QRCode マスク値パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARQRMASK))
                ' 9 selects automatic masking, and 1 to 8 select a fixed pattern.
                Case CNBAR_QRMASKAUTO       '9:自動
                    .QRMask = QRMask.Auto
                Case CNBAR_QRMASK000       '1:000
                    .QRMask = QRMask.MASK000
                Case CNBAR_QRMASK001       '2:001
                    .QRMask = QRMask.MASK001
                Case CNBAR_QRMASK010       '3:010
                    .QRMask = QRMask.MASK010
                Case CNBAR_QRMASK011       '4:011
                    .QRMask = QRMask.MASK011
                Case CNBAR_QRMASK100       '5:100
                    .QRMask = QRMask.MASK100
                Case CNBAR_QRMASK101       '6:101
                    .QRMask = QRMask.MASK101
                Case CNBAR_QRMASK110       '7:110
                    .QRMask = QRMask.MASK110
                Case CNBAR_QRMASK111       '8:111
                    .QRMask = QRMask.MASK111
            End Select


            ' DElement holds the narrow bar width after the row's value is scaled by 0.01.
            Dim DElement As Double = 0
            Dim SngWork As Single = 0
            Dim sStartStop As String

            ' フォント設定
            If Not "ＭＳ ゴシック" = LayoutRow("ImgFontName").ToString Then
                ' Any font other than the one named in the test is built from the row's own name
                ' and size. The size cell must convert to Single.
                .Font = New Font(LayoutRow("ImgFontName").ToString, CSng(LayoutRow("ImgFontSize")))
            Else
                ' For the named font the row's size is ignored and a fixed size of 5.510551 is
                ' used instead.
                .Font = New Font("ＭＳ ゴシック", 5.510551F)
            End If

            ' ﾊﾞｰｺｰﾄﾞ 高さ at .CharSize
            SngWork = CSng(LayoutRow(PD_IMAGEDATA_BARCHARHEIGHT))
            If SngWork <> 0 Then
                ' 0.0138888... is 1/72, so the row's value in points is turned into device dots.
                ' Example: 8 * 300 / 72 = 33.33 at 300 dpi. Zero keeps the control's default.
                .CharSize = (SngWork * (0.01388888888888888889 * .DpiX))
            End If

            ' ﾊﾞｰｺｰﾄﾞ 細線幅 at .Element
            Try
                ' The cell is read as Single first. If that conversion fails, the Catch retries it
                ' as Integer, and any failure there escapes this routine. Example: a stored 25
                ' gives 0.25.
                DElement = CSng(LayoutRow(PD_IMAGEDATA_BARELEMENTWIDTH)) * 0.01
            Catch ex As Exception
                DElement = CInt(LayoutRow(PD_IMAGEDATA_BARELEMENTWIDTH)) * 0.01
            End Try
            If DElement <> 0 Then
                .Element = DElement
            Else
                ' A zero width would give the control no usable narrow element, so 1 is used as
                ' the fallback.
                .Element = 1    ' ないとおかしいので
            End If

            ' ﾊﾞｰｺｰﾄﾞ バーコード傾斜比率(黒幅比) at .BlackRatio
            iWork = CInt(LayoutRow(PD_IMAGEDATA_BARBLACKRATIO))
            If iWork <> 0 Then
                ' Zero in the row means "not set" and keeps the control's default ratio.
                .BlackRatio = iWork
            End If

            ' ﾊﾞｰｺｰﾄﾞ 白幅縮小率 at .BarRatio
            SngWork = CSng(LayoutRow(PD_IMAGEDATA_BARBARRATIO))
            If SngWork <> 0 Then
                ' As above, zero keeps the control's default.
                .BarRatio = SngWork
            End If

            ' ﾊﾞｰｺｰﾄﾞ Start/Stop コード文字　at .StartChar/.StopChar
            sStartStop = CStr(LayoutRow(PD_IMAGEDATA_BARSTARTSTOP))
            If sStartStop <> "" Then
                ' The first character of the cell becomes the start character and the second
                ' becomes the stop character. An empty cell keeps the control's defaults.
                .StartChar = CChar(sStartStop.Substring(0, 1))
                .StopChar = CChar(sStartStop.Substring(1, 1))
            End If

            ' ﾊﾞｰｺｰﾄﾞ 郵便番号ポイント数
            iWork = CInt(LayoutRow("ImgBarYubinPoint"))
            If iWork <> 0 Then
                ' Applied only when non-zero. This cell is read by column name rather than through
                ' a PD_ constant.
                .Point = iWork
            End If

            ' フォントのレンダリングヒント(ClearTypeGridFit)
            .TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

            ' ﾊﾞｰｺｰﾄﾞ バーコードの高さ at .BarHeight
            SngWork = CSng(LayoutRow(PD_IMAGEDATA_BARHEIGHT))
            ' Dividing millimetres by millimetres per dot gives dots. Example: 10 / 0.08467 =
            ' 118.1 dots at 300 dpi.
            If SngWork <> 0 Then
                .BarHeight = SngWork / DContT
            End If

            ' ﾊﾞｰｺｰﾄﾞ バーコード幅 at .BarWidth
            SngWork = CSng(LayoutRow(PD_IMAGEDATA_BARWIDTH))
            If SngWork <> 0 Then
                ' The width is converted the same way, with the horizontal factor.
                .BarWidth = SngWork / DContH
            End If

            ' For QR codes the longer side is cut down to the shorter one so the symbol stays
            ' square. Example: height 118 and width 200 both end up at 118.
            If ._Type = BarCodeType.QRCODE Then
                ' QRCodeは、縦横幅は同じでないとうまくないので判定入れる R7以降の判定は不要！
                If .BarHeight > .BarWidth Then
                    .BarHeight = .BarWidth
                ElseIf .BarWidth > .BarHeight Then
                    .BarWidth = .BarHeight
                End If
            End If
        End With

        ' By default the barcode goes where the caller asks. The block below can replace that
        ' position with the row's stored coordinates.
        sngPutLeft = SngLEFT
        sngPutTop = SngTOP

        ' バーコードは複品の場合、2枚目以降ORGは隠し項目で処理する。
        If BLIST = False Then
            ' Applies only when BLIST is False and the row's section is "1". Positions then come
            ' from ImgLeft and ImgTop instead of the arguments.
            If LayoutRow("ImgSect").ToString = "1" Then
                If BPRINT = False Then
                    ' When not printing, the stored coordinates are used as they are.
                    sngPutLeft = CSng(LayoutRow("ImgLeft"))
                    sngPutTop = CSng(LayoutRow("ImgTop"))
                Else
                    ' When printing, the offsets are subtracted. Example: ImgLeft 50 with
                    ' SHARDLEFT 5 draws at 45.
                    sngPutLeft = CSng(LayoutRow("ImgLeft")) - SHARDLEFT
                    sngPutTop = CSng(LayoutRow("ImgTop")) - SHARDTOP
                End If
            End If
        End If

        Try
            Dim bmp As Image

            ' The control renders a metafile, so the image can be scaled to the target rectangle.
            bmp = barit.GetBarCodeImage(System.Drawing.Imaging.ImageFormat.Emf)
            ' The image is stretched into SngWIDTH by SngHEIGHT at the chosen position, so this
            ' rectangle, not the control's size, sets the final printed size.
            Grpwrk.DrawImage(bmp, sngPutLeft, sngPutTop, SngWIDTH, SngHEIGHT)
            bmp.Dispose()
        Catch ex As Exception
            ' Every exception during rendering or drawing is reported as a memory shortage. The
            ' message adds Err.Description and the job number read from PD_DATAROW_PRINT, and the
            ' routine then continues to the dispose below.
            MsgBox("印刷データ生成時にメモリ不足によるエラーが発生しました。" & vbCrLf & _
                   "印刷出力をキャンセル後、システムを再起動して再度実行ください。" & vbCrLf & vbCrLf & _
                   "エラー内容:PS_PRINTBARCODE:" & Err.Description & vbCrLf & _
                   "エラー発生作業連番:" & PD_DATAROW_PRINT("W_No").ToString)
        End Try

        ' Runs whether drawing succeeded or failed, because the Catch above does not leave the
        ' routine.
        barit.Dispose()

    End Sub

    ''' <summary>
    ''' ドット確認実行
    ''' </summary>
    Public Sub PS_DOTCKBARCODE(ByRef Grpwrk As Graphics, _
                               ByVal LayoutRow As DataRow, _
                               ByVal SText As String, _
                               ByVal SngLEFT As Single, ByVal SngTOP As Single, _
                               ByVal SngWIDTH As Single, ByVal SngHEIGHT As Single, _
                               ByVal DDpix As Double, ByVal DDpiy As Double, _
                               Optional ByVal GrpDot As Graphics = Nothing, _
                               Optional ByVal BolDotChk As Boolean = False, _
                               Optional ByVal SHARDLEFT As Single = 0, _
                               Optional ByVal SHARDTOP As Single = 0, _
                               Optional ByVal BLIST As Boolean = True, _
                               Optional ByVal BPRINT As Boolean = True)

        ' As in the print routine, a new control is made per call and disposed on the early exit
        ' and at the end.
        Dim barit As New BarCodeControl
        Dim EbarType As Byte = 0                ' ｲﾒｰｼﾞ ﾊﾞｰｺｰﾄﾞ タイプ
        Dim iWork As Integer = 0
        Dim sngPutLeft As Single
        Dim sngPutTop As Single

        With barit
            ._Unit = Unit.Inch
            .DpiX = DDpix
            ' A zero vertical DPI again falls back to the horizontal value.
            If DDpiy = 0 Then
                .DpiY = DDpix
            Else
                .DpiY = DDpiy
            End If
            .Quiet = 1

            ' ﾊﾞｰｺｰﾄﾞｻｲｽﾞ
            EbarType = CByte(LayoutRow(PD_IMAGEDATA_BARTYPE))

            ' Codes outside 1 to 16 match no case and leave _Type at the control's default.
            Select Case EbarType
                Case CNBAR_TYPEJAN8
                    ._Type = BarCodeType.JAN8
                Case CNBAR_TYPEJAN13
                    ._Type = BarCodeType.JAN13
                Case CNBAR_TYPEUPCA
                    ._Type = BarCodeType.UPCA
                Case CNBAR_TYPEUPCE
                    ._Type = BarCodeType.UPCE
                Case CNBAR_TYPEITF6
                    ._Type = BarCodeType.ITF6
                Case CNBAR_TYPEITF14
                    ._Type = BarCodeType.ITF14
                Case CNBAR_TYPEITF16
                    ._Type = BarCodeType.ITF16
                Case CNBAR_TYPEITF
                    ._Type = BarCodeType.ITF
                Case CNBAR_TYPECODABAR
                    ._Type = BarCodeType.CODABAR
                Case CNBAR_TYPECODE39
                    ._Type = BarCodeType.CODE39
                Case CNBAR_TYPECODE128
                    ._Type = BarCodeType.CODE128
                Case CNBAR_TYPEYBCODE
                    ._Type = BarCodeType.YUBIN
                Case CNBAR_TYPEQRCODE
                    ._Type = BarCodeType.QRCODE
                Case CNBAR_TYPEPDF417
                    ._Type = BarCodeType.PDF417
                Case CNBAR_TYPEGS1
                    ._Type = BarCodeType.GS1_128
                Case CNBAR_TYPEGS1FIXED
                    ._Type = BarCodeType.GS1_128FIXED
            End Select

            ' The VolPict type takes its text from the row rather than from SText.
            If EbarType = VP.BARTYPE.VolPict Then
                .Value = LayoutRow(PD_IMAGEDATA_TEXT).ToString
            Else
                Select Case EbarType
                    Case CNBAR_TYPEJAN8
                        ' Same trimming as in the print routine. Example: "490123456789" becomes
                        ' "49012345".
                        .Value = SText.PadRight(8).Substring(0, 8).Trim
                    Case CNBAR_TYPEJAN13
                        .Value = SText.PadRight(13).Substring(0, 13).Trim
                    Case CNBAR_TYPEYBCODE
                        ' Postal text is limited to 20 characters and validated by
                        ' PF_POSTALBARCHECK before anything is drawn.
                        .Value = SText.PadRight(20).Substring(0, 20).Trim
                        ' On failure the control is disposed and the routine returns silently,
                        ' drawing nothing and touching neither the clipboard nor the check
                        ' surface.
                        If Not PF_POSTALBARCHECK(.Value.ToString) Then
                            barit.Dispose()
                            Exit Sub
                        End If
                    Case Else
                        .Value = SText
                End Select
            End If

            ' ﾊﾞｰｺｰﾄﾞ 回転角度
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARROTATET))
                ' As in the print routine, each setting converts its column with CByte, and an
                ' unmatched code keeps the control's current value.
                Case CNBAR_ROTATE0              '0：自動回転
                    .Rotate = Rotate.Rotate0
                Case CNBAR_ROTATE90             '1：90°回転
                    .Rotate = Rotate.Rotate90
                Case CNBAR_ROTATE180            '2：180°回転
                    .Rotate = Rotate.Rotate180
                Case CNBAR_ROTATE270            '3：270°回転
                    .Rotate = Rotate.Rotate270
            End Select

            ' ﾊﾞｰｺｰﾄﾞ チェックデジットパラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARCHECKSET))
                Case CNBAR_CHECKON      '1：あり
                    .CheckCharMode = True
                Case CNBAR_CHECKOFF     '２：なし
                    .CheckCharMode = False
            End Select

            ' ﾊﾞｰｺｰﾄﾞ コメント表示パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARMESSAGESET))
                Case CNBAR_MESSAGEON    '1：あり
                    .ShowMessage = True
                Case CNBAR_MESSAGEOFF     '2：なし
                    .ShowMessage = False
            End Select

            ' ﾊﾞｰｺｰﾄﾞ フラットヘッド表示パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARFLATHEIGHT))
                Case CNBAR_JANFLATOFF        '1：標準
                    .FlatHeight = False
                Case CNBAR_JANFLATON         '2：フラットヘッド
                    .FlatHeight = True
            End Select

            ' ﾊﾞｰｺｰﾄﾞ コードセット指定パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARCODE128START))
                ' Code 9 maps to Codeset.NON, and 1 to 3 select A, B and C.
                Case CNBAR_CODESETNON       '9：コードセットなし
                    .Codeset = Codeset.NON
                Case CNBAR_CODESETA        '1：B→A
                    .Codeset = Codeset.A
                Case CNBAR_CODESETB        '2：C→B
                    .Codeset = Codeset.B
                Case CNBAR_CODESETC        '3：C
                    .Codeset = Codeset.C
            End Select

            ' ﾊﾞｰｺｰﾄﾞ ITFのベアラ(出力枠)指定パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARITFSHOWBEARER))
                Case CNBAR_ITFSHOWBEARERON    '1：出力する
                    .ShowBearer = True
                Case CNBAR_ITFSHOWBEAREROFF  '2：出力しない
                    .ShowBearer = False
            End Select

            ' ﾊﾞｰｺｰﾄﾞ CODABAR コードセット指定パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARNW7CHECKSUM))
                ' No case handles 9 (auto), so that code keeps the control's default pattern.
                Case CNBAR_CODABARCHECKPATTERNM16  '5：Mod16
                    .CheckPattern = CheckPattern.M16
                Case CNBAR_CODABARCHECKPATTERNM10W2  '1：Mod10 Wait2
                    .CheckPattern = CheckPattern.M10W2
                Case CNBAR_CODABARCHECKPATTERNM10W3  '2：Mod10 Wait3
                    .CheckPattern = CheckPattern.M10W3
                Case CNBAR_CODABARCHECKPATTERNM11  '3：Mod11
                    .CheckPattern = CheckPattern.M11
                Case CNBAR_CODABARCHECKPATTERNM11W '4：Mod11w
                    .CheckPattern = CheckPattern.M11W
                Case CNBAR_CODABARCHECKPATTERN7  '6：JanCode
                    .CheckPattern = CheckPattern.AMZ7
                Case CNBAR_CODABARCHECKPATTERNR    '7：Reserve
                    .CheckPattern = CheckPattern.AMZA
            End Select

            ' ﾊﾞｰｺｰﾄﾞ QRCode モデル指定パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARQRMODEL))
                Case CNBAR_QRMODEL1      ' 1：拡張モデル1
                    .QRModel = QRModel.Model1
                Case CNBAR_QRMODEL2      ' 2：拡張モデル2 
                    .QRModel = QRModel.Model2
            End Select

            ' ﾊﾞｰｺｰﾄﾞ QRCode 誤り訂正パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARQRLEVEL))
                Case CNBAR_QRLEVELL     ' 1:７％復元可能
                    .QRLevel = QRLevel.L
                Case CNBAR_QRLEVELM     ' 2：15％復元可能
                    .QRLevel = QRLevel.M
                Case CNBAR_QRLEVELQ    ' 3：25％復元可能
                    .QRLevel = QRLevel.Q
                Case CNBAR_QRLEVELH   ' 4：30％復元可能
                    .QRLevel = QRLevel.H
            End Select

            ' ﾊﾞｰｺｰﾄﾞ QRCode ﾊﾞｰｺｰﾄﾞ バージョン番号パラメータ　※R4 拡張
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARQRVERSION))
                ' 99 selects automatic version sizing, and 1 to 40 select a fixed version.
                Case CNBAR_QRVERSIONAUTO   ' 99：自動設定
                    .QRVersion = QRVersion.Auto
                Case CNBAR_QRVERSION1      ' 1：Version1 
                    .QRVersion = QRVersion.Ver1
                Case CNBAR_QRVERSION2      ' 2：Version2  
                    .QRVersion = QRVersion.Ver2
                Case CNBAR_QRVERSION3      ' 3：Version3  
                    .QRVersion = QRVersion.Ver3
                Case CNBAR_QRVERSION4      ' 4：Version4  
                    .QRVersion = QRVersion.Ver4
                Case CNBAR_QRVERSION5      ' 5：Version5  
                    .QRVersion = QRVersion.Ver5
                Case CNBAR_QRVERSION6      ' 6：Version6  
                    .QRVersion = QRVersion.Ver6
                Case CNBAR_QRVERSION7      ' 7：Version7  
                    .QRVersion = QRVersion.Ver7
                Case CNBAR_QRVERSION8      ' 8：Version8  
                    .QRVersion = QRVersion.Ver8
                Case CNBAR_QRVERSION9      ' 9：Version9  
                    .QRVersion = QRVersion.Ver9
                Case CNBAR_QRVERSION10   ' 10：Version10  
                    .QRVersion = QRVersion.Ver10
                Case CNBAR_QRVERSION11   ' 11：Version11  
                    .QRVersion = QRVersion.Ver11
                Case CNBAR_QRVERSION12   ' 12：Version12  
                    .QRVersion = QRVersion.Ver12
                Case CNBAR_QRVERSION13   ' 13：Version13  
                    .QRVersion = QRVersion.Ver13
                Case CNBAR_QRVERSION14   ' 14：Version14  
                    .QRVersion = QRVersion.Ver14
                Case CNBAR_QRVERSION15   ' 15：Version15  
                    .QRVersion = QRVersion.Ver15
                Case CNBAR_QRVERSION16   ' 16：Version16  
                    .QRVersion = QRVersion.Ver16
                Case CNBAR_QRVERSION17   ' 17：Version17  
                    .QRVersion = QRVersion.Ver17
                Case CNBAR_QRVERSION18   ' 18：Version18  
                    .QRVersion = QRVersion.Ver18
                Case CNBAR_QRVERSION19   ' 19：Version19  
                    .QRVersion = QRVersion.Ver19
                Case CNBAR_QRVERSION20   ' 20：Version20  
                    .QRVersion = QRVersion.Ver20
                Case CNBAR_QRVERSION21   ' 21：Version21  
                    .QRVersion = QRVersion.Ver21
                Case CNBAR_QRVERSION22   ' 22：Version22  
                    .QRVersion = QRVersion.Ver22
                Case CNBAR_QRVERSION23   ' 23：Version23  
                    .QRVersion = QRVersion.Ver23
                Case CNBAR_QRVERSION24   ' 24：Version24  
                    .QRVersion = QRVersion.Ver24
                Case CNBAR_QRVERSION25   ' 25：Version25  
                    .QRVersion = QRVersion.Ver25
                Case CNBAR_QRVERSION26   ' 26：Version26  
                    .QRVersion = QRVersion.Ver26
                Case CNBAR_QRVERSION27   ' 27：Version27  
                    .QRVersion = QRVersion.Ver27
                Case CNBAR_QRVERSION28   ' 28：Version28  
                    .QRVersion = QRVersion.Ver28
                Case CNBAR_QRVERSION29   ' 29：Version29  
                    .QRVersion = QRVersion.Ver29
                Case CNBAR_QRVERSION30   ' 30：Version30  
                    .QRVersion = QRVersion.Ver30
                Case CNBAR_QRVERSION31   ' 31：Version31
                    .QRVersion = QRVersion.Ver31
                Case CNBAR_QRVERSION32   ' 32：Version32
                    .QRVersion = QRVersion.Ver32
                Case CNBAR_QRVERSION33   ' 33：Version33
                    .QRVersion = QRVersion.Ver33
                Case CNBAR_QRVERSION34   ' 34：Version34
                    .QRVersion = QRVersion.Ver34
                Case CNBAR_QRVERSION35   ' 35：Version35
                    .QRVersion = QRVersion.Ver35
                Case CNBAR_QRVERSION36   ' 36：Version36
                    .QRVersion = QRVersion.Ver36
                Case CNBAR_QRVERSION37   ' 37：Version37
                    .QRVersion = QRVersion.Ver37
                Case CNBAR_QRVERSION38   ' 38：Version38
                    .QRVersion = QRVersion.Ver38
                Case CNBAR_QRVERSION39   ' 39：Version39
                    .QRVersion = QRVersion.Ver39
                Case CNBAR_QRVERSION40   ' 40：Version40
                    .QRVersion = QRVersion.Ver40
            End Select

            ' ﾊﾞｰｺｰﾄﾞ QRCode マスク値パラメータ
            Select Case CByte(LayoutRow(PD_IMAGEDATA_BARQRMASK))
                ' 9 selects automatic masking, and 1 to 8 select a fixed pattern.
                Case CNBAR_QRMASKAUTO       '9:自動
                    .QRMask = QRMask.Auto
                Case CNBAR_QRMASK000   '1:000
                    .QRMask = QRMask.MASK000
                Case CNBAR_QRMASK001   '2:001
                    .QRMask = QRMask.MASK001
                Case CNBAR_QRMASK010   '3:010
                    .QRMask = QRMask.MASK010
                Case CNBAR_QRMASK011   '4:011
                    .QRMask = QRMask.MASK011
                Case CNBAR_QRMASK100  '5:100
                    .QRMask = QRMask.MASK100
                Case CNBAR_QRMASK101 '6:101
                    .QRMask = QRMask.MASK101
                Case CNBAR_QRMASK110 '7:110
                    .QRMask = QRMask.MASK110
                Case CNBAR_QRMASK111 '8:111
                    .QRMask = QRMask.MASK111
            End Select


            ' Unlike the print routine, this holds dots per millimetre. Example: 300 / 25.4 =
            ' 11.81 dots per mm, so row values here are multiplied rather than divided.
            Dim DContH As Double = .DpiX / 25.4F
            Dim DContT As Double = .DpiY / 25.4F
            Dim DElement As Double = 0
            Dim SngWork As Single = 0
            Dim sStartStop As String

            ' フォント設定
            If LayoutRow("ImgFontName").ToString <> "" Then
                ' Only a non-empty font name is applied. This routine has no special case for a
                ' particular font name, and an empty name keeps the control's font.
                barit.Font = New Font(LayoutRow("ImgFontName").ToString, CSng(LayoutRow("ImgFontSize")))
            End If

            ' ﾊﾞｰｺｰﾄﾞ 高さ at .CharSize
            SngWork = CSng(LayoutRow(PD_IMAGEDATA_BARCHARHEIGHT))
            If SngWork <> 0 Then
                ' Treats the row's value as millimetres. Example: 3 * 11.81 = 35.4 dots at 300
                ' dpi. The print routine instead reads the same cell as points.
                .CharSize = SngWork * DContT
            End If

            ' ﾊﾞｰｺｰﾄﾞ 細線幅 at .Element
            Try
                ' Read as Single first and as Integer if that fails. Example: a stored 25 gives
                ' 0.25.
                DElement = CSng(LayoutRow(PD_IMAGEDATA_BARELEMENTWIDTH)) * 0.01
            Catch ex As Exception
                DElement = CInt(LayoutRow(PD_IMAGEDATA_BARELEMENTWIDTH)) * 0.01
            End Try
            If DElement <> 0 Then
                ' Scaled to dots. Example: 0.25 * 11.81 = 2.95 at 300 dpi. A zero width keeps the
                ' control's default, with no fallback to 1.
                .Element = DElement * DContH
            End If

            ' ﾊﾞｰｺｰﾄﾞ バーコード傾斜比率(黒幅比) at .BlackRatio
            iWork = CInt(LayoutRow(PD_IMAGEDATA_BARBLACKRATIO))
            If iWork <> 0 Then
                ' Zero keeps the control's default black ratio.
                .BlackRatio = iWork
            End If

            ' ﾊﾞｰｺｰﾄﾞ 白幅縮小率 at .BarRatio
            SngWork = CSng(LayoutRow(PD_IMAGEDATA_BARBARRATIO))
            If SngWork <> 0 Then
                ' Zero keeps the control's default bar ratio.
                .BarRatio = SngWork
            End If

            ' ﾊﾞｰｺｰﾄﾞ Start/Stop コード文字　at .StartChar/.StopChar
            sStartStop = CStr(LayoutRow(PD_IMAGEDATA_BARSTARTSTOP))
            If sStartStop <> "" Then
                ' The first character is the start character and the second is the stop character,
                ' read from the same cell as in the print routine.
                .StartChar = CChar(sStartStop.Substring(0, 1))
                .StopChar = CChar(sStartStop.Substring(1, 1))
            End If

            ' ﾊﾞｰｺｰﾄﾞ 郵便番号ポイント数
            iWork = CInt(LayoutRow("ImgBarYubinPoint"))
            If iWork <> 0 Then
                ' The postal point count is applied only when non-zero.
                .Point = iWork
            End If
        End With


        ' Bar height, bar width, text rendering hint and QR squaring are not set in this routine,
        ' so those stay at the control's values.
        sngPutLeft = SngLEFT
        sngPutTop = SngTOP

        ' バーコードは複品の場合、2枚目以降ORGは隠し項目で処理する。
        If BLIST = False Then
            ' Same repositioning as in the print routine: section "1" with BLIST False uses the
            ' stored coordinates, minus the offsets only when BPRINT is True.
            If LayoutRow("ImgSect").ToString = "1" Then
                If BPRINT = False Then
                    sngPutLeft = CSng(LayoutRow("ImgLeft"))
                    sngPutTop = CSng(LayoutRow("ImgTop"))
                Else
                    sngPutLeft = CSng(LayoutRow("ImgLeft")) - SHARDLEFT
                    sngPutTop = CSng(LayoutRow("ImgTop")) - SHARDTOP
                End If
            End If
        End If

        Try
            ' Draws a metafile, requested with the extra True argument, stretched into the
            ' caller's rectangle. Using disposes each image even if a later step throws.
            Using imgScreen As Image = barit.GetBarCodeImage(System.Drawing.Imaging.ImageFormat.Emf, True)
                Grpwrk.DrawImage(imgScreen, sngPutLeft, sngPutTop, SngWIDTH, SngHEIGHT)
            End Using
            ' A bitmap rendering of the same barcode replaces the current clipboard contents on
            ' every call. The WinForms Clipboard needs an STA thread, and any failure here lands
            ' in the silent Catch below.
            Using imgClip As Image = barit.GetBarCodeImage(System.Drawing.Imaging.ImageFormat.Bmp)
                Clipboard.SetImage(imgClip)   ' XJ_2021　カレンダー対応（バーコードタイトル出力対応）
            End Using
            ' The overlap-check copy is drawn only when checking is requested and a surface was
            ' supplied, at the same position and size as the main image.
            If BolDotChk = True Then
                ' レイアウトプレビューでのバーコード重なりチェック
                If GrpDot IsNot Nothing Then
                    ' Renders a third, separate image because each earlier image is already
                    ' disposed when its Using block ends.
                    Using imgDot As Image = barit.GetBarCodeImage(System.Drawing.Imaging.ImageFormat.Emf, True)
                        GrpDot.DrawImage(imgDot, sngPutLeft, sngPutTop, SngWIDTH, SngHEIGHT)
                    End Using
                End If

            End If
        Catch ex As Exception
        End Try

        ' Every exception from the drawing and clipboard steps is swallowed above, so this dispose
        ' always runs and the caller gets no sign of a failure.
        barit.Dispose()

    End Sub

#End Region

End Module
