Imports System.Text
Imports SyreVex

' A data folder for a test, made as start.sh and the program's first run make it, with one address database of
' three records made by the program's own drop job (dRProgres "DropNew", as FMMenu_Load runs it after the field
' dialog) and opened as the current database (PF_SETMDBCHANGE).
Friend Module TestData

    Friend Const MdbName As String = "テスト住所録"

    Friend Function OpenNew() As String
        Dim app As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & "/"
        Dim dir As String = Path.Combine(Path.GetTempPath(), "syrevex-test-" & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(dir)
        File.WriteAllText(dir & "_Torbenor.xml", File.ReadAllText(app & "_Torbenor.xml").Replace("<Data></Data>", "<Data>" & dir & "</Data>"))
        File.Copy(app & "_MailFile.mdb", dir & "_MailFile.mdb")
        File.Copy(app & "_hojyo.mdb", dir & "_hojyo.mdb")
        File.WriteAllText(dir & "_MaskList.Ap", "")
        ' What FMMain_Load sets before it reads the settings (started in the data folder).
        With BasConst.PD_SYSTEM_SETTING
            .sAppFolder = app
            .sDspMessageXML = app & "TorbenorSetting.xml"
            .sErrMessageXML = app & "TorbenorErr.xml"
            .sRunMessageXML = app & "TorbenorRun.xml"
            .sMenuListXML = app & "TorbenorMenu.xml"
            .sSettingXML = dir & "_Torbenor.xml"
            .sWorkFolder = dir
        End With
        Assert.Equal(0, CInt(basMask.PF_SETTING_GET()))
        ' The dropped file and the field table dRDropFieldSet hands on.
        Dim csv As String = dir & "住所.csv"
        File.WriteAllText(csv, "郵便番号,住所1,氏名" & vbCrLf & "100-0001,東京都千代田区千代田1-1,山田太郎" & vbCrLf &
                          "530-0001,大阪府大阪市北区梅田1-1,鈴木花子" & vbCrLf & "460-0001,愛知県名古屋市中区三の丸1-1,佐藤一郎" & vbCrLf,
                          Encoding.GetEncoding("Shift_JIS"))
        Using dr As New dRProgres With {.CustomOwnerForm = New Form, .CustomSetFileName = csv, .CustomMDBNAME = MdbName,
                                        .CustomDatatable = FieldTable(), .CustomSyori = "DropNew"}
            Assert.Equal(DialogResult.OK, dr.ShowDialog())
        End Using
        Assert.True(basMask.PF_SETMDBCHANGE(MdbName))
        Return dir
    End Function

    ' A detail field 品名 (F005, 明細) of three lines, with the line tables the field setting's job makes for it.
    Friend Sub LinesField()
        basOledb.PF_EXECUTENONQUERY("Insert Into SMMask (F_No, F_Name, F_Type, F_Leng, F_Ime, F_Section, F_Overlap, F_Dnp) Values (5, '品名', '文字列', 20, 'ひらがな', False, False, True)", 0, False)
        basOledb.PF_EXECUTENONQUERY("Update SSSetting Set DBLTABLE_LINE = 3", 0, False)
        For Each t In {"DMDataLines", "DHDataLines"}
            basOledb.PF_EXECUTENONQUERY("Create Table " & t & " (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, " & If(t = "DHDataLines", "W_No INTEGER, ", "") & "D_No INTEGER, L_No INTEGER, F005 NVARCHAR(20) NULL)", 0, False)
        Next
        Assert.True(basMask.PF_SETMDBCHANGE(MdbName))
    End Sub

    ' The column of a new field ("F006 INTEGER") in each table that holds the records' fields.
    Friend Sub FieldColumn(column As String)
        For Each t In {"DMData", "DHData", "DYData", "DigitData"}
            basOledb.PF_EXECUTENONQUERY("Alter Table " & t & " Add Column " & column, 0, False)
        Next
    End Sub

    ' Text typed into a card field and the field left, as the card's own events see it.
    Friend Sub Typed(c As Control, text As String)
        c.Focus()
        c.Text = text
        GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ' An item of a layout designer pressed with the left button and released with the mouse moved by the given size.
    Friend Sub Press(item As Control, move As Drawing.Size)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(item, {e})
        Cursor.Position += move
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(item, {e})
    End Sub

    ' The field table dRDropFieldSet hands on for the columns 郵便番号 (kind 2), 住所1 (3) and 氏名 (9).
    Friend Function FieldTable() As DataTable
        Dim tbl As New DataTable()
        For Each c In {"ItemNam:S", "keyNo:I", "BarCode:B", "Digit:I", "KeisyoSet:B", "KeisyoString:S", "MailNoAdd:B", "FieldCheck:B", "PostalNormal:B", "AddressWide:S"}
            tbl.Columns.Add(c.Split(":"c)(0), If(c.EndsWith("S"), GetType(String), If(c.EndsWith("I"), GetType(Integer), GetType(Boolean))))
        Next
        For Each f In {"郵便番号:2", "住所1:3", "氏名:9"}
            tbl.Rows.Add(f.Split(":"c)(0), CInt(f.Split(":"c)(1)), False, 0, False, "", False, True, False, "Nothing")
        Next
        Return tbl
    End Function

    ' A window without the named handlers ("Event:Handler").
    Friend Sub Detach(frm As Form, ParamArray handlers() As String)
        For Each h In handlers
            Dim ev = GetType(Form).GetEvent(h.Split(":"c)(0))
            ev.RemoveEventHandler(frm, [Delegate].CreateDelegate(ev.EventHandlerType, frm, h.Split(":"c)(1)))
        Next
    End Sub

    ' The main window shown as the program has it after its start, without its start and exit handlers (licence,
    ' settings, backup), for which OpenNew stands; and, where asked, the main menu that a closing screen shows again,
    ' without its start (drop handling, database preparation).
    Friend Sub ShowMain(Optional menuStart As Boolean = True)
        Dim main As Form = SyreVex.My.MyProject.Forms.FMMain
        Detach(main, "Load:FMMain_Load", "FormClosing:FMMain_FormClosing", "Shown:FMMain_Shown")
        MeasureScreen()     ' as FMMain_Shown does (the print previews failed unmeasured, their boxes shown on each repaint)
        If Not menuStart Then Detach(SyreVex.My.MyProject.Forms.FMMenu, "Load:FMMenu_Load", "Shown:FMMain_Shown", "Activated:FMMenu_Activated")
        main.Show()
    End Sub

    ' Every open window disposed, the main window last, after the closed screens' own messages: a screen closing shows
    ' the menu again, which would otherwise make a new main window with its start.
    Friend Sub CloseAll()
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot SyreVex.My.MyProject.Forms.FMMain).ToArray()
            f.Dispose()
        Next
        Application.DoEvents()
        SyreVex.My.MyProject.Forms.FMMain.Dispose()
    End Sub

    ' The dialogs a test's hand has worked on, for the test to dispose.
    Friend ReadOnly Handled As New List(Of Form)

    ' When a dialog of type T is shown (where asked, once it is the active window), the test's hand on it (once).
    Friend Sub OnDialog(Of T As Form)(hand As Action(Of T), Optional active As Boolean = False)
        Dim tm As New Timer With {.Interval = 150}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                If f Is Nothing OrElse Not f.Visible OrElse (active AndAlso Form.ActiveForm IsNot f) Then Return
                                tm.Dispose()
                                Handled.Add(f)
                                hand(f)
                            End Sub
        tm.Start()
    End Sub

    ' The selection screen (MS0201) as FMMenu.SRetSelect opens it, with every record selected (登録番号 1 or more).
    Friend Function SelectAll() As FRSelectBox
        BasConst.PD_SYORI.sMenuRet = "MS0201"
        BasConst.PD_SYORI.sPreviousMenu = "MS0201"
        GetType(FMMenu).GetMethod("SRetSelect", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(SyreVex.My.MyProject.Forms.FMMenu, Nothing)
        Application.DoEvents()
        Dim fr = SyreVex.My.MyProject.Forms.FRSelectBox
        CType(fr.Controls("comboField1"), ComboBox).SelectedItem = "登録番号"
        fr.Controls("textWhere1").Text = "1"
        CType(fr.Controls("comboWhere1"), ComboBox).Text = "以上"
        fr.buttonRun.PerformClick()
        Return fr
    End Function

    ' The screen's pixel size as FMMain_Shown measures it (the designers and print previews size their pages with it).
    Friend Sub MeasureScreen()
        BasConst.PD_SIZE_DPIX = 96 : BasConst.PD_SIZE_DPIY = 96
        BasConst.PD_PIXELSMM_X = 25.4F / 96 : BasConst.PD_PIXELSMM_Y = 25.4F / 96
    End Sub

    ' The pages cups-pdf writes (in ~/PDF, or in its ANONYMOUS folder for a job without a user).
    Friend Function Pages() As String()
        Return {Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"), "/var/spool/cups-pdf/ANONYMOUS"} _
            .Where(AddressOf Directory.Exists).SelectMany(Function(d) Directory.GetFiles(d, "*.pdf")).ToArray()
    End Function

    ' The text of the first page written since the pages before that holds the text (waited for up to 30 s), else the
    ' last page's text.
    Friend Function Printed(before As String(), text As String) As String
        Dim found As String = ""
        For i = 1 To 100
            Threading.Thread.Sleep(300)
            For Each page In Pages().Except(before)
                Using p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pdftotext", """" & page & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    found = p.StandardOutput.ReadToEnd()
                End Using
                If found.Contains(text) Then Return found
            Next
        Next
        Return found
    End Function

    ' The function-strip item (in FMMain.FncMenu) with the job's tag, clicked.
    Friend Sub Click(tag As String)
        For Each it As ToolStripMenuItem In SyreVex.My.MyProject.Forms.FMMain.FncMenu.Items
            If it.Name = tag Then it.PerformClick() : Application.DoEvents() : Return
            For Each s As ToolStripItem In it.DropDownItems
                If s.Name = tag Then s.PerformClick() : Application.DoEvents() : Return
            Next
        Next
        Throw New ArgumentException(tag & ": " & String.Join(",", SyreVex.My.MyProject.Forms.FMMain.FncMenu.Items.Cast(Of ToolStripItem)().Select(Function(x) x.Name)))
    End Sub

End Module
