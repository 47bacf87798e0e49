Imports Microsoft.Data.SqlClient
Imports System.Data.OleDb
Imports System.Transactions
Imports System.Data.Linq
Imports SqlElementName
Module basTask
	''' <summary>
	''' [印刷形式マスタメニューデータセット処理]
	''' </summary>
	Public Function PT_PRINTMENU(ByRef prmGrid As DataGridView, ByVal prmSyori As String, ByVal prmNNS As String) As Integer
		Dim sqlAdapter As OleDbDataAdapter

		' Only the exact string "List" selects PLTable; any other value, including an empty one,
		' falls through to PPTable, and both queries order rows by FormNo.
		If prmSyori = "List" Then
			PD_SQLWORK = "Select * From PLTable Order By FormNo"
		Else
			PD_SQLWORK = "Select * From PPTable Order By FormNo"
		End If
		' SQLコマンド作成
		sqlAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
		' A new DataTable is created on each call, so the shared field and the bound grid never
		' keep rows from an earlier fill.
		PD_DATATABLE_PRINTMENU = New DataTable
		'データセットの生成
		sqlAdapter.Fill(PD_DATATABLE_PRINTMENU)
		' バインド
		prmGrid.DataSource = PD_DATATABLE_PRINTMENU
		Console.WriteLine("DrPrintMenu,ListData,End," & Now.ToString("HH:mm:ss:fff"))

		'印刷マスタメニュー荷主一覧取得
		Console.WriteLine("DrPrintMenu,荷主,Start," & Now.ToString("HH:mm:ss:fff"))
		Call PS_PRINTNNSGET(prmNNS)
		Console.WriteLine("DrPrintMenu,荷主,End," & Now.ToString("HH:mm:ss:fff"))

		' PT_PRINTMENU is never assigned in this body, so the Integer default of 0 is returned.
		Return PT_PRINTMENU
	End Function

End Module
