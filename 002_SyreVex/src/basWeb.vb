' Network helpers that read the current time from a web page, test whether the program's server
' answers, and check whether a newer program version or newer ゆうパック code data is published. Every
' URL is read from the run-message XML through PF_GETXMLSELECTNODESINNERTEXT under
' DspMessage/FMMain/URL. The two update checks share one protocol: download a text, require it to
' start with "torbenor", split it on tabs, and compare field 1 with the local value. Failures are
' caught and turned into a fallback result, Now or False, sometimes after a message box.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Text
Imports System.IO
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports System.IO.Compression

Module basWeb
	''' <summary>
	''' Win32 wininet call; the flags argument is passed as 0 and only the Boolean result is used.
	''' </summary>
	Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef lpdwFlags As Integer, ByVal dwReserved As Integer) As Boolean
	''' <summary>
	''' Returns the time read from the configured TimeCheck page; it returns the local clock (Now)
	''' when offline, when the request fails, or when the text does not parse.
	''' </summary>
	Public Function PF_GETNTPTIME() As Date
		Dim objHttp As System.Net.WebClient
		Dim tmpString As String
		Dim blnConnect As Boolean
		Dim uri As Uri
		Dim ts As Date

		blnConnect = InternetGetConnectedState(0, 0)
		If blnConnect = True Then
			Try
				'URL設定
				uri = New Uri(PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "URL", "TimeCheck", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
				objHttp = New System.Net.WebClient
				tmpString = objHttp.DownloadString(uri)
				' After " JST" and line feeds are removed, the text must match weekday
				' abbreviation, month abbreviation, unpadded day, 24-hour time and four-digit
				' year, with invariant English names and single spaces between them; the parsed
				' Date carries no time zone.
				tmpString = tmpString.Replace(" JST", "").Replace(vbLf, "")
				objHttp.Dispose()
				ts = DateTime.ParseExact(tmpString, "ddd MMM d HH':'mm':'ss yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo, System.Globalization.DateTimeStyles.None)
				Return ts
			Catch ex As Exception
				Return Now
			End Try
		Else
			Return Now
		End If

	End Function

	''' <summary>
	''' Returns True only when a HEAD request to the SystemCheck URL gets a response; the wininet
	''' connection state is only written to the console and does not change the result.
	''' </summary>
	Function PF_WEBCHECK() As Boolean
		Dim blnConnect As Boolean
		
		Try : blnConnect = InternetGetConnectedState(0, 0) : Catch ex As DllNotFoundException : End Try ' no wininet.dll outside Windows
		If blnConnect = True Then
			Console.WriteLine("インターネットに接続されています。")
		Else
			Console.WriteLine("インターネットに接続されていません。")
		End If
		
		' The reachability test asks the program's own update address (TorbenorRun.xml), not an outside site.
		Dim site As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "URL", "SystemCheck")

		Dim request As System.Net.WebRequest = Nothing
		Dim response As System.Net.WebResponse = Nothing
		Try
			' HttpWebRequestオブジェクトの作成
			request = System.Net.WebRequest.Create(site)
			'HEADメソッドを指定
			request.Method = "HEAD"

			'サーバーからの応答を受信するためのHttpWebResponseを取得
			response = request.GetResponse()


			Return True
		Catch
			If response IsNot Nothing Then
				response.Close()
			End If
			Return False
		End Try
	End Function
	''' <summary>
	''' 自動更新チェック
	''' </summary>
	''' <remarks>自動更新がある場合、True</remarks>
	Public Function PF_UPDATECHECK() As Boolean
		Dim objHttp As System.Net.WebClient
		Dim fileHttp As FileVersionInfo
		Dim uri As Uri
		Dim strURL As String
		Dim aryHttp As String()
		Dim ary As String()
		Dim ary2 As String()
		Dim strCheck As String
		Dim strNow As String

		' Returns False without any network access when checking is switched off or Today is
		' before sUpdateNext.
		If PD_SYSTEM_SETTING.sUpdateCheck = False Then
			'自動更新チェック無し
			Return False
		End If

		'自動更新チェック日付になっているか？
		If Today < PD_SYSTEM_SETTING.sUpdateNext Then
			'更新対象外
			Return False
		End If

		Try
			' プログラムの現在のバージョン情報を取得する
			fileHttp = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)  '「Console.WriteLine(fileHttp.FileVersion)」で表示される。

			aryHttp = Nothing
			'URL設定
			strURL = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "URL", "SystemCheck", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
			' A missing URL shows the URLNothing message and skips the check.
			If Nothing = strURL Then
				PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("URLNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
				Return False
			End If
			uri = New Uri(strURL)
			Try
				objHttp = New System.Net.WebClient
				strCheck = objHttp.DownloadString(uri)
				' The response must begin with "torbenor", case-insensitive. A response under 8
				' characters throws and shows the UpdateCheckOut message.
				If Not "torbenor" = strCheck.Substring(0, 8).ToLower Then
					Return False
				End If
				aryHttp = strCheck.Split(vbTab)
				objHttp.Dispose()
			Catch ex As Exception
				Console.WriteLine("PF_UPDATECHECK:" & ex.Message)
				PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("UpdateCheckOut"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
				Return False
			End Try

			ary = aryHttp(1).Split(".")
			ary2 = fileHttp.FileVersion.Split(".")
			strNow = Integer.Parse(ary(0)).ToString("000") & Integer.Parse(ary(1)).ToString("000") & Integer.Parse(ary(2)).ToString("000") & Integer.Parse(ary(3)).ToString("000")
			strCheck = Integer.Parse(ary2(0)).ToString("000") & Integer.Parse(ary2(1)).ToString("000") & Integer.Parse(ary2(2)).ToString("000") & Integer.Parse(ary2(3)).ToString("000")

			If strNow > strCheck Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try

	End Function
	''' <summary>
	''' ゆうパックコード更新チェック。更新対象の場合はTrueを返す
	''' </summary>
	''' <returns>更新対象True</returns>
	Public Function PF_UPDATEYBCHECK(Optional bolManual As Boolean = False, Optional ByRef dtmWeb As Date = Nothing) As Boolean
		Dim dtmLocal As Date
		Dim sqlCommand As OleDbCommand
		Dim dbConnectionLocal As OleDbConnection
		Dim aryHttp As String()
		Dim objHttp As System.Net.WebClient
		Dim uri As Uri
		Dim strURL As String
		Dim strCheck As String


		' With bolManual True, the enabled flag and the next-check date are skipped, so the check
		' runs at once.
		If bolManual = False Then
			If PD_SYSTEM_SETTING.sYbcodeCheck = False Then
				'自動更新チェック無し
				Return False
			End If

			'自動更新チェック日付になっているか？
			If Today < PD_SYSTEM_SETTING.sYbcodeNext Then
				'更新対象外
				Return False
			End If
		End If
		Try
			' Ybcodeの最終更新日時
			dtmLocal = File.GetLastWriteTime(PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb")    'ファイルの最終更新タイムスタンプを取得
			dbConnectionLocal = New OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb")
			sqlCommand = New OleDbCommand
			sqlCommand.Connection = dbConnectionLocal
			dbConnectionLocal.Open()
			If PF_TABLEEXISTS("_Date", 3, dbConnectionLocal, True) = True Then
				'更新データ有（データ更新）
				PD_SQLWORK = "Select [_Up] From _Date"
				sqlCommand.CommandText = PD_SQLWORK
				dtmLocal = sqlCommand.ExecuteScalarAsync.Result
			Else
				'初期化
				PD_SQLWORK = "CREATE TABLE _Date (ID INTEGER IDENTITY(1,1) PRIMARY KEY,_Up DateTime)"
				sqlCommand.CommandText = PD_SQLWORK
				sqlCommand.ExecuteNonQuery()

				PD_SQLWORK = "Insert Into _Date (_Up) Values(?)"
				sqlCommand.CommandText = PD_SQLWORK
				sqlCommand.Parameters.Add("@Up", OleDbType.Date).Value = dtmLocal
				sqlCommand.ExecuteNonQuery()

			End If
			dbConnectionLocal.Close()
			sqlCommand.Dispose()
			dbConnectionLocal.Dispose()

			aryHttp = Nothing
			'URL設定
			strURL = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "URL", "YbcodeCheck", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
			If Nothing = strURL Then
				' After this message, End terminates the whole program, not only this check, when
				' the YbcodeCheck URL is missing.
				PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("URLNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
				End
			End If
			uri = New Uri(strURL)
			Try
				objHttp = New System.Net.WebClient
				strCheck = objHttp.DownloadString(uri)
				If Not "torbenor" = strCheck.Substring(0, 8).ToLower Then
					Return False
				End If
				aryHttp = strCheck.Split(vbTab)
				objHttp.Dispose()
			Catch ex As Exception
				Console.WriteLine("PF_UPDATEYBCHECK:" & ex.Message)
				PF_XMLMSGBOX(PD_SYSTEM_SETTING.sRunMessageXML, "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("YbCodeCheckOut"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
				Return False
			End Try
			' Field 1 and the local date formatted as yyyy/MM/dd are compared as strings, which
			' orders them by date only when both use the same zero-padded year-month-day form;
			' True means the web data is newer.
			If aryHttp(1).ToString > dtmLocal.ToString("yyyy/MM/dd") Then
				Return True
			End If
			' dtmWeb is set from field 1 only when the web date is not newer; on the True path the
			' caller's value stays as it was.
			dtmWeb = aryHttp(1).ToString
			Return False

		Catch ex As Exception
			Return False
		End Try
	End Function
	''' <summary>
	''' Extracts a fixed archive into a fixed folder, reading entry names as Shift_JIS, and then
	''' shows OK; an existing file in the target makes ExtractToDirectory throw, and nothing here
	''' catches it.
	''' </summary>
	Sub PS_ZIP()
		Dim sourceDirectoryName As String = "C:\VS2013\ZIP\201705021830_APNet.zip"
		Dim destinationDirectoryName As String = "C:\VS2013\ZIP"
		ZipFile.ExtractToDirectory(sourceDirectoryName, destinationDirectoryName, System.Text.Encoding.GetEncoding("shift_jis"))

		MsgBox("OK")
	End Sub


End Module
