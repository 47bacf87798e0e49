' Declares the state and native entry points of a print and preview form. It has controls for a
' menu, a print preview, a picture panel and a page text box, plus counters and flags that track
' which form and page is being laid out, and printer and label measurements. The constructor
' builds the controls through InitializeComponent, and Dispose releases the designer component
' container before the base form. The fields hold no logic; they are state shared by the rest of
' the class, so their initial values are what any printing code starts from.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.IO.Compression

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DrPrintMenu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The WithEvents control fields below have no initializer, so they stay Nothing until
    ''' InitializeComponent assigns them; no control may be touched before this call.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base form release its window and resources even if disposing the
        ' container throws.
        Try
            ' components can be Nothing when no container was created, and managed members are
            ' disposed only when disposing is True, never on the finalizer path.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FncMenu As MenuStrip
    Friend WithEvents PrtPreview As PrintPreviewControl
    Friend WithEvents PanelPicture As Panel
    Friend WithEvents PicturePrint As PictureBox
    Friend WithEvents TextPages As TextBox

    ''' <summary>
    ''' SPreview has no initializer, so it starts as False.
    ''' </summary>
    Private SPreview As Boolean
    Private SPages As Integer = 1               '複数部数印刷時のページ
    Private SCount As Integer = 0               'ページごとラベルごとのカウント用
    ''' <summary>
    ''' SFormNo starts at -1, below any valid array index, so it differs from every real form number
    ''' until one is assigned.
    ''' </summary>
    Private SFormNo As Integer = -1             '印刷する帳票番号
    Private SFormName As String = Nothing       '印刷する帳票名

    Private SSettingNo As Integer = 0           '印刷設定ナンバー
    Private SHistoryCheck As Boolean = False    '印刷履歴ありかチェック
    Private SNextFormNo As Integer = 0          '次に印刷する帳票のナンバー
    Private SNextMessage As Boolean = False     '次に印刷する帳票があるときにはTrue
    Private SPageSet As Boolean = False         '開始終了ページを設定されたらTrue
    Private SEndCheck As Boolean = False        '最終帳票の設定をされたらTrue
    Private SSetIndex As Integer = 0            'インデックスを設定された時
    ''' <summary>
    ''' Like SFormNo, SCheckIndex starts at -1 rather than 0, so index 0 still counts as a real
    ''' index.
    ''' </summary>
    Private SCheckIndex As Integer = -1         '印刷する帳票が全部終わったかどうかのチェック
    Private SIndexStart As Integer = 0          'インデックスの開始設定
    Private SIndexEnd As Integer = 0            'インデックスな終端設定
    ''' <summary>
    ''' SArrayID is declared without a size and stays Nothing until it is ReDim'd or assigned.
    ''' </summary>
    Private SArrayID() As Integer

#Region "プリンター設定関連宣言"

    Private SLoadOut As Boolean = False             'プリンター設定はDBから取得されているか
    ''' <summary>
    ''' Margins, hardware offsets, paper sizes, label sizes and spacings here are in millimetres,
    ''' while the DPI fields are dots per inch; at 25.4 mm per inch, a 300 DPI printer gives about
    ''' 11.8 dots per millimetre.
    ''' </summary>
    Private SPaperMarginTop As Single = 0.0         '用紙設定の用紙余白上下設定値（1mm単位）
    Private SPaperMarginLeft As Single = 0.0        '用紙設定の用紙余白左右設定値（1mm単位）
    Private SHardMarginX As Single = 0.0            'ハードの出力制御幅（1mm単位）
    Private SHardMarginY As Single = 0.0            'ハードの出力制御高さ（1mm単位）
    Private SPaperSizeWidth As Single = 0.0         '用紙サイズの幅（1mm単位）
    Private SPaperSizeHeight As Single = 0.0        '用紙サイズの高さ（1mm単位）
    Private SPrinterDPIX As Integer = 0             'プリンタのDPI（X）
    Private SPrinterDPIY As Integer = 0             'プリンタのDPI（Y）
    Private SImpositionV As Integer = 0             '連続紙割り付け行（デフォルト　VBテキストボックス）
    Private SImpositionH As Integer = 0             '連続紙割り付け列（デフォルト　VBチェックボックス）
    Private SImpositionC As Integer = 0             '連続紙割り付け上下前後（デフォルト　VBリストボックス）
    Private SLabelHieght As Single = 0              'ラベルの高さ（デフォルト　VB高さ）
    Private SLabelWidth As Single = 0               'ラベルの幅（デフォルト　VBラジオボタン）
    Private SSpaceV As Single = 0                   'ラベルの縦間隔（デフォルト　VB計算１）
    Private SSpaceH As Single = 0                   'ラベルの横間隔（デフォルト　VB計算２）


