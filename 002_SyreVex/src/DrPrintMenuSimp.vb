Imports System.Data.OleDb
Imports System.Runtime.InteropServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DrPrintMenuSimp
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposing Then Exit Sub ' Mono's form, finalized undisposed (closed in Load), lays out its controls again and fails on their freed fonts.
        ' The Finally makes the base form release its window handle and controls even if disposing
        ' the component container throws.
        Try
            ' components stays Nothing when the designer adds no non-visual components. Managed
            ' objects may only be released when disposing is True, not from the finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents fncMenu As MenuStrip
    Friend WithEvents prtPreview As PrintPreviewControl
    Friend WithEvents panelPicture As Panel
    Friend WithEvents picturePrint As PictureBox
    Friend WithEvents gridFormList As DataGridView

    'プリンター設定用WIN32API定数
    Private Declare Unicode Function OpenPrinter Lib "winspool.drv" Alias "OpenPrinterW" (ByVal pPrinterName As String, _
                           ByRef phPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean

    ''' <summary>
    ''' Each handle from OpenPrinter must be closed here exactly once, also when a later printer
    ''' call fails. Otherwise the spooler handle stays open.
    ''' </summary>
    Private Declare Unicode Function ClosePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As Boolean

    ''' <summary>
    ''' Called with a zero output buffer and fMode 0, DocumentProperties returns the byte size of a
    ''' DEVMODE for this printer, so a buffer can be sized before a second call fills it. A negative
    ''' result means the call failed. The Unicode declaration passes the device name as UTF-16, as
    ''' DocumentPropertiesW expects.
    ''' </summary>
    Private Declare Unicode Function DocumentProperties Lib "winspool.Drv" Alias "DocumentPropertiesW" (ByVal hWnd As IntPtr, _
                                    ByVal hPrinter As IntPtr, _
                                    <MarshalAs(UnmanagedType.LPTStr)> _
                                    ByVal pDeviceName As String, _
                                    ByVal pDevModeOutput As IntPtr, _
                                    ByVal pDevModeInput As IntPtr, _
                                    ByVal fMode As Integer) As Integer

    ''' <summary>
    ''' GlobalLock turns a movable global memory handle into a pointer. The pointer is valid only
    ''' until the matching GlobalUnlock.
    ''' </summary>
    Private Declare Auto Function GlobalLock Lib "kernel32" _
                        (ByVal hmem As IntPtr) As IntPtr

    ''' <summary>
    ''' GlobalFree returns zero when the block was released and returns the handle itself when it
    ''' failed. After a zero result the handle must not be used again.
    ''' </summary>
    Private Declare Auto Function GlobalFree Lib "kernel32" _
                        (ByVal hmem As IntPtr) As Integer

    ''' <summary>
    ''' Every GlobalLock needs its own GlobalUnlock before the block is freed. A zero result with no
    ''' error set means the lock count has reached zero.
    ''' </summary>
    Private Declare Auto Function GlobalUnlock Lib "kernel32" _
                        (ByVal hMem As IntPtr) As Integer


    ''' <summary>
    ''' 処理ID
    ''' </summary>
    Public Property customSyori As String = ""
    ''' <summary>
    ''' 呼び出し元フォーム
    ''' </summary>
    Public Property customOwnerForm As Form = Nothing
    ''' <summary>
    ''' 呼び出し元情報
    ''' </summary>
    Public Property customOwnerName As String = ""
    ''' <summary>
    ''' 帳票レイアウト名
    ''' </summary>
    Public Property customLayoutName As String = ""
    ''' <summary>
    ''' 印刷ページ数
    ''' </summary>
    Public Property customPrintPage As Integer = 0
    ''' <summary>
    ''' 検索開始情報
    ''' </summary>
    Public Property customSearch As Boolean = False
    ''' <summary>
    ''' インデックス開始
    ''' </summary>
    Public Property customIndexStart As Integer = 0
    ''' <summary>
    ''' インデックス終了
    ''' </summary>
    Public Property customIndexEnd As Integer = 0
    ''' <summary>
    ''' 荷主No
    ''' </summary>
    Public Property customNinusiNo As Integer = 0
    ''' <summary>
    ''' 荷主CD
    ''' </summary>
    Public Property customNinusiCD As String = ""
    ''' <summary>
    ''' 印刷ページ総数
    ''' </summary>
    Public Property CS_TOTALPAGE As Integer = 1

    ''' <summary>
    ''' 帳票ページ数設定
    ''' </summary>
    Dim S_PAGES As Integer = 1
    ''' <summary>
    ''' 帳票カウント用
    ''' </summary>
    Dim S_CNT As Integer = 0

    ''' <summary>
    ''' 帳票番号
    ''' </summary>
    Dim S_FORMNO As Integer = -1

    ''' <summary>
    ''' 帳票名
    ''' </summary>
    Dim S_FORMNAME As String = Nothing
    ''' <summary>
    ''' 帳票番号保存用（前回値）
    ''' </summary>
    Dim S_FORMIDX As Integer = -1

    ''' <summary>
    ''' 帳票保存キー
    ''' </summary>
    Dim S_SETTINGNO As Integer = 0

    ''' <summary>
    ''' 履歴追加フラグ
    ''' </summary>
    Dim S_HISTORYCHK As Boolean = False
    ''' <summary>
    ''' 次処理帳票番号
    ''' </summary>
    Dim S_NEXTFORMNO As Integer = 0
    ''' <summary>
    ''' 次処理事前メッセージフラグ
    ''' </summary>
    Dim S_NEXTMSGCHK As Boolean = False

    ''' <summary>
    ''' ページ指定フラグ
    ''' </summary>
    Dim S_PAGESET As Boolean = False

    ''' <summary>
    ''' 帳票終端
    ''' </summary>
    Dim S_ENDCHECK As Boolean = False
    ''' <summary>
    ''' FORロジック用
    ''' </summary>
    Dim S_SETINDEX As Integer = 0
    ''' <summary>
    ''' FORロジック用
    ''' </summary>
    Dim S_CHKINDEX As Integer = -1
    ''' <summary>
    ''' FORロジック用（開始）
    ''' </summary>
    Dim S_IDXSTART As Integer = 0
    ''' <summary>
    ''' FORロジック用（終了）
    ''' </summary>
    Dim S_IDXEND As Integer = 0
    '順序テーブル用
    ''' <summary>
    ''' 順序テーブル用
    ''' </summary>
    Dim S_ARRYID() As Integer

    ''' <summary>
    ''' 帳票ロード済みフラグ
    ''' </summary>
    Dim S_LOADOUT As Boolean = False
    ''' <summary>
    ''' 閉じた (FormClosing ran): Shown skips a dialog closed in its Load
    ''' </summary>
    Dim S_CLOSED As Boolean = False

    ''' <summary>
    ''' 用紙上端余白サイズ
    ''' </summary>
    Dim S_PAPERMARGIN_TOP As Single = 0
    ''' <summary>
    ''' 用紙左余白サイズ
    ''' </summary>
    Dim S_PAPERMARGIN_LEFT As Single = 0
    ''' <summary>
    ''' 印刷可能幅
    ''' </summary>
    Dim S_HARDMARGINX As Single = 0
    ''' <summary>
    ''' 印刷可能高さ
    ''' </summary>
    Dim S_HARDMARGINY As Single = 0
    ''' <summary>
    ''' 用紙サイズ（横）
    ''' </summary>
    Dim S_PAPERSIZE_WIDTH As Single = 0
    ''' <summary>
    ''' 用紙サイズ（縦）
    ''' </summary>
    Dim S_PAPERSIZE_HEIGHT As Single = 0
    ''' <summary>
    ''' プリンター解像度（横）
    ''' </summary>
    Dim S_PRINTERRESOLUTIONX As Integer = 0
    ''' <summary>
    ''' プリンター解像度（縦）
    ''' </summary>
    Dim S_PRINTERRESOLUTIONY As Integer = 0

    ''' <summary>
    ''' 印刷縦位置補正
    ''' </summary>
    Dim S_ImpV As Integer = 0
    ''' <summary>
    ''' 印刷横位置補正
    ''' </summary>
    Dim S_ImpH As Integer = 0
    ''' <summary>
    ''' 印刷補正用
    ''' </summary>
    Dim S_ImpC As Integer = 0
    ''' <summary>
    ''' 印刷サイズ補正（縦）
    ''' </summary>
    Dim S_SizH As Single = 0
    ''' <summary>
    ''' 印刷サイズ補正（横）
    ''' </summary>
    Dim S_SizW As Single = 0
    ''' <summary>
    ''' 印刷間隔補正（縦）
    ''' </summary>
    Dim S_SpsV As Single = 0
    ''' <summary>
    ''' 印刷間隔補正（横）
    ''' </summary>
    Dim S_SpsH As Single = 0

    ''' <summary>
    ''' 印刷ドキュメント
    ''' </summary>
    Dim S_PRINTDOC As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' 印刷中ページ数
    ''' </summary>
    Dim S_PRINTPAGES As Integer

    ''' <summary>
    ''' データセット分
    ''' </summary>
    Dim S_ADP As New OleDbDataAdapter
    ''' <summary>
    ''' パターンテーブル用データテーブル
    ''' </summary>
    Dim S_TBL As New DataTable
    ''' <summary>
    ''' レイアウトテーブル
    ''' </summary>
    Dim S_LAYOUTTABLE As DataTable
    ''' <summary>
    ''' 選択設定（データテーブル）
    ''' </summary>
    Dim S_DATATABLE_SELECT As DataTable
    ''' <summary>
    ''' プリンターテーブル
    ''' </summary>
    Dim S_PRINTERTABLE As DataTable

    ''' <summary>
    ''' 印刷チェック
    ''' </summary>
    Dim S_PRINTCHECK As Boolean

    '印刷明細用
    ''' <summary>
    ''' 印刷明細用ビュー
    ''' </summary>
    Dim S_MEMVIEW As DataView
    ''' <summary>
    ''' 現在章（セクション）
    ''' </summary>
    Dim S_SECTION As Integer = 0
    ''' <summary>
    ''' 保存用前回の章を記録
    ''' </summary>
    Dim S_SECTION_SAVE As Integer = -1
    ''' <summary>
    ''' 章の終端フラグ
    ''' </summary>
    Dim S_LISTEND As Boolean = False
    ''' <summary>
    ''' グループフラグ
    ''' </summary>
    Dim S_GROUPLIST As Boolean = False
    ''' <summary>
    ''' ヘッダーフラグ
    ''' </summary>
    Dim S_HEADERCHECK As Boolean = True
    ''' <summary>
    ''' 印刷方向（横）
    ''' </summary>
    Dim S_LANDSCAPE As Boolean = False

    ''' <summary>
    ''' 印刷ページ数
    ''' </summary>
    Dim S_PAGENO As Integer = 0
    ''' <summary>
    ''' 行数カウント
    ''' </summary>
    Dim S_COUNTLINES As Integer = 0
    ''' <summary>
    ''' 印刷連番
    ''' </summary>
    Dim S_PRNRENBAN As Integer = 0
    ''' <summary>
    ''' 連番の数字（数値）
    ''' </summary>
    Dim S_PRNSTEP As Integer = 0
    ''' <summary>
    ''' 連番の数字（文字列）
    ''' </summary>
    Dim S_PRNRENSTR As String = ""

    ''' <summary>
    ''' ハードページ数（更新用）
    ''' </summary>
    Dim S_NNSCHANGE As Boolean = False
    ''' <summary>
    ''' ページブレイク切り替わりチェック
    ''' </summary>
    Dim S_PAGCHANGE As Boolean = False
    ''' <summary>
    ''' ハードコード用名寄コード
    ''' </summary>
    Dim S_NNSCODE As String = Nothing
    ''' <summary>
    ''' ハードコード用の出荷済みフラグ
    ''' </summary>
    Dim S_NNSPRINT As Boolean = False

    ''' <summary>
    ''' バーコード出力用
    ''' </summary>
    Dim S_BMP As Bitmap = Nothing
    ''' <summary>
    ''' 外部ファイルチェック
    ''' </summary>
    Dim S_FILECHECK As Boolean = False

    ''' <summary>
    ''' プレビュー用上側余白
    ''' </summary>
    Dim S_PRETOP As Single = 0
    ''' <summary>
    ''' プレビュー用左余白
    ''' </summary>
    Dim S_PRELEFT As Single = 0
    ''' <summary>
    ''' プレビュー用下余白
    ''' </summary>
    Dim S_PREBOTTOM As Single = 0
    ''' <summary>
    ''' プレビュー用右余白
    ''' </summary>
    Dim S_PRERIGHT As Single = 0

    ''' <summary>
    ''' ページインデックス総数
    ''' </summary>
    Dim S_PAGECOUNT As Integer = 0
    ''' <summary>
    ''' ページデータ
    ''' </summary>
    Dim S_PAGEDATA As Integer = 0
    ''' <summary>
    ''' プレビューページの番号
    ''' </summary>
    Dim S_NUMBERLING As Integer = 0

    ''' <summary>
    ''' リフレクション対象
    ''' </summary>
    Dim _type As System.Type
    ''' <summary>
    ''' リフレクションメソッド
    ''' </summary>
    Dim _minfo As System.Reflection.MethodInfo
    ''' <summary>
    ''' リフレクション対象
    ''' </summary>
    Dim _finfo As System.Reflection.FieldInfo

    ''' <summary>
    ''' プロペティ名
    ''' </summary>
    Dim S_PROPETYNAME As String = Nothing
    ''' <summary>
    ''' プロペティ数
    ''' </summary>
    Dim S_PROPETYSIZE As Integer = 0

    ''' <summary>
    ''' プリンターDPI（X）
    ''' </summary>
    Dim S_PRNDPIX As Single = 300
    ''' <summary>
    ''' プリンターDPI(Y)
    ''' </summary>
    Dim S_PRNDPIY As Single = 300

    ''' <summary>
    ''' バーコードをドットで印刷
    ''' </summary>
    Dim S_DOTCHK As Boolean = False

    ''' <summary>
    ''' バーコードをドットで印刷幅
    ''' </summary>
    Dim S_DOTBITWIDTH As Integer = 50

    ''' <summary>
    ''' バーコードをドットで印刷高さ
    ''' </summary>
    Dim S_DOTBITHIGHT As Integer = 50

    ''' <summary>
    ''' マウス操作OK
    ''' </summary>
    Dim S_MOUSECOMBO As Boolean = False
    ''' <summary>
    ''' プロパティインデックス退避
    ''' </summary>
    Dim S_MSGPROPETY As Integer = 0

    ''' <summary>
    ''' FOR用インデックス
    ''' </summary>
    Dim i As Integer = 0
    ''' <summary>
    ''' Forのi用
    ''' </summary>
    Dim iEnd_i As Integer = 0

    Dim SFncEnabled() As String

    ''' <summary>
    ''' InitializeComponent creates and lays out the controls. Until it has run every control field
    ''' is Nothing, so no code that touches a control may come before it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
