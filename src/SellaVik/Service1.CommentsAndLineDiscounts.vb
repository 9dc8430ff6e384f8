' Pulls comment lines and sales line discounts from a paged web API and writes them into SQL
' Server, one method per record kind, both built the same way. Each method takes a named lock,
' opens a connection and builds the extra query text. That text holds either a modified-since
' condition or, for a full refresh, only an optional filter. It then requests pages with a bearer
' token until a short or empty page arrives. Only after every page is held does it open a
' transaction, run two fixed statements first on a full refresh, and update or insert each record
' through one reused parameterised command. A failed request, empty body or parse error returns
' before the database is touched, and a commit is followed by the two change events.
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports App.Strings
Imports SellaVik.Utils

Namespace SellaVik
    Partial Public Class Service1

        ''' <summary>
        ''' Fetches comment records modified after lastSyncd and adds them to the database.
        ''' </summary>
        Public Sub RefreshComments(ByVal lastSyncd As DateTime?, ByVal filter As String)
            ' Callers that get the lock for the same key from LockManager wait for one another, so
            ' this fetch-and-write body runs one call at a time for that key.
            SyncLock LockManager.GetLock(StringTable.DecodeStringAt55628Len30())
                ' fullRefresh decides two things: whether the fixed statements run before writing,
                ' and whether each row starts with the insert query or the update query.
                Dim fullRefresh As Boolean = False
                ' qryStr gathers the extra query text. It holds a modified-since condition, a
                ' filter clause, or nothing.
                Dim qryStr As String = ""
                Try
                    Dim query, insquery, updquery As String
                    ' ConnectDB can return Nothing. That case is logged and the method ends before
                    ' any API call is made.
                    Dim connection As SqlConnection = Utils.ConnectDB()
                    If connection Is Nothing Then
                        Utils.LogError(StringTable.DecodeStringAt46684Len66(), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                        Return
                    End If

                    'If lastSyncd is Nothing or a filter is set then do a full refresh, else filter on modified date.
                    If Not lastSyncd.HasValue OrElse IsNothing(lastSyncd) OrElse filter <> "" Then
                        ' A missing lastSyncd or any nonempty filter means the whole set is read
                        ' again. With a filter the date condition is never added, so a filtered
                        ' run always acts as a full refresh.
                        fullRefresh = True
                        If Utils.verbose Then Utils.LogError(StringTable.DecodeStringAt14414Len86(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                    Else
                        ' For an incremental run, the fixed condition text is followed by
                        ' lastSyncd formatted by Utils.FormatDate, so only records changed since
                        ' the last sync are asked for.
                        qryStr = String.Concat(StringTable.DecodeStringAt15992Len58(), Utils.FormatDate(lastSyncd, True, False, True))
                    End If

                    ' A nonempty filter always sets fullRefresh above, so qryStr is still empty
                    ' whenever this runs, and the second fixed prefix is the one taken. The first
                    ' prefix would only apply if qryStr already held text.
                    If filter <> "" Then qryStr = qryStr & IIf(qryStr <> "", String.Concat(StringTable.DecodeStringAt5230Len10(), filter), String.Concat(StringTable.DecodeStringAt2192Len18(), filter))

                    Try
                        Try
                            ' The API settings start from the base path plus qryStr. Inside the
                            ' loop, SetQueryString sets the query again for each page with the
                            ' paging values added.
                            Dim api As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(String.Concat(StringTable.DecodeStringAt9396Len68(), qryStr))
                            Using client As HttpClient = New HttpClient
                                ' A single page request may take up to three minutes. A timeout
                                ' surfaces as an exception in the catch below and ends the run.
                                client.Timeout = TimeSpan.FromMinutes(3)
                                Dim response As HttpResponseMessage = Nothing

                                'Fetch auth token and set bearer token for API connection requests
                                CheckAuthToken(api)
                                ' CheckAuthToken is expected to fill the shared AuthToken. When it
                                ' is still Nothing the method returns without logging here, and
                                ' the outer Finally closes the connection.
                                If AuthToken Is Nothing Then
                                    Return
                                End If
                                ' The headers are set once on the client, so every page request in
                                ' the loop reuses the same Authorization and Accept values.
                                client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))

                                Dim requestUri As Uri
                                ' comments accumulates every page. Its Count is both the offset
                                ' sent with the next request and the value the loop's exit test
                                ' checks.
                                Dim comments As New List(Of ApiRecords.CommentLine)
                                Dim content As String
                                Dim pageItems As New List(Of ApiRecords.CommentLine)
                                ' Pages are requested until one comes back short. With PageSize
                                ' 100, pages of 100, 100 and 37 give a total of 237, which leaves
                                ' a remainder of 37, so the loop stops. A remainder of zero means
                                ' the last page was full, so another page is requested.
                                Do
                                    ' The query carries PageSize and then the number of records
                                    ' already held, followed by qryStr. After two full pages of
                                    ' 100, the values sent are 100 and 200.
                                    Utils.SetQueryString(api, String.Concat(StringTable.DecodeStringAt9396Len80(), CStr(PageSize), StringTable.DecodeStringAt31140Len14(), CStr(comments.Count), qryStr))
                                    requestUri = New Uri(api.getURI(""))

                                    Try
                                        ' .Result blocks this thread until the response arrives. A
                                        ' failure arrives as an exception wrapping the underlying
                                        ' error, which is why the catch checks the inner exception
                                        ' and logs the base exception's message.
                                        response = client.GetAsync(requestUri).Result
                                    Catch ex As Exception
                                        ' A failure whose message and inner message both match the
                                        ' fixed texts has a log entry of its own. Every other request
                                        ' error is logged with its reason. Either way nothing
                                        ' fetched so far is written.
                                        If ex.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                            Utils.LogError(StringTable.DecodeStringAt4660Len112(), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                        Else
                                            Utils.LogError(String.Concat(StringTable.DecodeStringAt2098Len24(), ex.GetBaseException().Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                        End If
                                        Return
                                    End Try

                                    ' Only a success status leads to reading the body. Any other
                                    ' status logs ReasonPhrase and returns, so records from
                                    ' earlier pages are discarded.
                                    If response.IsSuccessStatusCode Then
                                        content = response.Content.ReadAsStringAsync().Result
                                        Try
                                            ' An empty body, or one that fails to parse, is logged
                                            ' and ends the run, as a non-success status does.
                                            If content <> "" Then
                                                ' The body passes through Utils.LoadJsonArray and
                                                ' back to text before Json.NET builds the typed list
                                                ' from it.
                                                pageItems = JsonConvert.DeserializeObject(Of List(Of ApiRecords.CommentLine))(Utils.LoadJsonArray(content).ToString())
                                                If pageItems.Count > 0 Then
                                                    comments.AddRange(pageItems)
                                                Else
                                                    ' An empty page also ends paging. This is what stops
                                                    ' the loop when the total is an exact multiple of
                                                    ' PageSize: 200 records with PageSize 100 need a
                                                    ' third request that comes back empty.
                                                    Exit Do
                                                End If
                                            Else
                                                Utils.LogError(String.Concat(StringTable.DecodeStringAt2098Len24(), response.ReasonPhrase), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                                Return
                                            End If
                                        Catch ex As Exception
                                            Utils.LogError(String.Concat(StringTable.DecodeStringAt2098Len24(), ex.Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                            Return
                                        End Try
                                    Else
                                        Utils.LogError(String.Concat(StringTable.DecodeStringAt2098Len24(), response.ReasonPhrase), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                        Return
                                    End If
                                Loop Until comments.Count = 0 OrElse comments.Count Mod PageSize <> 0

                                'Log count of records fetched if debug mode enabled.
                                If Utils.verbose Then Utils.LogError(String.Concat(CStr(comments.Count), StringTable.DecodeStringAt790Len78()), EventLogEntryType.Information, False, "", "", 1, "", "", "")

                                'Run in transaction: on success commit, else roll back.
                                Using _Transaction As SqlTransaction = connection.BeginTransaction()
                                    ' On a full refresh two fixed statements run inside the
                                    ' transaction before any record is written. If the first one
                                    ' throws, the error escapes and the transaction is disposed
                                    ' uncommitted. Any error from the second one is ignored and
                                    ' writing continues.
                                    If fullRefresh Then
                                        Using myCmd As New SqlCommand(StringTable.DecodeStringAt58168Len46(), connection)
                                            myCmd.Transaction = _Transaction
                                            myCmd.ExecuteNonQuery()
                                        End Using
                                        Try
                                            Using myCmd As New SqlCommand(StringTable.DecodeStringAt56854Len176(), connection)
                                                myCmd.Transaction = _Transaction
                                                myCmd.ExecuteNonQuery()
                                            End Using
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    ' With no records fetched, nothing is written. The transaction
                                    ' still commits, including any full-refresh statements, and
                                    ' both events are still raised.
                                    If comments.Count > 0 Then
                                        insquery = StringTable.DecodeStringAt53200Len316()
                                        updquery = StringTable.DecodeStringAt3762Len302()
                                        ' A full refresh starts every row with the insert query.
                                        ' An incremental run starts with the update query and
                                        ' falls back to insert when the update changes nothing.
                                        If fullRefresh Then query = insquery Else query = updquery

                                        Using myCmd As New SqlCommand(query, connection)
                                            ' Parameters are added once with fixed SQL types, and
                                            ' only their values change per row, so one command
                                            ' serves every record in the loop.
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt3980Len12(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt2818Len10(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt660Len10(), SqlDbType.Int)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt3818Len10(), SqlDbType.DateTime)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt3848Len10(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt438Len20(), SqlDbType.DateTime)
                                            'Loop thru list of comments data and create transaction in DB
                                            myCmd.Transaction = _Transaction

                                            For i As Integer = 0 To comments.Count - 1
                                                myCmd.Parameters(StringTable.DecodeStringAt3980Len12()).Value = comments(i).tableName
                                                myCmd.Parameters(StringTable.DecodeStringAt2818Len10()).Value = comments(i).DocumentNo
                                                myCmd.Parameters(StringTable.DecodeStringAt660Len10()).Value = comments(i).LineNo
                                                ' A DocumentDate equal to the fixed sentinel date
                                                ' parsed from text is stored as DBNull instead of as
                                                ' that date.
                                                If comments(i).DocumentDate = CDate(StringTable.DecodeStringAt47778Len16()) Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt3818Len10()).Value = DBNull.Value
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt3818Len10()).Value = comments(i).DocumentDate
                                                End If
                                                ' A Nothing value becomes DBNull.Value, because an
                                                ' ADO.NET parameter whose Value is Nothing is not
                                                ' sent as SQL NULL.
                                                If comments(i).Comment IsNot Nothing Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt3848Len10()).Value = comments(i).Comment
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt3848Len10()).Value = DBNull.Value
                                                End If
                                                ' This is the same sentinel test as for
                                                ' DocumentDate, applied to the modification time.
                                                If comments(i).systemModifiedAt = CDate(StringTable.DecodeStringAt47778Len16()) Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt438Len20()).Value = DBNull.Value
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt438Len20()).Value = comments(i).systemModifiedAt
                                                End If
                                                Try
                                                    'Execute query command, if no rows were updated then insert
                                                    If myCmd.ExecuteNonQuery() = 0 Then
                                                        myCmd.CommandText = insquery
                                                        myCmd.ExecuteNonQuery()
                                                    End If
                                                Catch ex As Exception
                                                    ' An error whose message contains the fixed text
                                                    ' leads to a retry of the same row with the update
                                                    ' query, and the command keeps that text for later
                                                    ' rows. Any other error is logged, and the loop
                                                    ' moves on to the next record. An error thrown by
                                                    ' the retry escapes the loop, and the transaction is
                                                    ' then disposed without commit.
                                                    If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                        myCmd.CommandText = updquery
                                                        myCmd.ExecuteNonQuery()
                                                    Else
                                                        Utils.LogError(String.Concat(StringTable.DecodeStringAt34742Len24(), ex.Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                                    End If
                                                End Try
                                            Next
                                        End Using
                                    End If
                                    ' Commit is reached only if no exception escaped the loop, and
                                    ' updateDatabaseToShopify is raised only after the data is committed.
                                    _Transaction.Commit()
                                    ' The connection is passed while it is still open. It is
                                    ' closed only in the Finally below, after both events have
                                    ' been raised.
                                    RaiseEvent updateDatabaseToShopify(StringTable.DecodeStringAt3776Len16(), connection) 'Notify of table update.
                                    If Utils.verbose Then Utils.LogError(StringTable.DecodeStringAt33684Len58(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                                End Using
                            End Using
                            ' This event is raised after the transaction and the HTTP client are
                            ' disposed. It fires only on a run that reached the commit, because
                            ' every early Return skips both events.
                            RaiseEvent updateDatabaseFromShopify(StringTable.DecodeStringAt3776Len16(), connection) 'Notify of transaction complete to reset systemversion.
                        Catch ex As Exception
                            ' Errors from building the API settings, from the body read, from the
                            ' transaction or from the writes are logged here. A transaction that
                            ' never committed has already been rolled back when it was disposed.
                            Utils.LogError(String.Concat(StringTable.DecodeStringAt32426Len24(), ex.Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                        End Try
                    Finally
                        ' This runs after every Return or error from the API stage onward, so the
                        ' connection is released even when nothing was written.
                        connection.Close()
                    End Try
                Catch ex As Exception
                    ' Catches errors from the steps before the inner Try, such as building the
                    ' query text, which the Finally that closes the connection does not cover.
                    Utils.LogError(String.Concat(StringTable.DecodeStringAt31874Len24(), ex.Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' Fetches Sales Line Discount records modified after lastSyncd and adds them to the database.
        ''' </summary>
        Public Sub RefreshSalesLineDiscount(ByVal lastSyncd As DateTime?, ByVal filter As String)
            ' This method takes its own lock key the same way RefreshComments does, so calls of
            ' this method that use the same key run one at a time.
            SyncLock LockManager.GetLock(StringTable.DecodeStringAt31320Len48())
                Dim fullRefresh As Boolean = False
                Dim qryStr As String = ""
                Try
                    Dim query, insquery, updquery As String
                    Dim connection As SqlConnection = Utils.ConnectDB()
                    If connection Is Nothing Then
                        Utils.LogError(StringTable.DecodeStringAt46684Len66(), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                        Return
                    End If

                    'If lastSyncd is Nothing or a filter is set then do a full refresh, else filter on modified date.
                    If Not lastSyncd.HasValue OrElse IsNothing(lastSyncd) OrElse filter <> "" Then
                        ' The rule is the same as in RefreshComments: a missing lastSyncd or any
                        ' filter forces a full refresh with no date condition.
                        fullRefresh = True
                        If Utils.verbose Then Utils.LogError(StringTable.DecodeStringAt29448Len92(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                    Else
                        ' For an incremental run, only records modified after lastSyncd are
                        ' requested, using the same fixed condition text and date format as the
                        ' comments fetch.
                        qryStr = String.Concat(StringTable.DecodeStringAt15992Len58(), Utils.FormatDate(lastSyncd, True, False, True))
                    End If

                    ' qryStr is empty whenever a filter is present, so the second fixed prefix is
                    ' the one used.
                    If filter <> "" Then qryStr = qryStr & IIf(qryStr <> "", String.Concat(StringTable.DecodeStringAt5230Len10(), filter), String.Concat(StringTable.DecodeStringAt2192Len18(), filter))

                    Try
                        Try
                            ' The base path here differs from the comments fetch, while the filter
                            ' and date text in qryStr are built the same way.
                            Dim api As ApiRecords.ApiConnectionSettings = Utils.CreateApiConfig(String.Concat(StringTable.DecodeStringAt22998Len80(), qryStr))
                            Using client As HttpClient = New HttpClient
                                client.Timeout = TimeSpan.FromMinutes(3)
                                Dim response As HttpResponseMessage = Nothing

                                'Fetch auth token and set bearer token for API connection requests
                                CheckAuthToken(api)
                                ' A missing token ends the run without logging here. The Finally
                                ' below still closes the connection.
                                If AuthToken Is Nothing Then
                                    Return
                                End If
                                client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue(StringTable.DecodeStringAt22456Len12(), AuthToken.AccessToken)
                                client.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue(StringTable.DecodeStringAt35654Len32()))

                                Dim requestUri As Uri
                                ' salesLineDiscount gathers every page. Its Count drives both the
                                ' offset sent with each request and the loop's exit test.
                                Dim salesLineDiscount As New List(Of ApiRecords.SalesLineDiscount)
                                Dim content As String
                                Dim pageItems As New List(Of ApiRecords.SalesLineDiscount)
                                Do
                                    ' The paging scheme is the same as for comments: PageSize,
                                    ' then the count already held, then qryStr.
                                    Utils.SetQueryString(api, String.Concat(StringTable.DecodeStringAt22998Len92(), CStr(PageSize), StringTable.DecodeStringAt31140Len14(), CStr(salesLineDiscount.Count), qryStr))
                                    requestUri = New Uri(api.getURI(""))

                                    Try
                                        response = client.GetAsync(requestUri).Result
                                    Catch ex As Exception
                                        ' This uses the same two-level message test as the
                                        ' comments fetch, with its own log text for the matched
                                        ' case.
                                        If ex.Message.IndexOf(StringTable.DecodeStringAt30570Len54()) > -1 AndAlso ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.IndexOf(StringTable.DecodeStringAt28886Len38()) > -1 Then
                                            Utils.LogError(StringTable.DecodeStringAt20602Len124(), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                        Else
                                            Utils.LogError(String.Concat(StringTable.DecodeStringAt14298Len24(), ex.GetBaseException().Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                        End If
                                        Return
                                    End Try

                                    ' A non-success status, an empty body and a parse failure each
                                    ' log and return before the transaction opens, so records from
                                    ' partly fetched pages are never written.
                                    If response.IsSuccessStatusCode Then
                                        content = response.Content.ReadAsStringAsync().Result
                                        Try
                                            If content <> "" Then
                                                pageItems = JsonConvert.DeserializeObject(Of List(Of ApiRecords.SalesLineDiscount))(Utils.LoadJsonArray(content).ToString())
                                                If pageItems.Count > 0 Then
                                                    salesLineDiscount.AddRange(pageItems)
                                                Else
                                                    ' An empty page ends paging when the total is an
                                                    ' exact multiple of PageSize.
                                                    Exit Do
                                                End If
                                            Else
                                                Utils.LogError(String.Concat(StringTable.DecodeStringAt14298Len24(), response.ReasonPhrase), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                                Return
                                            End If
                                        Catch ex As Exception
                                            Utils.LogError(String.Concat(StringTable.DecodeStringAt14298Len24(), ex.Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                            Return
                                        End Try
                                    Else
                                        Utils.LogError(String.Concat(StringTable.DecodeStringAt14298Len24(), response.ReasonPhrase), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                        Return
                                    End If
                                Loop Until salesLineDiscount.Count = 0 OrElse salesLineDiscount.Count Mod PageSize <> 0

                                'Log count of records fetched if debug mode enabled.
                                If Utils.verbose Then Utils.LogError(String.Concat(CStr(salesLineDiscount.Count), StringTable.DecodeStringAt33518Len98()), EventLogEntryType.Information, False, "", "", 1, "", "", "")

                                'Run in transaction: on success commit, else roll back.
                                Using _Transaction As SqlTransaction = connection.BeginTransaction()
                                    ' These are the full-refresh statements for this record kind.
                                    ' As in RefreshComments, an error from the first escapes and
                                    ' rolls everything back, while an error from the second is
                                    ' ignored.
                                    If fullRefresh Then
                                        Using myCmd As New SqlCommand(StringTable.DecodeStringAt10778Len52(), connection)
                                            myCmd.Transaction = _Transaction
                                            myCmd.ExecuteNonQuery()
                                        End Using
                                        Try
                                            Using myCmd As New SqlCommand(StringTable.DecodeStringAt8650Len182(), connection)
                                                myCmd.Transaction = _Transaction
                                                myCmd.ExecuteNonQuery()
                                            End Using
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    If salesLineDiscount.Count > 0 Then
                                        ' startLineID is the first line ID given out in this run.
                                        ' It stays 1 on a full refresh and whenever the lookup
                                        ' below returns no row.
                                        Dim startLineID As Integer = 1
                                        insquery = StringTable.DecodeStringAt1178Len558()
                                        updquery = StringTable.DecodeStringAt23582Len482()
                                        If fullRefresh Then
                                            query = insquery
                                        Else
                                            ' An incremental run starts each row with the update
                                            ' query and reads the current largest line ID. New IDs
                                            ' then continue after the IDs already in the table.
                                            query = updquery
                                            'Get max lineID from table to use as offset for new ID's
                                            Using getMaxIDCmd As New SqlCommand(StringTable.DecodeStringAt32806Len122(), connection)
                                                getMaxIDCmd.Transaction = _Transaction
                                                Using getMaxIDReader As SqlDataReader = getMaxIDCmd.ExecuteReader()
                                                    If getMaxIDReader.Read() Then
                                                        ' One is added to the value read: a stored maximum
                                                        ' of 57 gives IDs 58, 59, and so on for the records
                                                        ' in this run. The lookup uses the transaction, so
                                                        ' it sees the same state as the writes that follow.
                                                        startLineID = CInt(getMaxIDReader(StringTable.DecodeStringAt1252Len16()) + 1) 'Add 1 to max if it exists
                                                        getMaxIDReader.Close()
                                                    End If
                                                End Using
                                            End Using
                                        End If
                                        ' Thirteen parameters are declared once with fixed types,
                                        ' and each pass through the loop only assigns their
                                        ' values.
                                        Using myCmd As New SqlCommand(query, connection)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt1516Len10(), SqlDbType.UniqueIdentifier)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt1530Len16(), SqlDbType.Int)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt756Len10(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt1034Len10(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt600Len16(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt1598Len16(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt484Len10(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt638Len6(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt1642Len18(), SqlDbType.Decimal)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt620Len14(), SqlDbType.Decimal)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt648Len8(), SqlDbType.NVarChar)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt506Len20(), SqlDbType.DateTime)
                                            myCmd.Parameters.Add(StringTable.DecodeStringAt530Len16(), SqlDbType.DateTime)
                                            myCmd.Transaction = _Transaction
                                            For i As Integer = 0 To salesLineDiscount.Count - 1
                                                myCmd.Parameters(StringTable.DecodeStringAt1516Len10()).Value = salesLineDiscount(i).SystemId
                                                ' Every record gets startLineID + i whether it ends
                                                ' up updated or inserted. Its position in the
                                                ' fetched list therefore decides the ID sent; the
                                                ' fifth record of a full refresh sends 5.
                                                myCmd.Parameters(StringTable.DecodeStringAt1530Len16()).Value = startLineID + i
                                                ' Each optional text field that is Nothing is sent
                                                ' as DBNull.Value, since a parameter with a Nothing
                                                ' value is not sent as SQL NULL.
                                                If salesLineDiscount(i).DiscountType IsNot Nothing Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt756Len10()).Value = salesLineDiscount(i).DiscountType
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt756Len10()).Value = DBNull.Value
                                                End If
                                                If salesLineDiscount(i).Code IsNot Nothing Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt1034Len10()).Value = salesLineDiscount(i).Code
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt1034Len10()).Value = DBNull.Value
                                                End If
                                                If salesLineDiscount(i).SalesType IsNot Nothing Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt600Len16()).Value = salesLineDiscount(i).SalesType
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt600Len16()).Value = DBNull.Value
                                                End If
                                                If salesLineDiscount(i).SalesCode IsNot Nothing Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt1598Len16()).Value = salesLineDiscount(i).SalesCode
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt1598Len16()).Value = DBNull.Value
                                                End If
                                                If salesLineDiscount(i).CurrencyCode IsNot Nothing Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt484Len10()).Value = salesLineDiscount(i).CurrencyCode
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt484Len10()).Value = DBNull.Value
                                                End If
                                                If salesLineDiscount(i).UnitOfMeasureCode IsNot Nothing Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt638Len6()).Value = salesLineDiscount(i).UnitOfMeasureCode
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt638Len6()).Value = DBNull.Value
                                                End If
                                                ' LineDiscount and MinimumQuantity are assigned as
                                                ' they come, with no Nothing check, unlike the text
                                                ' fields around them.
                                                myCmd.Parameters(StringTable.DecodeStringAt1642Len18()).Value = salesLineDiscount(i).LineDiscount
                                                myCmd.Parameters(StringTable.DecodeStringAt620Len14()).Value = salesLineDiscount(i).MinimumQuantity
                                                If salesLineDiscount(i).VariantCode IsNot Nothing Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt648Len8()).Value = salesLineDiscount(i).VariantCode
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt648Len8()).Value = DBNull.Value
                                                End If
                                                ' A StartingDate equal to the sentinel date is
                                                ' replaced by a fixed text value, not by DBNull as
                                                ' in the comments table. The DateTime parameter
                                                ' converts that text when the command runs.
                                                If salesLineDiscount(i).StartingDate = CDate(StringTable.DecodeStringAt47778Len16()) Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt506Len20()).Value = StringTable.DecodeStringAt47164Len16()
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt506Len20()).Value = salesLineDiscount(i).StartingDate
                                                End If
                                                ' EndingDate gets the same sentinel test, but is
                                                ' replaced by a different fixed text value than
                                                ' StartingDate.
                                                If salesLineDiscount(i).EndingDate = CDate(StringTable.DecodeStringAt47778Len16()) Then
                                                    myCmd.Parameters(StringTable.DecodeStringAt530Len16()).Value = StringTable.DecodeStringAt38196Len20()
                                                Else
                                                    myCmd.Parameters(StringTable.DecodeStringAt530Len16()).Value = salesLineDiscount(i).EndingDate
                                                End If
                                                Try
                                                    'Execute query command, if no rows were updated then insert
                                                    If myCmd.ExecuteNonQuery() = 0 Then
                                                        ' Zero rows updated sends the same values with the
                                                        ' insert query. The changed CommandText stays in
                                                        ' place for the remaining records, as in
                                                        ' RefreshComments.
                                                        myCmd.CommandText = insquery
                                                        myCmd.ExecuteNonQuery()
                                                    End If
                                                Catch ex As Exception
                                                    ' An error whose message contains the fixed text
                                                    ' retries the row with the update query. Other
                                                    ' errors are logged and the next record is
                                                    ' processed. An error from the retry leaves the
                                                    ' loop, and the whole transaction is then rolled
                                                    ' back.
                                                    If ex.Message.Contains(StringTable.DecodeStringAt28962Len26()) Then
                                                        myCmd.CommandText = updquery
                                                        myCmd.ExecuteNonQuery()
                                                    Else
                                                        Utils.LogError(String.Concat(StringTable.DecodeStringAt27778Len24(), ex.Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                                                    End If
                                                End Try
                                            Next
                                        End Using
                                    End If

                                    ' Commit is reached only if no exception escaped the loop, and
                                    ' updateDatabaseToShopify is raised only after the data is committed.
                                    _Transaction.Commit()
                                    ' This table's name is sent with the still-open connection,
                                    ' only after the commit has succeeded.
                                    RaiseEvent updateDatabaseToShopify(StringTable.DecodeStringAt1202Len22(), connection) 'Notify of table update.
                                    If Utils.verbose Then Utils.LogError(StringTable.DecodeStringAt24672Len64(), EventLogEntryType.Information, False, "", "", 1, "", "", "")
                                End Using
                            End Using
                            ' This is raised only when the run got through paging and the commit.
                            ' Any early Return or caught error skips it.
                            RaiseEvent updateDatabaseFromShopify(StringTable.DecodeStringAt1202Len22(), connection) 'Notify of transaction complete to reset systemversion.
                        Catch ex As Exception
                            ' Logs errors from API setup, body reading, the max-ID lookup or the
                            ' writes, using this method's own message prefix.
                            Utils.LogError(String.Concat(StringTable.DecodeStringAt44206Len24(), ex.Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                        End Try
                    Finally
                        ' Releases the connection on every exit after the API stage begins,
                        ' including the early Returns inside the page loop.
                        connection.Close()
                    End Try
                Catch ex As Exception
                    ' Catches errors raised before the inner Try, for example while building the
                    ' query text, which the Finally above does not cover.
                    Utils.LogError(String.Concat(StringTable.DecodeStringAt24064Len24(), ex.Message), EventLogEntryType.Error, False, "", "", 1, "", "", "")
                End Try
            End SyncLock
        End Sub
    End Class
End Namespace