#End Region

    Private SPrintDoc As Printing.PrintDocument     'プリントドキュメント
    Private SPrintPages As Integer                  '複数部印刷時の部数
    ''' <summary>
    ''' The adapter is created with the form but has no commands set here; SLayoutTable and
    ''' SPrinterTable stay Nothing until tables are assigned.
    ''' </summary>
    Private SWorkAdapter As New OleDbDataAdapter()  'ワークレイアウトテーブルアダプター
    Private SLayoutTable As DataTable               'ワークレイアウトテーブルのデータテーブル
    Private SPrinterTable As DataTable              'プリンター設定テーブルのデータテーブル
    Private SPrintOrPreview As Boolean              'プリントorプレビューしたらTrue


    Private SSectionCurrent As Integer = 0                      '現在の階層
    Private SSectionSave As Integer = -1                        '一つ前の階層
    ''' <summary>
    ''' VB array bounds are upper indices, so SSectionHeight has 15 elements (0 to 14),
    ''' SNewPageGroup and SRowIndexGroup 5, and STableGroup 6.
    ''' </summary>
    Private SSectionHeight(14) As Single                        '各階層の縦幅
    Private SNewPageGroup(4) As Boolean                         'グループ項目の使用時
    Private STableGroup(5) As DataTable                         'テーブルのデータセットのグループ
    ''' <summary>
    ''' SRowsGroup is unsized and Nothing until allocated.
    ''' </summary>
    Private SRowsGroup() As DataRow                             '上記のDataRow
    Private SRowIndexGroup(4) As Integer                        '上記のカレントインデックス
    Private SListEndCheck As Boolean = False                    'データセット終了チェック用
    Private SGroupListCheck As Boolean = False
    Private SListSort As String = ""                            'データセットの並べ替え文字列
    Private SHeaderCheck As Boolean = True                      '用紙ヘッダー処理
    Private SLandscape As Boolean = False                       '横長の用紙かどうか
    Private SPageNumber As Integer = 0                          'ページ番号のカウント用
    Private SLinesCount As Integer = 0                          '行数のカウント用
    Private SPrintRenban As Integer = 0                         '連番処理用
    Private SRenbanStep As Integer = 0                          'ステップ数
    Private SRenbanStart As String = ""                         '開始番号
    Private SPagChange As Boolean = False                       '自動改ページの制御
    Private SNnsCode As String = Nothing                        '二名様分岐印刷用
    Private SNnsPrint As Boolean = False                        '二名様分岐中の時
    ''' <summary>
    ''' SBitmap is a disposable GDI+ object; it stays Nothing until a preview image is assigned.
    ''' </summary>
    Private SBitmap As Bitmap = Nothing                         'プレビュー用
    Private SFileCheck As Boolean = False                       '前のページのビットマップをクリアするかどうかの処理
    Private SPreviewTop As Single = 0.0                         'ページ余白等の調整（上）
    Private SPreviewLeft As Single = 0.0                        'ページ余白等の調整（左）
    Private SPreviewBottom As Single = 0.0                      'ページ余白等の調整（下）
    Private SPreviewRight As Single = 0.0                       'ページ余白等の調整（右）
    Private SPageCount As Integer = 0                           'ページカウンター
    Private SPageData As Integer = 0                            'ページデータ決定用
    Private SNumberling As Integer = 0                          '連続紙印刷用
    Private SListCheck As Boolean

    ''' <summary>
    ''' These counters and end values are fields, not locals, so their values persist between calls
    ''' and are shared by every method that uses them.
    ''' </summary>
    Private I As Integer, IEnd_i As Integer
    Private II As Integer, IEnd_ii As Integer
    Private III As Integer, IEnd_iii As Integer


    ''' <summary>
    ''' These hold reflection results for a type, a method and a field, and are Nothing until
    ''' assigned.
    ''' </summary>
    Private _Type As Type
    Private _Minfo As System.Reflection.MethodInfo
    Private _Finfo As System.Reflection.FieldInfo


    '---------プロパティ値割り当て変数-------#
    Private SPropetyName As String = Nothing
    Private SPropetySize As Integer = 0


    Private SDotCheck As Boolean = False
    ''' <summary>
    ''' The dot size defaults to 50 by 50 and SDotCheck starts as False.
    ''' </summary>
    Private SDotWidth As Integer = 50
    Private SDotHeight As Integer = 50

    Private SMouseCombobox As Boolean = False

    Private SMessagePropety As Integer = 0  'プロパティメッセージ用

    Private SKushizashi As Boolean = False   '３行７列変換

    Private SKumisu As Integer = 1          'プログレスバー表示用
    ''' <summary>
    ''' SPageEnd has no initializer, so it starts at 0.
    ''' </summary>
    Private SPageEnd As Integer             '終了ページコードの格納場所


    Private SFncEnabled() As String


