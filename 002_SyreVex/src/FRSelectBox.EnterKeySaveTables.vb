' Makes the Enter key move focus like Tab on this form, and checks whether the application's data
' connection holds five save tables. ProcessDialogKey intercepts Enter before normal dialog-key
' handling. F_SAVETABLEEXISTS reads the table list through the shared PD_connection_DATA
' connection, which it opens when closed and closes again before filtering the list.
Option Strict On

Imports System.Globalization                        '和暦に必要なid
Imports System.Drawing.Drawing2D                    'グラデーションで必要なid
Imports System.Data.SqlClient                       'データベース関連のid
Imports System.Drawing.Printing                    'プリンター関連のid
Partial Public Class FRSelectBox
    Inherits System.Windows.Forms.Form

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip


    ' Enterキー押下でTabキーと同じ動作をする
    <System.Security.Permissions.UIPermission(System.Security.Permissions.SecurityAction.Demand, Window:=System.Security.Permissions.UIPermissionWindow.AllWindows)>
    Protected Overrides Function ProcessDialogKey( _
            ByVal keyData As Keys) As Boolean

        ' フォーカスがButtonコントロール上にある場合、通常のキー処理を行う
        ' （ButtonコントロールのEnterキー動作を有効にするため）
        If TypeOf Me.ActiveControl Is Button Then
            Return MyBase.ProcessDialogKey(keyData)
        End If

        ' Masking with KeyCode strips the modifier bits, so plain Enter and Shift+Enter qualify,
        ' while Ctrl+Enter or Alt+Enter fall through to the base handler. For Shift+Enter the
        ' forward argument becomes False, so focus moves to the previous control.
        If (keyData And Keys.KeyCode) = Keys.Enter AndAlso (keyData And (Keys.Control Or Keys.Alt)) = Keys.None Then
            ' 入力された文字がEnterキーの場合、Tabキーの処理をさせる
            Me.ProcessTabKey(Not ((keyData And Keys.Shift) = Keys.Shift))
            ' Enterキーの動作が行われたことを示す
            Return True
        End If

        ' Every other key keeps the base form's default handling.
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    '**** F_SAVETABLEEXISTS ****
    'SAVEテーブルの存在チェック

    Private Function F_SAVETABLEEXISTS() As Boolean


        'スキーマテーブルへのコネクション有無チェック
        'コネクションがある場合は一覧にチェック
        Dim DT_SHEMA As New DataTable
        Dim DV_SHEMA As New DataView


        'スキーマテーブルのアプリケーションデータへのコネクション有無チェック
        'コネクションがあり、中にSAVEテーブルがある場合
        If PD_connection_DATA.ConnectionString = Nothing Then                               'コネクション紐づけがない場合
            ' In Visual Basic an empty string also equals Nothing, so a blank connection string
            ' reports no save tables without touching the database.
            Return False
        End If


        ' Only a closed connection is opened here.
        If PD_connection_DATA.State = ConnectionState.Closed Then                                                'コネクションが閉じられている場合
            PD_connection_DATA.Open()
        End If

        ' The fourth restriction limits the schema rows to ordinary tables, leaving out views and
        ' system tables.
        DT_SHEMA = PD_connection_DATA.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables,
                                                          New Object() {Nothing, Nothing, Nothing, "TABLE"})
        ' The connection is closed here even if it was already open on entry, so callers cannot
        ' rely on it staying open after this call.
        PD_connection_DATA.Close()

        DV_SHEMA = DT_SHEMA.DefaultView                                                     'ビューにデータを代入
        With DV_SHEMA
            ' Each RowFilter assignment replaces the previous one, so Count reflects only the
            ' table name just filtered, and the nested checks stop at the first missing table.
            .RowFilter = "Table_Name='Save_DWData'"                                 'ビューから条件で一覧表へのデータの代入
            If .Count = 0 Then                                                              'データが無い場合
                F_SAVETABLEEXISTS = False                                                   'NGを戻す
            Else
                .RowFilter = "Table_Name='Save_MailData'"                               'ビューから条件で一覧表へのデータの代入
                If .Count = 0 Then                                                          'データが無い場合
                    F_SAVETABLEEXISTS = False                                               'NGを戻す
                Else
                    .RowFilter = "Table_Name='Save_MailDataSort'"                               'ビューから条件で一覧表へのデータの代入
                    If .Count = 0 Then                                                          'データが無い場合
                        F_SAVETABLEEXISTS = False                                               'NGを戻す
                    Else
                        .RowFilter = "Table_Name='Save_MailTotal'"                               'ビューから条件で一覧表へのデータの代入
                        If .Count = 0 Then                                                          'データが無い場合
                            F_SAVETABLEEXISTS = False                                               'NGを戻す
                        Else
                            .RowFilter = "Table_Name='Save_MailTotalSort'"                               'ビューから条件で一覧表へのデータの代入
                            If .Count = 0 Then                                                          'データが無い場合
                                F_SAVETABLEEXISTS = False                                               'NGを戻す
                            Else
                                ' Reached only when all five tables were found: Save_DWData,
                                ' Save_MailData, Save_MailDataSort, Save_MailTotal and
                                ' Save_MailTotalSort.
                                F_SAVETABLEEXISTS = True                                                'SAVEテーブルがあった場合
                            End If
                        End If
                    End If
                End If
            End If
        End With

        DV_SHEMA.Dispose()                                                                  'ビューの解除
        DT_SHEMA.Dispose()                                                                  'テーブルの解除

        ' The function name serves as the result variable, set in exactly one branch above before
        ' being returned.
        Return F_SAVETABLEEXISTS                                                            '結果を戻して終了

    End Function


End Class
