Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dRCProgres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A small fixed dialog shows a status caption, a file-name label, a continuous progress bar
    ''' and a cancel button, and it opens centred on its owner without a control box or taskbar
    ''' entry. It holds public properties for a source folder, a destination folder and a process
    ''' name. It also holds a cancel flag, a control file name, Win32 printer and global-memory
    ''' imports, and private helpers. Those helpers append Shift-JIS lines to a file, format values
    ''' as SQL literals and check whether a printer name is installed.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are only touched when disposing is True, because managed objects must not
            ' be disposed during finalization; the Nothing check covers a form whose container was
            ' never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is still disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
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
        Me.buttonCancel.AutoSize = True
        Me.buttonCancel.Location = New System.Drawing.Point(47, 83)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(118, 27)
        Me.buttonCancel.TabIndex = 0
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'labelBackup
        '
        Me.labelBackup.Location = New System.Drawing.Point(-3, 5)
        Me.labelBackup.Name = "labelBackup"
        Me.labelBackup.Size = New System.Drawing.Size(226, 27)
        Me.labelBackup.TabIndex = 1
        Me.labelBackup.Text = "バックアップ中"
        Me.labelBackup.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labelFileName
        '
        Me.labelFileName.Location = New System.Drawing.Point(2, 26)
        Me.labelFileName.Name = "labelFileName"
        Me.labelFileName.Size = New System.Drawing.Size(221, 27)
        Me.labelFileName.TabIndex = 2
        Me.labelFileName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'progressBar1
        '
        Me.progressBar1.Location = New System.Drawing.Point(20, 52)
        Me.progressBar1.Name = "progressBar1"
        Me.progressBar1.Size = New System.Drawing.Size(181, 23)
        Me.progressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progressBar1.TabIndex = 3
        '
        'dRCProgres
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 127)
        Me.ControlBox = False
        Me.Controls.Add(Me.progressBar1)
        Me.Controls.Add(Me.labelFileName)
        Me.Controls.Add(Me.labelBackup)
        Me.Controls.Add(Me.buttonCancel)
        Me.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "dRCProgres"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "dRBackup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents labelBackup As System.Windows.Forms.Label
    Friend WithEvents labelFileName As System.Windows.Forms.Label
    ''' <summary>
    ''' ToolTip1 is created with the components container, so disposing that container in Dispose
    ''' also releases it.
    ''' </summary>
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents progressBar1 As System.Windows.Forms.ProgressBar

    ''[ 印刷関連 ]***************************************************************************
#Region "[ 印刷関連 ]"
    ' プリンタを開く
    Private Declare Unicode Function OpenPrinter Lib "winspool.drv" Alias "OpenPrinterW" _
(ByVal pPrinterName As String, _
ByRef phPrinter As IntPtr, _
ByVal pDefault As IntPtr) As Boolean

    ' プリンタを閉じる
    Private Declare Unicode Function ClosePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As Boolean
    ' プリンタの情報を取得
    Private Declare Unicode Function DocumentProperties Lib "winspool.Drv" Alias "DocumentPropertiesW" _
(ByVal hWnd As IntPtr, _
ByVal hPrinter As IntPtr, _
<MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String, _
ByVal pDevModeOutput As IntPtr, _
ByVal pDevModeInput As IntPtr, _
ByVal fMode As Integer) As Integer

    ''' <summary>
    ''' GlobalLock turns a movable global memory handle into a usable pointer, which stays valid
    ''' until the matching GlobalUnlock; GlobalFree then releases the handle itself.
    ''' </summary>
    Private Declare Auto Function GlobalLock Lib "kernel32" (ByVal hmem As IntPtr) As IntPtr

    Private Declare Auto Function GlobalFree Lib "kernel32" (ByVal hmem As IntPtr) As Integer

    Private Declare Auto Function GlobalUnlock Lib "kernel32" (ByVal hMem As IntPtr) As Integer
#End Region

    ''[ パラメータ ]*************************************************************************
    Public Property customMotoFolder As String = ""         '初期フォルダ（バックアップ元）
    Public Property customSaveFolder As String = ""         '初期フォルダ（バックアップ先）
    Public Property customSyori As String = ""         '処理名
    ''' <summary>
    ''' Starts False on every new form instance.
    ''' </summary>
    Dim S_CANCEL As Boolean = False     '処理動作中判定フラグ
    Dim strXmlFile As String = ""       '制御用XMLファイル名

    ''[ 文字列処理 ]*************************************************************************
    'ファイル名に文字列追加
    Private Sub S_TEXTREC(ByVal setFile As String, ByVal setText As String)
        ' Creates the file if it is missing and writes each call as one Shift-JIS line ending in
        ' CRLF.
        File.AppendAllText(setFile, setText & vbNewLine, System.Text.Encoding.GetEncoding("shift_jis"))
    End Sub
    'SQL用文字列の整形
    Private Function S_VAL(ByVal strText As String, ByVal setType As Boolean) As String
        ' True selects quoted text mode and False selects numeric mode; for example S_VAL("",
        ' True) gives Null, S_VAL("", False) gives 0, and S_VAL("12", False) gives 12.
        If setType = True Then
            ' VB's = treats Nothing as equal to "", so both Nothing and an empty string come back
            ' as the unquoted literal Null.
            If "" = strText Then
                Return "Null"
            End If
            ' Text mode wraps the value in double quotes and doubles any quote inside, so ab"c
            ' becomes "ab""c".
            Return """" & strText.Replace("""", """""") & """"
        Else
            ' Numeric mode turns Nothing or empty into 0 and returns any other text unchanged,
            ' without checking that it is a number.
            If "" = strText Then
                Return "0"
            End If
            ' Values such as "abc" pass through unchanged, so the caller must supply valid numeric
            ' text.
            Return strText
        End If
    End Function

    ''[ プリンタ制御 ]***********************************************************************
    'プリンター名の存在判定
    Private Function S_PRINTERCHECK(ByVal strPrinterName As String) As Boolean
        ' InstalledPrinters enumerates printer names as strings, and each one is tested in turn.
        Dim targetPrinter As String
        ' Returns False when no printers are installed.
        For Each targetPrinter In PrinterSettings.InstalledPrinters
            ' The match is a plain string equality, so the name must equal an installed printer's
            ' name exactly under the project's Option Compare setting.
            If strPrinterName = targetPrinter Then
                ' Stops at the first match, so it ignores any duplicate names.
                Return True
            End If
        Next
        Return False
    End Function

End Class
