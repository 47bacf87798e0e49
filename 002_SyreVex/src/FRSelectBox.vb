' Designer-side half of a Windows Forms selection dialog. It exposes three public drop settings
' and holds private flags and an order string. It declares the grid, condition controls, run
' button and clear buttons as WithEvents fields, so handlers elsewhere in the class can bind to
' them. The constructor builds the controls first, then reads a status text from the run message
' XML keyed by the form's name. Dispose releases the component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts at 0, a value outside the codes 1 to 4 listed beside it.
    ''' </summary>
    Public Property CsDropSyori As Integer = 0   '1:自動入力 2:自動入力後 3:選択後(処理) 4:ドロップ後(処理)
    Public Property CsDropFile As String = Nothing
    Public Property CsDropSheet As String = Nothing

    ''' <summary>
    ''' Field initializers run before the constructor body, so this instance exists before
    ''' InitializeComponent is called.
    ''' </summary>
    Private FrmR As New DrReference

    Private Const CDGV As String = "dgvSelect"
    Private SMENU As String = ""    'メニューからの呼び出しかチェック＆別メニュー間の移動
    Private sMsg As PD_XML_MSGBOX_TYPE
    Private SCHANGE As Boolean = False      'WHERE条件変更制御
    Private SMOVE As Boolean = False        'マスターメンテへの移動
    Private SODERBY As String = Nothing     'オーダー条件
    Private SACT As Boolean = False         '処理指示区分実行制御
    Private SSECTIONCHECK As Boolean = False    '課・コースチェックの実行
    ''' <summary>
    ''' Set in the constructor after InitializeComponent has assigned the form's properties,
    ''' so the lookup uses the form's name.
    ''' </summary>
    Private SSTATUSTEXT As String = Nothing

    Public Sub New()
        InitializeComponent()
        ' The key joins "StatusText" with the index returned for "Select"; the remaining trailing
        ' arguments are all passed as Nothing.
        SSTATUSTEXT = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", Me.Name, "Form", "StatusText" & PF_XMLSTRING_INDEX("Select"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose, not during finalization; the
            ' Finally makes sure the base form is disposed even if that release throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents textWhere8 As TextBox
    Friend WithEvents comboField8 As ComboBox
    Friend WithEvents comboWhere7 As ComboBox
    Friend WithEvents textWhere7 As TextBox
    Friend WithEvents comboField7 As ComboBox
    Friend WithEvents comboWhere6 As ComboBox
    Friend WithEvents textWhere6 As TextBox
    Friend WithEvents comboField6 As ComboBox
    Friend WithEvents buttonRun As Button
    Friend WithEvents dgvSelect As CS_DATAGRIDVIEW
    Friend WithEvents buttonClear1 As Button
    Friend WithEvents buttonClear2 As Button
    Friend WithEvents buttonClear3 As Button
    Friend WithEvents buttonClear4 As Button
    Friend WithEvents buttonClear5 As Button
    Friend WithEvents buttonClear10 As Button
    Friend WithEvents buttonClear9 As Button
    Friend WithEvents buttonClear8 As Button
    Friend WithEvents buttonClear7 As Button
    Friend WithEvents buttonClear6 As Button
    Friend WithEvents labelOrderby As Label
End Class
