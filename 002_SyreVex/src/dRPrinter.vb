' Implements a print dialog that edits the PrinterSettings of an assigned PrintDocument. On load
' it fills the page-range, copy-count and printer controls from those settings, and OK writes the
' user's choices back before closing with DialogResult.OK. Document must be set before the form
' loads, because the load handler, the printer combo handler and the buttons all dereference it.
' The Properties button opens the printer driver's own dialog through winspool, seeding it with
' the document's current DEVMODE and applying the edited DEVMODE back. LoadPrinterSetting can
' apply a DEVMODE stored in a per-printer .dat file in the startup folder.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Public Class dRPrinter

    ''' <summary>
    ''' These are the DocumentProperties fMode flags. DM_OUT_BUFFER writes the result to the output
    ''' buffer, DM_IN_PROMPT shows the driver's property sheet, and DM_IN_BUFFER merges the input
    ''' DEVMODE first.
    ''' </summary>
    Private Const DM_OUT_BUFFER = 2
    Private Const DM_PROMPT = 4
    Private Const DM_IN_PROMPT = DM_PROMPT
    Private Const DM_IN_BUFFER = 8

    <DllImport("winspool.drv", EntryPoint:="OpenPrinterW", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True,
    CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function OpenPrinter _
    (ByVal pPrinterName As String,
    ByRef phPrinter As IntPtr,
    ByVal pDefault As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", EntryPoint:="ClosePrinter", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True,
    CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ClosePrinter _
    (ByVal hPrinter As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Called with fMode 0 and null buffers, this returns the DEVMODE size in bytes. Called with
    ''' the flags, it returns 1 (IDOK) when the user confirms.
    ''' </summary>
    <DllImport("winspool.Drv", EntryPoint:="DocumentPropertiesW", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True,
    CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function DocumentProperties _
    (ByVal hWnd As IntPtr,
     ByVal hPrinter As IntPtr,
     <MarshalAs(UnmanagedType.LPTStr)> ByVal pDeviceName As String,
     ByVal pDevModeOutput As IntPtr,
     ByVal pDevModeInput As IntPtr,
     ByVal fMode As Integer) As Integer
    End Function

    ''' <summary>
    ''' These convert the HGLOBAL from GetHdevmode into a pointer and release it, since that handle
    ''' belongs to the caller.
    ''' </summary>
    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function GlobalLock(ByVal hMem As IntPtr) As IntPtr
    End Function

    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function GlobalUnlock(ByVal hMem As IntPtr) As Boolean
    End Function

    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function GlobalFree(ByVal hMem As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Remains Nothing until Document is assigned.
    ''' </summary>
    Private _printDoc As PrintDocument = Nothing

    Public Property Document() As PrintDocument
        Get
            Return Me._printDoc
        End Get
        Set(ByVal value As PrintDocument)
            Me._printDoc = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the document's live settings object, so every change made in this dialog is visible
    ''' to the caller.
    ''' </summary>
    Public ReadOnly Property PrinterSettings() As PrinterSettings
        Get
            Return Me._printDoc.PrinterSettings
        End Get
    End Property

    ''' <summary>印刷ダイアログLoadイベント</summary>
    Private Sub PrinterForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        '-----------------------------------------------
        ' フォント
        '-----------------------------------------------
        Me.Font = PD_FONT_POPUP

        '-----------------------------------------------
        ' 現在のページ設定
        '-----------------------------------------------
        ' 印刷初期設定
        radioAll.Checked = True
        ' The range spinners start disabled because All is selected; radioButton_Click re-enables
        ' them for Some.
        upDownFrom.Enabled = False
        upDownTo.Enabled = False

        ' 最小・最大（開始・終了）
        If Me._printDoc.PrinterSettings.MinimumPage > 0 Then
            upDownFrom.Minimum = Me._printDoc.PrinterSettings.MinimumPage
            upDownTo.Minimum = Me._printDoc.PrinterSettings.MinimumPage
        Else
            upDownFrom.Minimum = 1
            upDownTo.Minimum = 1
        End If

        If Me._printDoc.PrinterSettings.MaximumPage > 0 Then
            upDownFrom.Maximum = Me._printDoc.PrinterSettings.MaximumPage
            upDownTo.Maximum = Me._printDoc.PrinterSettings.MaximumPage
        Else
            upDownFrom.Maximum = 100
            upDownTo.Maximum = 100
        End If

        ' 印刷ページ
        If Me._printDoc.PrinterSettings.FromPage > 0 Then
            upDownFrom.Value = Me._printDoc.PrinterSettings.FromPage
        Else
            upDownFrom.Value = 1
        End If
        If Me._printDoc.PrinterSettings.ToPage > 0 Then
            upDownTo.Value = Me._printDoc.PrinterSettings.ToPage
        Else
            upDownTo.Value = 1
        End If

        ' 最大印刷部数
        upDownCopy.Minimum = 1
        ' A MaximumCopies of 1 or less falls back to a ceiling of 100 copies.
        If Me._printDoc.PrinterSettings.MaximumCopies > 1 Then
            upDownCopy.Maximum = Me._printDoc.PrinterSettings.MaximumCopies
        Else
            upDownCopy.Maximum = 100
        End If
        ' 印刷部数
        upDownCopy.Value = 1

        '-----------------------------------------------
        ' プリンター一覧取得
        '-----------------------------------------------
        comboPrinter.Items.Clear()
        ' Lists each installed printer name so the combo can switch the document's target printer.
        For Each printer As String In PrinterSettings.InstalledPrinters
            comboPrinter.Items.Add(printer)
        Next
        ' The selection is set before the handler is attached at the end of this method, so this
        ' initial selection does not run comboPrinter_SelectedIndexChanged.
        comboPrinter.SelectedItem = Me.PrinterSettings.PrinterName

        '-----------------------------------------------
        ' プリンター選択イベント
        '-----------------------------------------------
        AddHandler comboPrinter.SelectedIndexChanged, AddressOf comboPrinter_SelectedIndexChanged

    End Sub

    ''' <summary>印刷ダイアログプリンター選択イベント</summary>
    Private Sub comboPrinter_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' PrinterName is reassigned only when the chosen name actually differs.
        If (Me._printDoc.PrinterSettings.PrinterName = comboPrinter.Text) Then
            ' 同一なら処理無し
            Return
        End If

        ' 印刷ドキュメントのプリンター設定
        Me._printDoc.PrinterSettings.PrinterName = comboPrinter.Text
    End Sub

    ''' <summary>印刷ダイアログプロパティボタン押下</summary>
    Private Sub buttonProperty_Click(sender As Object, e As EventArgs) Handles buttonProperty.Click
        ' All handles start at zero so the Finally block can tell which resources were obtained.
        Dim pDevMode As IntPtr = IntPtr.Zero
        Dim pDevModeOut As IntPtr = IntPtr.Zero
        Dim hPrinter As IntPtr = IntPtr.Zero
        Dim hDevMode As IntPtr = IntPtr.Zero
        Try
            Dim printerName As String = Me._printDoc.PrinterSettings.PrinterName
            ' GetHdevmode returns global memory holding the current DEVMODE. Locking it yields the
            ' pointer passed as the driver dialog's input.
            hDevMode = Me._printDoc.PrinterSettings.GetHdevmode()
            pDevMode = GlobalLock(hDevMode)

            ' A Return inside Try still runs Finally, so hDevMode is released even when the
            ' printer cannot be opened.
            If (Not OpenPrinter(printerName, hPrinter, IntPtr.Zero)) Then
                Return
            End If

            ' The first call only queries the buffer size needed for the driver's DEVMODE.
            Dim deviceCapacity As Integer = DocumentProperties(Me.Handle, hPrinter, printerName, IntPtr.Zero, IntPtr.Zero, 0)
            pDevModeOut = Marshal.AllocHGlobal(deviceCapacity)

            ' The flags combine to 8 Or 4 Or 2 = 14: merge the current DEVMODE, show the driver
            ' dialog owned by this form, and write to pDevModeOut. A result other than 1, such as
            ' a cancelled dialog, leaves the settings untouched.
            If (DocumentProperties(Me.Handle, hPrinter, printerName, pDevModeOut, pDevMode, DM_IN_BUFFER Or DM_IN_PROMPT Or DM_OUT_BUFFER) = 1) Then
                Me._printDoc.PrinterSettings.SetHdevmode(pDevModeOut)

                ' Takes a byte copy of the edited DEVMODE and builds the same path pattern that
                ' LoadPrinterSetting reads.
                Dim deviceInfo As Byte() = New Byte(deviceCapacity - 1) {}
                Marshal.Copy(pDevModeOut, deviceInfo, 0, deviceCapacity)
                Dim settingPath = Path.Combine(Application.StartupPath, printerName & ".dat")
            Else
                Return
            End If

        Finally
            ' The handle is unlocked before it is freed, and only if GetHdevmode returned one.
            If (hDevMode <> IntPtr.Zero) Then
                GlobalUnlock(hDevMode)
                GlobalFree(hDevMode)
            End If
            ' FreeHGlobal does nothing for IntPtr.Zero, so this is fine when allocation never
            ' happened.
            Marshal.FreeHGlobal(pDevModeOut)

            ClosePrinter(hPrinter)
        End Try
    End Sub

    ''' <summary>
    ''' All three radios share this handler. The enabled state is recomputed from radioSome alone,
    ''' so it stays correct whichever button fires.
    ''' </summary>
    Private Sub radioButton_Click(sender As Object, e As EventArgs) Handles radioAll.CheckedChanged, radioSome.CheckedChanged, radioCurrent.CheckedChanged
        ' 範囲
        If radioSome.Checked Then
            upDownFrom.Enabled = True
            upDownTo.Enabled = True
        Else
            upDownFrom.Enabled = False
            upDownTo.Enabled = False
        End If
    End Sub

    Private Sub buttonOk_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        ' Select Case True runs the branch of the first radio that is checked.
        Select Case True
            Case radioAll.Checked
                Me._printDoc.PrinterSettings.PrintRange = PrintRange.AllPages
            Case radioCurrent.Checked
                Me._printDoc.PrinterSettings.PrintRange = PrintRange.CurrentPage
            Case radioSome.Checked
                ' チェック処理
                If upDownFrom.Value > upDownTo.Value Then
                    MessageBox.Show("ページの範囲をFrom < To となるように指定してください", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                Me._printDoc.PrinterSettings.PrintRange = PrintRange.SomePages
                ' The spinner values are Decimal and are narrowed to the Integer page properties
                ' here.
                Me._printDoc.PrinterSettings.FromPage = upDownFrom.Value
                Me._printDoc.PrinterSettings.ToPage = upDownTo.Value
        End Select
        ' Copies and Collate are applied whatever range was chosen.
        Me._printDoc.PrinterSettings.Copies = upDownCopy.Value
        Me._printDoc.PrinterSettings.Collate = checkCollate.Checked

        ' DialogResult is set before Close so the ShowDialog caller receives OK.
        Me.DialogResult = DialogResult.OK

        Me.Close()
    End Sub

    Private Sub buttonCancel_Click_1(sender As Object, e As EventArgs) Handles buttonCancel.Click
        ' Cancel does not undo a printer picked in the combo or driver properties already applied,
        ' because those handlers write to the settings immediately.
        Me.DialogResult = DialogResult.Cancel

        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads &lt;printerName&gt;.dat from the startup folder, copies its bytes into unmanaged
    ''' memory and applies them with SetHdevmode. The pointer is returned to the caller, or
    ''' IntPtr.Zero when no file exists.
    ''' </summary>
    Private Function LoadPrinterSetting(printerName As String) As IntPtr
        Dim pDevMode As IntPtr = IntPtr.Zero
        Dim settingPath = Path.Combine(Application.StartupPath, printerName & ".dat")
        If (File.Exists(settingPath)) Then
            Using reader = New FileStream(settingPath, FileMode.Open, FileAccess.Read)
                ' New Byte(n - 1) holds n elements, so a 220-byte file gives indices 0..219 and
                ' matches the file length exactly.
                Dim deviceInfo As Byte() = New Byte(CInt(reader.Length - 1)) {}
                reader.Read(deviceInfo, 0, CInt(reader.Length))

                pDevMode = Marshal.AllocHGlobal(deviceInfo.Length)
                Marshal.Copy(deviceInfo, 0, pDevMode, deviceInfo.Length)
                Me._printDoc.PrinterSettings.SetHdevmode(pDevMode)

                reader.Close()
            End Using
        End If

        Return pDevMode
    End Function

End Class
