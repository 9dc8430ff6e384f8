' Pulls ship-to address records and payment terms from a paged web API and writes them into the
' SQL database, with one public refresh method for each record kind. Both methods take the same
' path: hold a keyed lock, open a connection, and choose a full reload or an incremental run from
' lastSyncd and filter. They then fetch every page with a bearer token from the shared AuthToken
' and upsert all rows inside one transaction. After the commit they raise the two update events
' with the still-open connection. A failure while fetching is logged and returns before the
' transaction starts, so a partial fetch writes nothing.
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports App.Strings
Imports Newtonsoft.Json

Namespace SellaVik
Partial Public Class Service1

#Region "Refresh"

    ''' <summary>
    ''' Refreshes ship-to records. A missing lastSyncd or any non-empty filter makes this a full
    ''' reload: two preparation commands run, and rows start with the insert query. Otherwise
    ''' lastSyncd is sent to the API, and rows start with the update query and fall back to insert.
    ''' Errors are logged rather than thrown, so the caller gets no signal that a run failed.
    ''' </summary>
    Public Sub RefreshShipTos(lastSyncd As DateTime?, filter As String)
        ' Every run of this method waits on the object LockManager returns for this key, so two
        ' ship-to refreshes never overlap. The fetch, the writes and the event handlers all run
        ' while the lock is held.
        SyncLock LockManager.GetLock(StringTable.ReadAt56782Length28())
            Dim syncOffline = False
            Dim lastSyncText = ""

            Try
                Dim query As String
                Dim insertQuery As String
                Dim updateQuery As String

                ' A Nothing from ConnectDB is logged and ends the run. No Close is needed here
                ' because there is no connection yet.
                Dim Connection As SqlConnection = Utils.ConnectDB()
                If Connection Is Nothing Then
                    Utils.LogError(StringTable.DecodeStringAt46684Len66(), 1, False, "", "", 1, "", "", "")
                    Return
                End If

                ' Setting syncOffline here decides three things later: whether the preparation
                ' commands run, which query each row starts with, and that no date text goes into
                ' the request.
                If Not lastSyncd.HasValue OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    syncOffline = True
                    If Utils.verbose Then Utils.LogError(StringTable.ReadAt55770Length90(), 4, False, "", "", 1, "", "", "")
                Else
                    ' lastSyncText carries the formatted lastSyncd into both the config below and
                    ' every page's query string.
                    lastSyncText = StringTable.DecodeStringAt15992Len58() & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                ' The filter is joined using one of two fixed texts, chosen by whether
                ' lastSyncText already holds something. IIf builds both texts before it picks one,
                ' which does no harm here because both are plain concatenations.
                If filter <> "" Then lastSyncText = CStr(lastSyncText & IIf(lastSyncText <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter))

                Try
                    Try
                        ' The config receives lastSyncText when it is created, and the loop below
                        ' also rewrites its query string on every page.
                        Dim apiSettings As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(StringTable.ReadAt52672Length74() & lastSyncText)
                        Using client As New HttpClient()
                            ' Each blocking GetAsync call may take up to three minutes before it
                            ' is cancelled. A timeout then arrives in the Catch below like any
                            ' other request failure.
                            client.Timeout = TimeSpan.FromMinutes(3)

                            Dim Response As HttpResponseMessage = Nothing

                            ' CheckAuthToken must run before AuthToken is read, because the header
                            ' below takes its AccessToken. A Nothing token ends the run with no
                            ' log entry from this method, and the Finally still closes the
                            ' connection.
                            CheckAuthToken(apiSettings)

                            If AuthToken Is Nothing Then Return

                            ' The authorization header and the Accept type are set once on the
                            ' client and go with every page request.
                            client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)

                            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))

                            Dim RequestUri As Uri
                            ' Results collects every page. Its Count is both the position sent
                            ' with the next request and the value the loop's stop test checks.
                            Dim Results As New List(Of ApiRecords.CustomerCard)
                            Dim ResponseContent As String
                            Dim PageResults As New List(Of ApiRecords.CustomerCard)

                            ' Worked case with a PageSize of 100: a first page of 100 rows gives
                            ' Count 100, and 100 Mod 100 = 0, so another page is requested with
                            ' 100 passed in. A second page of 37 gives Count 137, which is not a
                            ' multiple of 100, so the loop ends. Had the second page been empty,
                            ' Exit Do would have ended it at 100.
                            Do
                                ' The query string is rebuilt from PageSize, the rows gathered so
                                ' far and lastSyncText, so only the position changes between
                                ' pages.
                                Utils.SetQueryString(apiSettings, StringTable.ReadAt52672Length86() & PageSize & StringTable.DecodeStringAt31140Len14() & Results.Count & lastSyncText)

                                RequestUri = New Uri(apiSettings.getURI(""))

                                Try
                                    ' .Result blocks this thread until the request finishes and
                                    ' wraps any failure in an AggregateException. That is why the
                                    ' handler checks InnerException and uses GetBaseException to
                                    ' reach the underlying message.
                                    Response = client.GetAsync(RequestUri).Result

                                Catch ex As Exception
                                    ' Every request failure is logged and ends the run before
                                    ' anything is written, leaving the last-sync mark where it was.
                                    ' A failure whose outer and inner messages match both texts has
                                    ' an entry of its own.
                                    If ex.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                        Utils.LogError(StringTable.ReadAt43258Length118(), 1, False, "", "", 1, "", "", "")
                                    Else
                                        Utils.LogError(StringTable.ReadAt45418Length24() & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                    End If

                                    Return
                                End Try

                                If Response.IsSuccessStatusCode Then
                                    ResponseContent = Response.Content.ReadAsStringAsync().Result

                                    Try
                                        If ResponseContent <> "" Then
                                            ' The result of LoadJsonArray is turned back into text
                                            ' and mapped by Json.NET onto a list of CustomerCard.
                                            PageResults = JsonConvert.DeserializeObject(Of List(Of ApiRecords.CustomerCard))(Utils.LoadJsonArray(ResponseContent).ToString())

                                            ' An empty page means the previous page was exactly
                                            ' full and nothing remains, so the fetch is complete
                                            ' and writing begins.
                                            If PageResults.Count > 0 Then
                                                Results.AddRange(PageResults)
                                            Else
                                                Exit Do
                                            End If
                                        End If

                                        ' Continue Do jumps straight to the Loop While test. An
                                        ' empty body goes on to the log below, and a body that fails
                                        ' to parse is logged; either ends the run.
                                        If ResponseContent <> "" Then Continue Do

                                    Catch ex As Exception
                                        Utils.LogError(StringTable.ReadAt45418Length24() & ex.Message, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End Try
                                End If

                                ' This is reached for a non-success status or an empty body. The
                                ' run ends here with no rows written and no sync recorded.
                                Utils.LogError(StringTable.ReadAt45418Length24() & Response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Return
                            Loop While Results.Count > 0 AndAlso Results.Count Mod PageSize = 0

                            ' At level 4 this logs how many rows were fetched; it is written only
                            ' in verbose mode.
                            If Utils.verbose Then Utils.LogError(Results.Count & StringTable.ReadAt58092Length76(), 4, False, "", "", 1, "", "", "")

                            ' All writes share this transaction. If an exception escapes the
                            ' per-row handler, the Using disposes the transaction uncommitted and
                            ' SQL Server rolls it back. A row whose error is logged and skipped is
                            ' simply left out of an otherwise committed run.
                            Using Transaction As SqlTransaction = Connection.BeginTransaction()

                                ' A full reload first runs a fixed command inside the transaction.
                                ' It then runs a second command whose failure is ignored, so the
                                ' reload continues without it.
                                If syncOffline Then
                                    Using cmd As New SqlCommand(StringTable.ReadAt42936Length50(), Connection)
                                        cmd.Transaction = Transaction
                                        cmd.ExecuteNonQuery()
                                    End Using

                                    Try
                                        Using cmdIdx As New SqlCommand(StringTable.ReadAt41984Length180(), Connection)
                                            cmdIdx.Transaction = Transaction
                                            cmdIdx.ExecuteNonQuery()
                                        End Using

                                    Catch ex As Exception
                                    End Try
                                End If

                                ' With no rows, only the preparation and the commit happen, and
                                ' the events are still raised.
                                If Results.Count > 0 Then
                                    insertQuery = StringTable.ReadAt36956Length822()
                                    updateQuery = StringTable.ReadAt9476Length780()

                                    ' A full reload starts with the insert text and an incremental
                                    ' run with the update text. Any row can switch the command to
                                    ' the other text further down.
                                    If syncOffline Then
                                        query = insertQuery
                                    Else
                                        query = updateQuery
                                    End If

                                    ' The parameters are added once and reused for every row. Each
                                    ' pass sets all 17 values, so nothing carries over from the
                                    ' previous record.
                                    Using cmdUpsertShipTos As New SqlCommand(query, Connection)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.DecodeStringAt2818Len10(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt10242Length14(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadNameParameter(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9580Length12(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9620Length12(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9658Length10(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9696Length12(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9732Length8(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9766Length10(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9804Length12(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9846Length8(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9882Length12(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9924Length18(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt9974Length20(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.DecodeStringAt438Len20(), SqlDbType.DateTime)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt10108Length14(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Parameters.Add(StringTable.ReadAt10148Length22(), SqlDbType.NVarChar)
                                        cmdUpsertShipTos.Transaction = Transaction

                                        For I As Integer = 0 To Results.Count - 1

                                            ' CustomerNo, Code and SystemModifiedAt are passed as
                                            ' given. Every other text field maps Nothing to
                                            ' DBNull.Value, because ADO.NET treats a parameter
                                            ' whose Value is Nothing as not supplied, and the
                                            ' command would then fail.
                                            cmdUpsertShipTos.Parameters(StringTable.DecodeStringAt2818Len10()).Value = Results(I).CustomerNo
                                            cmdUpsertShipTos.Parameters(StringTable.ReadAt10242Length14()).Value = Results(I).Code

                                            If Results(I).Name IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadNameParameter()).Value = Results(I).Name
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadNameParameter()).Value = DBNull.Value
                                            End If

                                            If Results(I).Address IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9580Length12()).Value = Results(I).Address
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9580Length12()).Value = DBNull.Value
                                            End If

                                            If Results(I).Address2 IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9620Length12()).Value = Results(I).Address2
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9620Length12()).Value = DBNull.Value
                                            End If

                                            If Results(I).City IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9658Length10()).Value = Results(I).City
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9658Length10()).Value = DBNull.Value
                                            End If

                                            If Results(I).County IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9696Length12()).Value = Results(I).County
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9696Length12()).Value = DBNull.Value
                                            End If

                                            If Results(I).PostCode IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9732Length8()).Value = Results(I).PostCode
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9732Length8()).Value = DBNull.Value
                                            End If

                                            If Results(I).PhoneNo IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9804Length12()).Value = Results(I).PhoneNo
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9804Length12()).Value = DBNull.Value
                                            End If

                                            If Results(I).FaxNo IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9846Length8()).Value = Results(I).FaxNo
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9846Length8()).Value = DBNull.Value
                                            End If

                                            If Results(I).Contact IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9766Length10()).Value = Results(I).Contact
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9766Length10()).Value = DBNull.Value
                                            End If

                                            If Results(I).Email IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9882Length12()).Value = Results(I).Email
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9882Length12()).Value = DBNull.Value
                                            End If

                                            If Results(I).ShipmentMethodCode IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9924Length18()).Value = Results(I).ShipmentMethodCode
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9924Length18()).Value = DBNull.Value
                                            End If

                                            If Results(I).ShippingAgentCode IsNot Nothing Then
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9974Length20()).Value = Results(I).ShippingAgentCode
                                            Else
                                                cmdUpsertShipTos.Parameters(StringTable.ReadAt9974Length20()).Value = DBNull.Value
                                            End If

                                            cmdUpsertShipTos.Parameters(StringTable.DecodeStringAt438Len20()).Value = Results(I).SystemModifiedAt

                                            ' For each row, a lookup keyed on its CustomerNo
                                            ' copies two columns of the first matching row into
                                            ' the last two parameters, or DBNull.Value when
                                            ' nothing matches. The Using closes the reader before
                                            ' the upsert runs, because a connection without
                                            ' multiple active result sets cannot run another
                                            ' command while a reader is open.
                                            Using cmdCheck As New SqlCommand(StringTable.ReadAt45020Length238(), Connection)
                                                cmdCheck.Transaction = Transaction
                                                cmdCheck.Parameters.Add(StringTable.DecodeStringAt2818Len10(), SqlDbType.NVarChar)
                                                cmdCheck.Parameters(StringTable.DecodeStringAt2818Len10()).Value = Results(I).CustomerNo

                                                Using rdrCheck As SqlDataReader = cmdCheck.ExecuteReader()
                                                    If rdrCheck.HasRows AndAlso rdrCheck.Read() Then
                                                        cmdUpsertShipTos.Parameters(StringTable.ReadAt10148Length22()).Value = rdrCheck(StringTable.ReadAt10126Length20())
                                                        cmdUpsertShipTos.Parameters(StringTable.ReadAt10108Length14()).Value = rdrCheck(StringTable.ReadAt10086Length20())
                                                    Else
                                                        cmdUpsertShipTos.Parameters(StringTable.ReadAt10148Length22()).Value = DBNull.Value
                                                        cmdUpsertShipTos.Parameters(StringTable.ReadAt10108Length14()).Value = DBNull.Value
                                                    End If
                                                End Using
                                            End Using

                                            ' If the update touches no row, the record is new, so
                                            ' the same parameter values are run again with the
                                            ' insert text. The new CommandText stays on the
                                            ' command, so later rows also start with insert.
                                            Try
                                                Dim RowsAffected As Integer = cmdUpsertShipTos.ExecuteNonQuery()
                                                If RowsAffected = 0 Then
                                                    cmdUpsertShipTos.CommandText = insertQuery
                                                    cmdUpsertShipTos.ExecuteNonQuery()
                                                End If

                                            Catch ex As Exception
                                                ' The Catch also covers a failed first update. An
                                                ' error whose message contains the given text is
                                                ' retried as an update, and that text stays in place
                                                ' for later rows. If the retry throws, the exception
                                                ' leaves the loop and the transaction rolls back.
                                                ' Any other error is logged and the loop moves to
                                                ' the next row.
                                                If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                    cmdUpsertShipTos.CommandText = updateQuery
                                                    cmdUpsertShipTos.ExecuteNonQuery()
                                                Else
                                                    Utils.LogError(StringTable.ReadAt42472Length24() & ex.Message, 1, False, "", "", 1, "", "", "")
                                                End If
                                            End Try
                                        Next

                                    End Using

                                End If

                                ' Commit happens only after every row has been tried, so rows are
                                ' never visible part-way through a run.
                                Transaction.Commit()

                                ' The first event is raised after Commit but still inside the
                                ' transaction's Using, with the same open connection. Its handlers
                                ' run on this thread while the lock is held.
                                RaiseEvent updateDatabaseToShopify(StringTable.ReadAt9490Length20(), Connection)

                                If Utils.verbose Then Utils.LogError(StringTable.ReadAt32238Length62(), 4, False, "", "", 1, "", "", "")

                            End Using

                        End Using

                        ' The second event follows once the HttpClient is disposed. The connection
                        ' is still open here because the Finally that closes it comes later.
                        ' Neither event is raised when the run returned early.
                        RaiseEvent updateDatabaseFromShopify(StringTable.ReadAt9490Length20(), Connection)

                    Catch ex As Exception
                        ' Failures from the write phase, from a retried update or from event
                        ' handlers are logged here and not rethrown.
                        Utils.LogError(StringTable.ReadAt30546Length24() & ex.Message, 1, False, "", "", 1, "", "", "")
                    End Try

                Finally
                    ' This runs on every exit from the inner Try, each Return included, so the
                    ' connection is closed before the lock is released.
                    Connection.Close()
                End Try

            Catch ex As Exception
                ' Catches what escapes the inner blocks, such as a failure in ConnectDB itself or
                ' in Close.
                Utils.LogError(StringTable.ReadAt29400Length24() & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try

        End SyncLock

    End Sub

    ''' <summary>
    ''' Follows the same flow as RefreshShipTos for PaymentTerm records, under its own lock key and
    ''' with its own log and query texts. Each row carries only an Id, a Code and a DisplayName, and
    ''' no lookup runs before the upsert.
    ''' </summary>
    Public Sub RefreshPaymentTerms(lastSyncd As DateTime?, filter As String)
        SyncLock LockManager.GetLock(StringTable.ReadAt28924Length38())
            Dim syncOffline = False
            Dim lastSyncText = ""

            Try
                Dim query As String
                Dim insertQuery As String
                Dim updateQuery As String

                Dim Connection As SqlConnection = Utils.ConnectDB()
                If Connection Is Nothing Then
                    Utils.LogError(StringTable.DecodeStringAt46684Len66(), 1, False, "", "", 1, "", "", "")
                    Return
                End If

                ' As for ship-tos, a missing lastSyncd or any filter forces a full reload.
                ' Otherwise the formatted date is appended to this method's own prefix.
                If Not lastSyncd.HasValue OrElse IsDBNull(lastSyncd) OrElse filter <> "" Then
                    syncOffline = True
                    If Utils.verbose Then Utils.LogError(StringTable.ReadAt27870Length92(), 4, False, "", "", 1, "", "", "")
                Else
                    lastSyncText = StringTable.DecodeStringAt42552Len66() & Utils.FormatDate(lastSyncd, True, False, True)
                End If

                If filter <> "" Then lastSyncText = CStr(lastSyncText & IIf(lastSyncText <> "", StringTable.DecodeStringAt5230Len10() & filter, StringTable.DecodeStringAt2192Len18() & filter))

                Try
                    Try
                        Dim apiSettings As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(StringTable.ReadAt21830Length62() & lastSyncText)

                        ' The query string is set to empty once before the client is built. The
                        ' loop then sets it again on every page.
                        Utils.SetQueryString(apiSettings, "")

                        Using client As New HttpClient()
                            client.Timeout = TimeSpan.FromMinutes(3)

                            Dim Response As HttpResponseMessage = Nothing

                            ' AuthToken is the same shared token the ship-to refresh uses, checked
                            ' again here before its AccessToken is read.
                            CheckAuthToken(apiSettings)

                            If AuthToken Is Nothing Then Return

                            client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)

                            client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))

                            Dim RequestUri As Uri
                            Dim Results As New List(Of ApiRecords.PaymentTerm)
                            Dim ResponseContent As String
                            Dim PageResults As New List(Of ApiRecords.PaymentTerm)

                            Do
                                ' Worked case with a PageSize of 50 and 120 terms: pages of 50, 50
                                ' and 20 give Counts of 50, 100 and 120. The third Count fails the
                                ' Mod test, so the loop stops after three requests.
                                Utils.SetQueryString(apiSettings, StringTable.ReadAt21830Length74() & PageSize & StringTable.DecodeStringAt31140Len14() & Results.Count & lastSyncText)

                                RequestUri = New Uri(apiSettings.getURI(""))

                                Try
                                    Response = client.GetAsync(RequestUri).Result

                                Catch ex As Exception
                                    ' As for ship-tos, a failure matching both texts gets its own
                                    ' fixed log entry. Any other failure logs the innermost
                                    ' exception's message.
                                    If ex.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                        Utils.LogError(StringTable.ReadAt17032Length104(), 1, False, "", "", 1, "", "", "")
                                    Else
                                        Utils.LogError(StringTable.ReadAt14226Length22() & ex.GetBaseException().Message, 1, False, "", "", 1, "", "", "")
                                    End If

                                    Return
                                End Try

                                If Response.IsSuccessStatusCode Then
                                    ResponseContent = Response.Content.ReadAsStringAsync().Result

                                    Try
                                        If ResponseContent <> "" Then
                                            ' The body goes through LoadJsonArray and is then
                                            ' mapped onto a list of PaymentTerm. A parse failure
                                            ' is logged in the Catch below and ends the run.
                                            PageResults = JsonConvert.DeserializeObject(Of List(Of ApiRecords.PaymentTerm))(Utils.LoadJsonArray(ResponseContent).ToString())

                                            If PageResults.Count > 0 Then
                                                Results.AddRange(PageResults)
                                            Else
                                                ' An empty page ends the fetch and starts the write
                                                ' phase.
                                                Exit Do
                                            End If
                                        End If

                                        If ResponseContent <> "" Then Continue Do

                                    Catch ex As Exception
                                        Utils.LogError(StringTable.ReadAt14226Length22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                        Return
                                    End Try
                                End If

                                ' This is reached for a non-success status or an empty body, and
                                ' it ends the run with nothing written.
                                Utils.LogError(StringTable.ReadAt14226Length22() & Response.ReasonPhrase, 1, False, "", "", 1, "", "", "")
                                Return
                            Loop While Results.Count > 0 AndAlso Results.Count Mod PageSize = 0

                            If Utils.verbose Then Utils.LogError(Results.Count & StringTable.ReadAt12788Length78(), 4, False, "", "", 1, "", "", "")

                            Using Transaction As SqlTransaction = Connection.BeginTransaction()

                                ' A full reload runs this method's own preparation command, then a
                                ' second command whose failure is ignored.
                                If syncOffline Then
                                    Using cmd As New SqlCommand(StringTable.ReadAt10870Length52(), Connection)
                                        cmd.Transaction = Transaction
                                        cmd.ExecuteNonQuery()
                                    End Using

                                    Try
                                        Using cmdIdx As New SqlCommand(StringTable.ReadAt8832Length182(), Connection)
                                            cmdIdx.Transaction = Transaction
                                            cmdIdx.ExecuteNonQuery()
                                        End Using

                                    Catch ex As Exception
                                    End Try
                                End If

                                ' With no terms, only the preparation and the commit run, and both
                                ' events are still raised.
                                If Results.Count > 0 Then
                                    insertQuery = StringTable.ReadAt1830Length188()
                                    updateQuery = StringTable.ReadAt31944Length134()

                                    If syncOffline Then
                                        query = insertQuery
                                    Else
                                        query = updateQuery
                                    End If

                                    ' Three parameters are reused for every row. Id is typed as a
                                    ' uniqueidentifier, and each pass sets all three values.
                                    Using cmdUpsertPaymentTerms As New SqlCommand(query, Connection)
                                        cmdUpsertPaymentTerms.Parameters.Add(StringTable.ReadAt1986Length16(), SqlDbType.NVarChar)
                                        cmdUpsertPaymentTerms.Parameters.Add(StringTable.DecodeStringAt1048Len10(), SqlDbType.NVarChar)
                                        cmdUpsertPaymentTerms.Parameters.Add(StringTable.DecodeStringAt1516Len10(), SqlDbType.UniqueIdentifier)
                                        cmdUpsertPaymentTerms.Transaction = Transaction

                                        For I As Integer = 0 To Results.Count - 1
                                            ' Id and Code are passed as given, and only
                                            ' DisplayName maps Nothing to DBNull.Value.
                                            cmdUpsertPaymentTerms.Parameters(StringTable.DecodeStringAt1516Len10()).Value = Results(I).Id
                                            cmdUpsertPaymentTerms.Parameters(StringTable.ReadAt1986Length16()).Value = Results(I).Code

                                            If Results(I).DisplayName IsNot Nothing Then
                                                cmdUpsertPaymentTerms.Parameters(StringTable.DecodeStringAt1048Len10()).Value = Results(I).DisplayName
                                            Else
                                                cmdUpsertPaymentTerms.Parameters(StringTable.DecodeStringAt1048Len10()).Value = DBNull.Value
                                            End If

                                            ' If the update touches no row, the same values are
                                            ' run again as an insert. The changed CommandText
                                            ' stays on the command for later rows.
                                            Try
                                                Dim RowsAffected As Integer = cmdUpsertPaymentTerms.ExecuteNonQuery()
                                                If RowsAffected = 0 Then
                                                    cmdUpsertPaymentTerms.CommandText = insertQuery
                                                    cmdUpsertPaymentTerms.ExecuteNonQuery()
                                                End If

                                            Catch ex As Exception
                                                ' A matching error message switches the command to
                                                ' the update text and retries. If that retry throws,
                                                ' the transaction rolls back through the outer
                                                ' Catch. Any other error is logged and the row is
                                                ' skipped.
                                                If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                    cmdUpsertPaymentTerms.CommandText = updateQuery
                                                    cmdUpsertPaymentTerms.ExecuteNonQuery()
                                                Else
                                                    Utils.LogError(StringTable.ReadAt53004Length22() & ex.Message, 1, False, "", "", 1, "", "", "")
                                                End If
                                            End Try
                                        Next

                                    End Using

                                End If

                                ' The commit covers every term written in this run.
                                Transaction.Commit()

                                ' As for ship-tos, the first event is raised after Commit with the
                                ' open connection, while the lock is still held.
                                RaiseEvent updateDatabaseToShopify(StringTable.ReadAt1854Length22(), Connection)

                                If Utils.verbose Then Utils.LogError(StringTable.ReadAt51274Length64(), 4, False, "", "", 1, "", "", "")

                            End Using

                        End Using

                        ' The second event is raised once the HttpClient is gone and before the
                        ' Finally closes the connection.
                        RaiseEvent updateDatabaseFromShopify(StringTable.ReadAt1854Length22(), Connection)

                    Catch ex As Exception
                        ' Failures from writes, retries or event handlers are logged here and not
                        ' rethrown.
                        Utils.LogError(StringTable.ReadAt49900Length22() & ex.Message, 1, False, "", "", 1, "", "", "")
                    End Try

                Finally
                    ' Closes the connection on every exit from the inner Try, including each early
                    ' Return.
                    Connection.Close()
                End Try

            Catch ex As Exception
                ' Catches what escapes the inner blocks, such as a failure in ConnectDB or in
                ' Close.
                Utils.LogError(StringTable.ReadAt35182Length22() & ex.Message, 1, False, "", "", 1, "", "", "")
            End Try

        End SyncLock

    End Sub

#End Region

End Class
End Namespace
