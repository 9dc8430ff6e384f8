Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Diagnostics.Eventing.Reader
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Configuration
Imports App.Strings

Namespace SellaVik
	Partial Public Class Utils

		''' <summary>
		''' Setting this runs the text through decryptAES and keeps the result in dbPassword, which
		''' ConnectDB uses only when WinAuth is False. A value that fails to decrypt leaves
		''' dbPassword as "".
		''' </summary>
		Public Shared WriteOnly Property Passw() As String
			Set(ByVal value As String)
				dbPassword = decryptAES(value)
			End Set
		End Property

		Public Shared servName As String = StringTable.DecodeStringAt14272Len26()
		Public Shared LogFile As String = StringTable.DecodeStringAt12290Len10()
		Public Shared myEventLogFile As String
		Public Shared myServName As String
		''' <summary>
		''' Holds the event id of the last entry LogError wrote, and SaveEventCount saves it to the
		''' config file. At 65000 LogError exports and clears the log. A negative value stops both
		''' counting and saving.
		''' </summary>
		Public Shared eventCount As Integer = 0

		''' <summary>
		''' This is the folder prefix for the config file that SaveEventCount opens and for the
		''' export folder that LogError creates.
		''' </summary>
		Public Shared Path1 As String
		''' <summary>
		''' CreateApiConfig copies the BC fields into each API settings object when it is called.
		''' ConnectDB reads server, database and login.
		''' </summary>
		Public Shared profName, server, database, login, BCcomp, BCtenant, BCinstance, BCapiGroup, lineInsSort, BcSkuLocation, BCclientID, BCclientSecret, defTransitCode As String
		Public Shared WinAuth, useTransferOrder, incLineDisc, combdisc As Boolean
		Public Shared counter, line_inc, cleanupDays As Integer
		Public Shared verbose As Boolean
		Public Shared doctypePDAnum As ArrayList


		''' <summary>
		''' The key and IV are the UTF-8 bytes of two StringTable strings, and the input must be
		''' Base64 ciphertext. Any failure returns "", so a caller cannot tell a failed decryption
		''' from empty plaintext: bad Base64, wrong padding, or a key or IV of the wrong size.
		''' </summary>
		Public Shared Function decryptAES(ByVal data As String) As String
			Try
				Dim crypto As New AesManaged
				Using crypto
					crypto.Key = Encoding.UTF8.GetBytes(StringTable.DecodeStringAt12084Len32())
					crypto.IV = Encoding.UTF8.GetBytes(StringTable.DecodeStringAt11090Len32())
					Dim bytesToDecrypt() As Byte = Convert.FromBase64String(data)
					Dim trans As ICryptoTransform = crypto.CreateDecryptor(crypto.Key, crypto.IV)
					Using memStream As New MemoryStream(bytesToDecrypt)
						Using cryptoStream As New CryptoStream(memStream, trans, CryptoStreamMode.Read)
							Using streamReader As New StreamReader(cryptoStream)
								Return streamReader.ReadToEnd()
							End Using
						End Using
					End Using
				End Using
			Catch ex As Exception
				Return ""
			End Try
		End Function

		''' <summary>
		''' The three outputs are cleared first, so on failure callers see "" in each of them. The
		''' decrypted text is split on a StringTable separator, and field 0 is skipped. Fields 1 to
		''' 3 become mydata, machineId and mydate. If there are fewer than four fields, the index
		''' throws, and the Catch returns False.
		''' </summary>
		Public Shared Function Decrypt(ByVal data As String, ByRef mydata As String, ByRef machineId As String, ByRef mydate As String) As Boolean
			Try
				machineId = ""
				mydata = ""
				mydate = ""

				Dim key As New Encryption.Data(StringTable.DecodeStringAt10296Len52())
				Dim iv As New Encryption.Data(StringTable.DecodeStringAt6456Len32())
				Dim aes As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, False)
				aes.Key = key

				Dim base64Encrypted As New Encryption.Data

				base64Encrypted.Base64 = data

				Dim myParams() As String = Split(aes.Decrypt(base64Encrypted, iv).Text, StringTable.DecodeStringAt5108Len2())

				If myParams.Length = 0 Then Return False

				mydata = myParams(1)
				machineId = myParams(2)
				' FormatDate with only withTime set writes the date as yyyy-MM-ddTHH:mm:ss,
				' whatever form the decrypted text used.
				mydate = FormatDate(myParams(3), True, False)

				Return True

			Catch
				Return False
			End Try
		End Function


		''' <summary>
		''' Each character code is XORed with the array length, in place, so the caller's array is
		''' changed too. Running it twice gives back the input. For example, with a length of 3, "A"
		''' (65) becomes 65 Xor 3 = 66, "B".
		''' </summary>
		Public Shared Function Decode(ByVal pssw() As Char) As String
			Dim i, j As Integer

			For i = 0 To pssw.Length - 1
				j = Asc(pssw(i))
				j = j Xor pssw.Length
				pssw(i) = Chr(j)
			Next
			Return New String(pssw)
		End Function


		''' <summary>
		''' Gives Nothing when the text is not valid JSON and when the value is not an array,
		''' because the cast fails and the Catch handles it. A missing property yields Nothing
		''' without an exception.
		''' </summary>
		Friend Shared Function LoadJsonArray(c As String) As JArray
			Try
				Dim jsonData = JsonConvert.DeserializeObject(c)
				Return jsonData(StringTable.DecodeStringAt2418Len10())
			Catch ex As Exception
				LoadJsonArray = Nothing
			End Try
		End Function

		''' <summary>
		''' When endpoint is "", apiEndpoint keeps the default that ApiConnectionSettings gives it.
		''' SetQueryString can change it later.
		''' </summary>
		Friend Shared Function CreateApiConfig(ByVal endpoint As String) As ApiRecords.ApiConnectionSettings
			Dim oParams As New ApiRecords.ApiConnectionSettings With {
				.ClientId = BCclientID,
				.ClientSecret = BCclientSecret,
				.companyId = BCcomp,
				.tenantId = BCtenant,
				.instanceName = BCinstance,
				.apiGroup = BCapiGroup
			}
			If endpoint <> "" Then
				oParams.apiEndpoint = endpoint
			End If
			Return oParams
		End Function

		''' <summary>
		''' Everything runs under one named lock from LockManager, so the counter, the rotation and
		''' the config write stay in step across threads. categ is cast to EventLogEntryType, where
		''' 1 is Error, 2 is Warning and 4 is Information. Failures in the event-log part are
		''' swallowed, so the SQL part still runs.
		''' </summary>
		Public Shared Sub LogError(ByVal msg As String, ByVal categ As Integer, Optional ByVal toSQL As Boolean = False, Optional ByVal doc As String = "", Optional ByVal erpno As String = "", Optional ByVal success As Integer = 1, Optional ByVal user As String = "", Optional ByVal doctype As String = "", Optional ByVal xml As String = "")
			SyncLock LockManager.GetLock(StringTable.DecodeStringAt2400Len16())
				Try
					' The limit keeps the event id below 65535, the largest id WriteEntry accepts.
					' Reaching it exports the log and then clears it.
					If eventCount >= 65000 Then
						Dim fileName As String = Path1 & StringTable.DecodeStringAt2160Len18()

						If Not System.IO.Directory.Exists(fileName) Then
							System.IO.Directory.CreateDirectory(fileName)
						End If

						Dim logSession As New EventLogSession()

						' The export name includes FormatDate(Now, True, True), which is
						' yyyyMMdd_HHmmss. Exports made in different seconds therefore get
						' different files.
						logSession.ExportLogAndMessages(myEventLogFile, PathType.LogName, StringTable.DecodeStringAt12106Len2(), fileName & StringTable.DecodeStringAt1748Len2() & myEventLogFile & StringTable.DecodeStringAt742Len2() & FormatDate(Now, True, True) & StringTable.DecodeStringAt1168Len10())
						logSession.ClearLog(myEventLogFile)
						eventCount = 1
					End If

					If eventCount >= 0 Then
						eventCount = eventCount + 1

						' The count is saved after every entry, so after a restart numbering
						' carries on from the saved value.
						SaveEventCount()

					End If

					EventLog.WriteEntry(myServName & StringTable.DecodeStringAt742Len14(), msg, CType(categ, EventLogEntryType), eventCount)
				Catch ex As Exception
				End Try

				' ConnectDB ends the process when it cannot connect, so the Nothing check only
				' matters if it returns normally.
				If toSQL Then
					Dim conn As SqlConnection = ConnectDB()
					Try
						If conn Is Nothing Then Return
						Using cmd As New SqlCommand(StringTable.DecodeStringAt52012Len306(), conn)

							cmd.Parameters.Add(StringTable.DecodeStringAt2992Len8(), SqlDbType.NVarChar)
							cmd.Parameters(StringTable.DecodeStringAt2992Len8()).Value = doc
							cmd.Parameters.Add(StringTable.DecodeStringAt16598Len8(), SqlDbType.NVarChar)
							cmd.Parameters(StringTable.DecodeStringAt16598Len8()).Value = erpno
							cmd.Parameters.Add(StringTable.DecodeStringAt52242Len16(), SqlDbType.Int)
							cmd.Parameters(StringTable.DecodeStringAt52242Len16()).Value = success
							cmd.Parameters.Add(StringTable.DecodeStringAt3028Len10(), SqlDbType.NVarChar) : cmd.Parameters(StringTable.DecodeStringAt3028Len10()).Value = user
							cmd.Parameters.Add(StringTable.DecodeStringAt51824Len8(), SqlDbType.NVarChar) : cmd.Parameters(StringTable.DecodeStringAt51824Len8()).Value = msg
							cmd.Parameters.Add(StringTable.DecodeStringAt51398Len16(), SqlDbType.NVarChar) : cmd.Parameters(StringTable.DecodeStringAt51398Len16()).Value = doctype
							cmd.Parameters.Add(StringTable.DecodeStringAt50918Len8(), SqlDbType.NVarChar) : cmd.Parameters(StringTable.DecodeStringAt50918Len8()).Value = xml
							cmd.ExecuteNonQuery()
						End Using

					Catch ex As Exception
						' Passing toSQL False writes the insert failure only to the event log,
						' which stops a repeating chain of failing inserts. SyncLock lets the same
						' thread enter again, so this nested call does not deadlock.
						LogError(StringTable.DecodeStringAt50712Len80() & ex.Message, 1, False)
					End Try


					conn.Close()
				End If
			End SyncLock

		End Sub

		''' <summary>
		''' Builds the connection string into the shared aString from WinAuth, server, database,
		''' login and dbPassword. It opens the connection and hands it to the caller, who must close
		''' it. On any failure it logs and ends the process with exit code 1, and the Return after
		''' Environment.Exit is not reached.
		''' </summary>
		Public Shared Function ConnectDB() As SqlConnection

			Try

				If WinAuth Then
					aString = StringTable.DecodeStringAt47272Len168() + server + StringTable.DecodeStringAt41776Len90() + database
				Else
					aString = StringTable.DecodeStringAt41194Len110() + login + StringTable.DecodeStringAt38328Len20() + dbPassword + StringTable.DecodeStringAt44180Len26() + server + StringTable.DecodeStringAt41776Len90() + database
				End If

				Dim conn As SqlConnection = New SqlConnection(aString)
				conn.Open()

				Return conn

			Catch ex As Exception
				LogError(ex.Message + Environment.NewLine + StringTable.DecodeStringAt36268Len202() + Environment.NewLine + StringTable.DecodeStringAt31482Len84(), 1, False)
				Environment.Exit(1)
				Return Nothing
			End Try

		End Function

		''' <summary>
		''' Sets the counter key in the config file under Path1, adding it when it is missing.
		''' Errors are swallowed, so a failed write never stops logging. It is only called inside
		''' LogError's lock.
		''' </summary>
		Private Shared Sub SaveEventCount()
			Try
				Dim configMap As New ExeConfigurationFileMap()
				configMap.ExeConfigFilename = Path1 & StringTable.DecodeStringAt28850Len36()
				Dim config As System.Configuration.Configuration = ConfigurationManager.OpenMappedExeConfiguration(configMap, ConfigurationUserLevel.None)
				If config.AppSettings.Settings(StringTable.DecodeStringAt27850Len20()) IsNot Nothing Then
					config.AppSettings.Settings(StringTable.DecodeStringAt27850Len20()).Value = CStr(eventCount)
				Else
					config.AppSettings.Settings.Add(StringTable.DecodeStringAt27850Len20(), CStr(eventCount))
				End If
				config.Save(ConfigurationSaveMode.Modified)
			Catch ex As Exception
			End Try
		End Sub

		''' <summary>
		''' Returns True when the query finds no row or when the first row's checked column is 0.
		''' Any error also returns True. conn must already be open. Single quotes in docno, user and
		''' doctype are doubled before they go into the SQL text.
		''' </summary>
		Public Shared Function NoLines(ByVal docno As String, ByVal doctype As String, ByVal user As String, ByVal table As String, ByVal conn As SqlConnection) As Boolean
			Try
				Dim statusField As String
				Dim ds As DataSet
				' Only this one table name picks the other status column. HandAppsStatus also maps
				' a second table name to it.
				Select Case table
					Case StringTable.DecodeStringAt27072Len26()
						statusField = StringTable.DecodeStringAt24736Len18()
					Case Else
						statusField = StringTable.DecodeStringAt41610Len14()
				End Select
				ds = New DataSet
				Dim da As New SqlDataAdapter(StringTable.DecodeStringAt24326Len74() & table & StringTable.DecodeStringAt13316Len30() & Replace(docno, "'", "''") & StringTable.DecodeStringAt40758Len32() & Replace(user, "'", "''") & StringTable.DecodeStringAt21614Len12() & statusField & StringTable.DecodeStringAt12328Len4() & Replace(doctype, "'", "''") & StringTable.DecodeStringAt3094Len2(), conn)
				da.Fill(ds, table)
				da.Dispose()
				Return ds.Tables(0).Rows.Count = 0 OrElse ds.Tables(0).Rows(0)(StringTable.DecodeStringAt20726Len12()) = 0
			Catch ex As Exception
				Return True
			End Try
		End Function

		''' <summary>
		''' With ERPdoc set, the statement also carries ERPdoc and the current time as
		''' yyyy-MM-ddTHH:mm:ss. Without ERPdoc and with status_only False, it also logs an Error to
		''' both the event log and SQL, with success set to 0. A failed update is logged only to the
		''' event log.
		''' </summary>
		Public Shared Sub HandAppsStatus(ByVal ERPdoc As String, ByVal docno As String, ByVal doctype As String, ByVal user As String, ByVal status As String, ByVal table As String, ByVal status_only As Boolean, ByVal conn As SqlConnection)
			Dim sql, statusField As String
			Select Case table
				Case StringTable.DecodeStringAt27072Len26(), StringTable.DecodeStringAt18808Len24()
					statusField = StringTable.DecodeStringAt24736Len18()
				Case Else
					statusField = StringTable.DecodeStringAt41610Len14()
			End Select
			Try
				If ERPdoc <> "" Then
					sql = StringTable.DecodeStringAt3128Len14() & table & StringTable.DecodeStringAt15672Len32() & Replace(ERPdoc, "'", "''") & StringTable.DecodeStringAt40332Len30() & FormatDate(Now, True, False) & StringTable.DecodeStringAt14386Len28() & Replace(status, "'", "''") & StringTable.DecodeStringAt13314Len32() & Replace(docno, "'", "''") & StringTable.DecodeStringAt21614Len12() & statusField & StringTable.DecodeStringAt12328Len4() & Replace(doctype, "'", "''") & StringTable.DecodeStringAt40758Len32() & Replace(user, "'", "''") & StringTable.DecodeStringAt3094Len2()
				Else
					sql = StringTable.DecodeStringAt3128Len14() & table & StringTable.DecodeStringAt12300Len32() & Replace(status, "'", "''") & StringTable.DecodeStringAt13314Len32() & Replace(docno, "'", "''") & StringTable.DecodeStringAt21614Len12() & statusField & StringTable.DecodeStringAt12328Len4() & Replace(doctype, "'", "''") & StringTable.DecodeStringAt40758Len32() & Replace(user, "'", "''") & StringTable.DecodeStringAt3094Len2()
					If Not status_only Then
						LogError(StringTable.DecodeStringAt11332Len32() & doctype & StringTable.DecodeStringAt10746Len32() & docno & StringTable.DecodeStringAt62Len4() & statusField & StringTable.DecodeStringAt2208Len2() & doctype & StringTable.DecodeStringAt9046Len16() & table & StringTable.DecodeStringAt5298Len4(), 1, True, docno, ERPdoc, 0, user, doctype)
					End If
				End If
				Dim cmd As New SqlCommand(sql, conn)
				cmd.ExecuteNonQuery()
				cmd.Dispose()
			Catch ex As Exception
				LogError(StringTable.DecodeStringAt8250Len64() & status & StringTable.DecodeStringAt12332Len16() & docno & StringTable.DecodeStringAt62Len4() & statusField & StringTable.DecodeStringAt2208Len2() & doctype & StringTable.DecodeStringAt3648Len22() & user & StringTable.DecodeStringAt9046Len16() & table & StringTable.DecodeStringAt5298Len4(), 1, False)
			End Try
		End Sub

		''' <summary>
		''' Only the first row is read. When the attempts value is above 0, a Warning is logged. The
		''' result is True from 5 upward, so 4 gives False and 5 gives True. No row gives False. Any
		''' error is logged and gives True, so the document is treated as having reached the limit.
		''' </summary>
		Public Shared Function AttemptLimitReached(ByVal docno As String, ByVal user As String, ByVal conn As SqlConnection) As Boolean
			Try
				Using cmd As New SqlCommand(StringTable.DecodeStringAt2880Len248(), conn)
					cmd.Parameters.Add(StringTable.DecodeStringAt2992Len8(), SqlDbType.NVarChar) : cmd.Parameters(StringTable.DecodeStringAt2992Len8()).Value = docno
					cmd.Parameters.Add(StringTable.DecodeStringAt3028Len10(), SqlDbType.NVarChar) : cmd.Parameters(StringTable.DecodeStringAt3028Len10()).Value = user
					Using reader As SqlDataReader = cmd.ExecuteReader()
						If reader.HasRows Then
							reader.Read()
							Dim attempts As Integer = CInt(reader(StringTable.DecodeStringAt2928Len6()))
							If attempts > 0 Then
								LogError(docno & StringTable.DecodeStringAt20536Len66() & attempts & StringTable.DecodeStringAt54472Len18(), 2, False)
							End If
							Return attempts >= 5
						End If
						Return False
					End Using
				End Using
			Catch ex As Exception
				LogError(docno & StringTable.DecodeStringAt40674Len84(), 1, False)
				Return True
			End Try
		End Function


		''' <summary>
		''' Formats a date (a Date, a date text, Nothing or DBNull) as text: with the time when withTime,
		''' in a file-name safe form when forFileName, in UTC with a Z for an OData filter when forOData,
		''' and otherwise in the ISO form SQL Server reads, always with the invariant culture. Nothing or DBNull gives "".
		''' </summary>
		Public Shared Function FormatDate(ByVal value As Object, ByVal withTime As Boolean, ByVal forFileName As Boolean, Optional ByVal forOData As Boolean = False) As String
			If value Is Nothing OrElse IsDBNull(value) Then Return ""
			' CDate parses text using the current culture, while the output always uses the
			' invariant culture.
			Dim d As Date = CDate(value)
			Dim culture = Globalization.CultureInfo.InvariantCulture
			If forFileName Then Return d.ToString(If(withTime, "yyyyMMdd_HHmmss", "yyyyMMdd"), culture)
			' forOData only changes the result when withTime is also set; date-only requests fall
			' through to yyyy-MM-dd. forFileName takes precedence over forOData.
			If forOData AndAlso withTime Then Return d.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ", culture)
			Return d.ToString(If(withTime, "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd"), culture)
		End Function

		''' <summary>
		''' Sets the page query of a request. A query that begins with "$" goes after the entity part of
		''' apiEndpoint (up to its first "?" or "&amp;"), so a filter in the endpoint is sent only once; any
		''' other query begins with its own entity and replaces apiEndpoint whole; "" leaves the entity.
		''' </summary>
		Friend Shared Sub SetQueryString(ByVal settings As ApiRecords.ApiConnectionSettings, ByVal query As String)
			' For example, "items?$filter=x" gives the entity "items". The query "$top=10" then
			' makes "items?$top=10", "" makes "items", and "vendors" makes "vendors".
			Dim entity As String = settings.apiEndpoint.Split("?"c, "&"c)(0)
			If query <> "" AndAlso Not query.StartsWith("$") Then
				settings.apiEndpoint = query
			Else
				settings.apiEndpoint = If(query = "", entity, entity & "?" & query)
			End If
		End Sub

		Private Shared dbPassword As String
		''' <summary>
		''' Each ConnectDB call overwrites this one shared field.
		''' </summary>
		Private Shared aString As String
		Private Shared lockObject1 As New Object

	End Class

End Namespace