#Region "プリンタのポートを開く関連"

    ''' <summary>
    ''' OpenPrinterW returns True on success and writes the printer handle to phPrinter; pDefault
    ''' may be IntPtr.Zero for default access. Every handle it opens must be passed to ClosePrinter,
    ''' and because SetLastError is True, Marshal.GetLastWin32Error gives the failure code.
    ''' </summary>
    <DllImport("winspool.drv", EntryPoint:="OpenPrinterW", ExactSpelling:=True, setlasterror:=True, charset:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function OpenPrinter(ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    End Function

    '------------プリンターオプション設定関連---------------
    <DllImport("winspool.Drv", EntryPoint:="ClosePrinter", ExactSpelling:=True, setlasterror:=True, charset:=CharSet.Unicode, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function

    'ダイアログ
    <System.Runtime.InteropServices.DllImport("winspool.Drv", EntryPoint:="DocumentPropertiesW", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Unicode, ExactSpelling:=True, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)>
    Private Shared Function DocumentProperties(ByVal hWnd As IntPtr, ByVal hPrinter As IntPtr, <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String, ByVal pDevModeOutput As IntPtr, ByVal pDevModeInput As IntPtr, ByVal fMode As Integer) As Integer
    End Function

    ''' <summary>
    ''' These kernel32 calls handle movable global memory such as a DEVMODE buffer: GlobalLock
    ''' returns a pointer to the first byte, and each lock must be matched by GlobalUnlock before
    ''' GlobalFree releases the handle. DocumentPropertiesW, declared above, returns the needed
    ''' DEVMODE size in bytes when fMode is 0 and the output pointer is IntPtr.Zero, and a negative
    ''' value on failure.
    ''' </summary>
    Private Declare Auto Function GlobalLock Lib "kernel32" (ByVal hmem As IntPtr) As IntPtr
    Private Declare Auto Function GlobalFree Lib "kernel32" (ByVal hmem As IntPtr) As Integer
    Private Declare Auto Function GlobalUnlock Lib "kernel32" (ByVal hMem As IntPtr) As Integer

#End Region

End Class
