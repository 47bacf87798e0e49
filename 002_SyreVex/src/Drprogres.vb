' A designer-built progress dialog with a cancel button, a fixed status label, a file-name label
' and a continuous progress bar, centred on its parent and without a control box or taskbar entry.
' Public properties take a folder path, a count, an owner form and a process name. Private fields
' hold a message-box setting, cancel and check flags, column indexes and a cancellation token.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Drprogres
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' A job that disposes the dialog inside its own modal loop: Mono's ShowDialog reads the window once the loop
        ' has ended and would throw, so the dialog is left to the collector there, as the returned result still needs it.
        If disposing AndAlso Modal Then Return
        ' Try/Finally makes the base Dispose run even if disposing the components container
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.labelBackup = New System.Windows.Forms.Label()
        Me.labelFileName = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.progressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'buttonCancel
        '
        Me.buttonCancel.Location = New System.Drawing.Point(48, 85)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(101, 25)
        Me.buttonCancel.TabIndex = 0
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'labelBackup
        '
        Me.labelBackup.Location = New System.Drawing.Point(3, 7)
        Me.labelBackup.Margin = New System.Windows.Forms.Padding(0)
        Me.labelBackup.Name = "labelBackup"
        Me.labelBackup.Size = New System.Drawing.Size(200, 20)
        Me.labelBackup.TabIndex = 1
        Me.labelBackup.Text = "バックアップ中"
        Me.labelBackup.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labelFileName
        '
        Me.labelFileName.Location = New System.Drawing.Point(3, 33)
        Me.labelFileName.Margin = New System.Windows.Forms.Padding(0)
        Me.labelFileName.Name = "labelFileName"
        Me.labelFileName.Size = New System.Drawing.Size(200, 20)
        Me.labelFileName.TabIndex = 2
        Me.labelFileName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'progressBar1
        '
        Me.progressBar1.Location = New System.Drawing.Point(12, 59)
        Me.progressBar1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.progressBar1.Name = "progressBar1"
        Me.progressBar1.Size = New System.Drawing.Size(177, 18)
        Me.progressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progressBar1.TabIndex = 3
        '
        'dRProgres
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(201, 121)
        Me.ControlBox = False
        Me.Controls.Add(Me.progressBar1)
        Me.Controls.Add(Me.labelFileName)
        Me.Controls.Add(Me.labelBackup)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "dRProgres"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dRBackup"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents labelBackup As System.Windows.Forms.Label
    Friend WithEvents labelFileName As System.Windows.Forms.Label
    ''' <summary>
    ''' The tooltip is created with the components container, so disposing that container also
    ''' disposes it.
    ''' </summary>
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents progressBar1 As System.Windows.Forms.ProgressBar

#Region "プロパティーリスト"
    Public Property CustomFolder As String = ""             'フォルダパス
    Public Property CustomCount As Integer = 1              'Progresバー 件数
    Public Property CustomOwnerForm As Form = Nothing       '処理すべての上位フォーム
    Public Property CustomSyori As String = ""              '上位フォームのToolStripMenuItemsの処理名
#End Region

    Dim SMsg As New basXML.PD_XML_MSGBOX_TYPE

    Dim S_CANCEL As Boolean = False

    Dim S_ACTCHK As Boolean = False

    ''' <summary>
    ''' Each index starts at -1, which no real column position can be, so an unset index never looks
    ''' like column 0.
    ''' </summary>
    Dim IPst As Integer = -1      ' 郵便番号フィールド
    Dim IAdr1 As Integer = -1
    Dim IAdr2 As Integer = -1
    Dim IAdr3 As Integer = -1
    Dim IAdrB As Integer = -1
    Dim IHnm1 As Integer = -1
    Dim IHnm2 As Integer = -1
    Dim IHnm3 As Integer = -1
    Dim IHnm4 As Integer = -1
    Dim IKnm1 As Integer = -1
    Dim IKnm2 As Integer = -1
    Dim IBar As Integer = -1
    Dim IDNO As Integer = -1
    Dim ICnt As Integer = -1

    Dim S_PROCESS As String = ""
    Dim S_STEPS As Integer = 0
    Private S_TOKENSOURCE As New Threading.CancellationTokenSource
    ''' <summary>
    ''' The token is read from the source once, when the form is built, so it stays bound to that
    ''' source even if S_TOKENSOURCE is later replaced.
    ''' </summary>
    Private S_TOKEN As Threading.CancellationToken = S_TOKENSOURCE.Token

End Class
