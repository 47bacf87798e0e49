' Holds the settings of a processing job as public auto-implemented properties on a partial
' Windows Forms form class. No logic reads or checks them here, so other code assigns them and
' reads them back. Each one keeps its type's default (Nothing, 0 or False) until assigned, except
' the four data-clean field lists, which start as empty strings.
Imports System.Data.OleDb

Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    Public Property CustomMenuRet As String
    ''' <summary>
    ''' DataTable and DataGridView are reference types, so these store the caller's object itself,
    ''' and changes made through either side are seen by both; they are Nothing until set.
    ''' </summary>
    Public Property CustomDatatable As DataTable
    Public Property CS_DGV As DataGridView
    Public Property CustomSetFileName As String
    Public Property CustomSetSheetName As String
    Public Property CustomMDBNAME As String

    ''' <summary>
    ''' A Byte holds only 0 to 255; converting a larger integer into it throws OverflowException
    ''' while integer overflow checks are on.
    ''' </summary>
    Public Property CustomSetFileType As Byte

    Public Property CustomFileType As String
    Public Property CustomQuotation As String
    '文字コードの選択
    Public Property CustomEncode As String
    '1行目ヘッダー
    Public Property CustomHeaderCheck As Boolean
    'データ№チェック
    Public Property CustomDNoCheck As Boolean
    'データ№を開始行に
    Public Property CustomFileDelete As Boolean
    Public Property CustomBlankLine As Boolean
    Public Property CustomMatchField As String
    Public Property CustomSpaceCut As Boolean
    Public Property CustomDigitCut As Boolean
    Public Property CustomFieldCut As Boolean
    Public Property CS_NotQuotation As Boolean

    Public Property CustomDno As Integer
    Public Property CustomWno As Integer
    Public Property CustomBunruiNo As Integer

    Public Property CustomBunruiTitle As String
    Public Property CustomSet As Integer

    'オートナンバリング
    Public Property NumberField As String
    ''Slongに変更（2022/9/1)
    Public Property NumberStart As Long
    ''Slongに変更（2022/9/1)
    Public Property NumberMin As Long
    ''Slongに変更（2022/9/1)
    Public Property NumberMax As Long
    ''Bに変更（2022/9/1)
    Public Property NumberSelect As Byte
    Public Property AllInputSQL As String
    Public Property AllInputLine As DataTable

    'CsVBAdminMain
    '2019/03/21
    Public Property Ybkuwake() As String
    Public Property PrintOrderby() As String
    Public Property YbkuwakeRule As Boolean
    Public Property YbberField As String
    Public Property YbnoField As String
    Public Property YbnoOrigin As String
    Public Property Ybad1Field As String
    Public Property Ybad2Field As String
    Public Property Ybad3Field As String
    'End 2019/03/21
    Public Property MassSyori() As String
    Public Property MassField() As String
    Public Property MassBefore() As String
    Public Property MassAfter() As String

    ''Slongに変更（2022/9/1)
    Public Property CsMail1Num() As Long
    ''Slongに変更（2022/9/1)
    Public Property CsMail1Min() As Long
    ''Slongに変更（2022/9/1)
    Public Property CsMail1Max() As Long
    Public Property CsMail1Lop() As Boolean
    ''Slongに変更（2022/9/1)
    Public Property CsMail2Num() As Long
    ''Slongに変更（2022/9/1)
    Public Property CsMail2Min() As Long
    ''Slongに変更（2022/9/1)
    Public Property CsMail2Max() As Long
    Public Property CsMail2Lop() As Boolean

    Public Property PrNumOfKuwake() As String    '割り付け帳票番号
    '分類シート対応　2016/08/24
    Public Property CsFieldSaveStep() As Integer     'フィールドの保存（1):項目単位　（2):F単位
    Public Property CsFieldFindMethod() As Integer 'FIELD検索方法
    Public Property CsLinkageSetting() As Integer            '連動処理設定
    Public Property CsLinkageAll() As Boolean                '全体での連動処理

    Public Property CustomKugiriMoji As String
    ''Bに変更（2022/9/1)
    Public Property CustomKugiriPos As Byte

    'DataClean　2019/03/13
    Public Property CustomDataCleanFields As String = ""
    Public Property CustomDataCleanFieldsGaiji As String = ""
    Public Property CustomDataCleanFieldsMailFile As String = ""

    '「CustomDataCleanFieldsDigits」（該当項目・数字）追加・・・24/02/14
    Public Property CustomDataCleanFieldsDigits As String = ""


    ''' <summary>
    ''' Each of these flags reads False until some code sets it.
    ''' </summary>
    Public Property CustomDataCleanSpace As Boolean
    Public Property CustomDataCleanSuji As Boolean
    Public Property CustomDataCleanKana As Boolean
    Public Property CustomDataCleanDuplication As Boolean
    Public Property CustomDataCleanGaiji As Boolean
    Public Property CustomDataCleanDigit As Boolean
    Public Property CustomDataCleanMailFile As Boolean
    Public Property CustomDataCleanYBNOSUPPORT As Boolean
    '2023/2/14 【2】送り＿郵便番号データクリーン＿郵便番号フラグON＿FIELDNO.(IL)を選択したとき、エラーになる。
    '郵便番号フラグを追加。
    Public Property CustomDataCleanAzaRemove As Boolean
    Public Property CustomDataCleanIzonMoji As Boolean

    ''' <summary>
    ''' Array property: it is Nothing until assigned, so reading Length needs a Nothing check first,
    ''' and the stored array itself is returned, so editing its elements changes the held value.
    ''' </summary>
    Public Property CsDropFiles() As String()
    Public Property CustomSortingShip As String
    Public Property CustomSortingPost As String
    Public Property CustomSortingPost1 As String
    Public Property CustomSortingPost2 As String
    Public Property CustomSortingSort As String
    Public Property CustomSortingSort1 As String
    Public Property CustomSortingSort2 As String

    '2021/8/3
    '元に戻す
    Public Property CustomZeroPad As Integer

    'メール送信のチェックポイントへ部、分類、ゼロ埋め、開始チェックを追加 2023/01/20 start
    Public Property CsDropSheets() As String()
    'メール送信のチェックポイントへ部、分類、ゼロ埋め、開始チェックを追加 2023/01/20 end

    '部分最適化対応　セット処理をOFFにして異常が起こるバグ　2022/9/1
    Public Property Customfieldset As String


    ''' <summary>
    ''' Plain Integer holder; it reads 0 until some code assigns it.
    ''' </summary>
    Public Property PpErrNumber() As Integer

End Class
